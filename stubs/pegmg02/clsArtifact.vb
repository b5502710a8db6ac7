' Stands in for pegmg02.dll, pegmg02.clsArtifact (made by CreateObject in modArtifact.vb): reads the
' database artifact, the system and toolkit versions stored with the data. The file is
' <folder>\Artifact.dat, one line per key: key<TAB>SystemVersion<TAB>ToolkitVersion,
' e.g. "1<TAB>6.0.0<TAB>2.0.0".
Imports System.IO

Public Class clsArtifact
    Public SystemVersion As String = ""
    Public ToolkitVersion As String = ""

    ' 0 when the entry for Key was read; 76 when the folder does not exist, 1 when the file or the
    ' entry is missing, else the error number.
    Public Function Load(ByVal Folder As String, ByVal Key As Byte) As Integer
        Try
            If Not Directory.Exists(Folder) Then Return 76
            Dim sFile As String = Folder & "\Artifact.dat"
            If Not File.Exists(sFile) Then Return 1
            For Each sLine As String In File.ReadAllLines(sFile)
                Dim f() As String = sLine.Split(ControlChars.Tab)
                If f.Length >= 3 AndAlso f(0).Trim() = CStr(Key) Then
                    SystemVersion = f(1).Trim()
                    ToolkitVersion = f(2).Trim()
                    Return 0
                End If
            Next
            Return 1
        Catch ex As Exception
            Return Err.Number
        End Try
    End Function
End Class
