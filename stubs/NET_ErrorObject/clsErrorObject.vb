' Stands in for NET_ErrorObject.dll, ErrorObject.clsErrorObject: the application's error log object
' (gErrObj). Add records one error, MsgBox_Renamed/MsgBox show it, LogError appends it to AppErrorFile.
Imports System.IO

Public Class clsErrorObject
    Public AppName As String = ""
    Public AppVersion As String = ""
    Public WarningLevel As Integer
    ' A name without a folder is kept in the program folder.
    Public AppErrorFile As String = ""
    Public Description As String = ""
    Public AddlText As String = ""

    Private m_Number As String = ""
    Private m_When As String = ""
    Private m_Module As String = ""
    Private m_Proc As String = ""
    Private m_Level As Integer

    ' Callers pass the error number, date, time, module, procedure and warning level; the other
    ' positions are never given. The description is the current Err's when it has this number.
    Public Sub Add(ByVal Number As Object, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal ErrDate As Object = Nothing, Optional ByVal ErrTime As Object = Nothing, Optional ByVal p7 As Object = Nothing, Optional ByVal ModuleName As Object = Nothing, Optional ByVal ProcName As Object = Nothing, Optional ByVal p10 As Object = Nothing, Optional ByVal p11 As Object = Nothing, Optional ByVal p12 As Object = Nothing, Optional ByVal p13 As Object = Nothing, Optional ByVal Level As Integer = 0)
        m_Number = Trim(CStr(Number))
        m_When = Trim(CStr(ErrDate) & " " & CStr(ErrTime))
        m_Module = CStr(ModuleName)
        m_Proc = CStr(ProcName)
        m_Level = Level
        Description = ""
        If Err.Number <> 0 AndAlso CStr(Err.Number) = m_Number Then Description = Err.Description
    End Sub

    Private Function Text() As String
        Dim s As String = "Error " & m_Number & " in " & m_Module & "." & m_Proc
        If Description <> "" Then s &= ": " & Description
        If AddlText <> "" Then s &= vbCrLf & AddlText
        Return s
    End Function

    Public Sub MsgBox_Renamed()
        Interaction.MsgBox(Text(), MsgBoxStyle.Exclamation, AppName)
    End Sub

    Public Sub MsgBox()
        MsgBox_Renamed()
    End Sub

    Public Sub LogError()
        Dim sFile As String = AppErrorFile
        If sFile.IndexOfAny("\/:".ToCharArray()) < 0 Then sFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sFile)
        File.AppendAllText(sFile, m_When & vbTab & AppName & " " & AppVersion & vbTab & "Level " & m_Level & vbTab & Replace(Text(), vbCrLf, " | ") & vbCrLf)
    End Sub

    Public Sub Clear()
        m_Number = "" : m_When = "" : m_Module = "" : m_Proc = "" : m_Level = 0
        Description = "" : AddlText = ""
    End Sub
End Class
