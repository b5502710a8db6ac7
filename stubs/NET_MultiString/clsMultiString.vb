' Stands in for NET_MultiString.dll, NET_MultiString.clsMultiString: the language string table and
' the language, help file and config file names. All come from MultiString.txt in the program folder.
Imports System.IO

Public Class clsMultiString
    Private m_Table As New Dictionary(Of String, String)

    Public Sub New()
        Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MultiString.txt")
        For Each sLine As String In File.ReadAllLines(sFile)
            Dim p As Integer = sLine.IndexOf(vbTab)
            If p > 0 Then m_Table(sLine.Substring(0, p)) = sLine.Substring(p + 1)
        Next
    End Sub

    ' The text for Key, or "" when the table has none.
    Private Function Item(ByVal Key As String) As String
        Dim s As String = ""
        m_Table.TryGetValue(Key, s)
        Return s
    End Function

    Public Function GetMultiStringBASE(ByVal Index As Short) As String
        Return Item(CStr(Index))
    End Function

    Public Function GetMultiStringSPECIAL(ByVal Index As Short) As String
        Return Item("S" & Index)
    End Function

    ' The Windows language ID, e.g. 1033 for English (US).
    Public Function GetLanguageID() As String
        Return Item("LanguageID")
    End Function

    ' The help file name, relative to the program path.
    Public Function GetAppHelp() As String
        Return Item("AppHelp")
    End Function

    ' The settings INI file; a name without a folder is found where the profile functions look.
    Public Function GetAppConfig() As String
        Return Item("AppConfig")
    End Function
End Class
