' Stands in for the kernel32.dll functions the library declares (modRemoteMan.vb, frmPanelView.Designer.vb):
' the INI profile functions, GetComputerName, Sleep, ReleaseMutex. Same names and results as Win32.
' Buffers that Win32 fills in place are ByRef here: the value and a Chr(0) overwrite the start of the buffer.
Imports System.IO

Public Module Kernel32

    ' A file name without a folder goes to the "Windows directory": %WINDIR% if set, else the program folder.
    Private Function IniPath(ByVal FileName As String) As String
        If FileName.IndexOfAny("\/:".ToCharArray()) >= 0 Then Return FileName
        Dim sDir As String = Environment.GetEnvironmentVariable("WINDIR")
        If sDir = "" Then sDir = AppDomain.CurrentDomain.BaseDirectory
        Return Path.Combine(sDir, FileName)
    End Function

    Private Function ReadLines(ByVal FileName As String) As List(Of String)
        Dim sFile As String = IniPath(FileName)
        If Not File.Exists(sFile) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(sFile))
    End Function

    ' Index of the [Section] line, or -1; iEnd is the index after the section's last line.
    Private Function FindSection(ByVal Lines As List(Of String), ByVal Section As String, ByRef iEnd As Integer) As Integer
        Dim iStart As Integer = -1
        For i As Integer = 0 To Lines.Count - 1
            Dim s As String = Lines(i).Trim()
            If s.StartsWith("[") Then
                If iStart >= 0 Then iEnd = i : Return iStart
                If String.Compare(s.Trim("[]".ToCharArray()).Trim(), Section, True) = 0 Then iStart = i
            End If
        Next
        iEnd = Lines.Count
        Return iStart
    End Function

    ' Index of the key=value line in Lines(iStart + 1 To iEnd - 1), or -1.
    Private Function FindKey(ByVal Lines As List(Of String), ByVal iStart As Integer, ByVal iEnd As Integer, ByVal Key As String) As Integer
        For i As Integer = iStart + 1 To iEnd - 1
            Dim p As Integer = Lines(i).IndexOf("="c)
            If p >= 0 AndAlso String.Compare(Lines(i).Substring(0, p).Trim(), Key, True) = 0 Then Return i
        Next
        Return -1
    End Function

    Private Function FillBuffer(ByRef Buffer As String, ByVal Value As String) As Integer
        Buffer = Value & Chr(0) & Mid(Buffer, Len(Value) + 2)
        Return Len(Value)
    End Function

    ' Copies the value (or lpDefault without trailing blanks) into lpReturnedString; returns its length.
    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim sValue As String = RTrim(lpDefault)
        Dim Lines As List(Of String) = ReadLines(lpFileName)
        Dim iEnd As Integer
        Dim iStart As Integer = FindSection(Lines, lpApplicationName, iEnd)
        If iStart >= 0 Then
            Dim i As Integer = FindKey(Lines, iStart, iEnd, lpKeyName)
            If i >= 0 Then
                sValue = Mid(Lines(i), Lines(i).IndexOf("="c) + 2).Trim()
                If sValue.Length > 1 AndAlso (sValue(0) = """"c Or sValue(0) = "'"c) AndAlso sValue(sValue.Length - 1) = sValue(0) Then
                    sValue = sValue.Substring(1, sValue.Length - 2)
                End If
            End If
        End If
        Return FillBuffer(lpReturnedString, Left(sValue, nSize - 1))
    End Function

    ' Copies the section's lines, each ended by Chr(0), into lpReturnedString; returns the count
    ' without the final Chr(0).
    Public Function GetPrivateProfileSection(ByVal lpAppName As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim sList As String = ""
        Dim Lines As List(Of String) = ReadLines(lpFileName)
        Dim iEnd As Integer
        Dim iStart As Integer = FindSection(Lines, lpAppName, iEnd)
        If iStart >= 0 Then
            For i As Integer = iStart + 1 To iEnd - 1
                If Lines(i).Trim() <> "" Then sList &= Lines(i).Trim() & Chr(0)
            Next
        End If
        Return FillBuffer(lpReturnedString, Left(sList, nSize - 2))
    End Function

    ' Sets key=value in the section, creating both as needed. A Nothing value deletes the key, a
    ' Nothing key the whole section. Returns 0 when the file cannot be written.
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As Object, ByVal lpString As Object, ByVal lpFileName As String) As Integer
        Try
            Dim Lines As List(Of String) = ReadLines(lpFileName)
            Dim iEnd As Integer
            Dim iStart As Integer = FindSection(Lines, lpApplicationName, iEnd)
            If lpKeyName Is Nothing Then
                If iStart >= 0 Then Lines.RemoveRange(iStart, iEnd - iStart)
            Else
                Dim i As Integer = -1
                If iStart >= 0 Then i = FindKey(Lines, iStart, iEnd, CStr(lpKeyName))
                If lpString Is Nothing Then
                    If i >= 0 Then Lines.RemoveAt(i)
                ElseIf i >= 0 Then
                    Lines(i) = CStr(lpKeyName) & "=" & CStr(lpString)
                Else
                    If iStart < 0 Then
                        Lines.Add("[" & lpApplicationName & "]")
                        iStart = Lines.Count - 1
                        iEnd = Lines.Count
                    End If
                    ' After the section's last non-blank line.
                    Do While iEnd - 1 > iStart AndAlso Lines(iEnd - 1).Trim() = ""
                        iEnd -= 1
                    Loop
                    Lines.Insert(iEnd, CStr(lpKeyName) & "=" & CStr(lpString))
                End If
            End If
            File.WriteAllLines(IniPath(lpFileName), Lines.ToArray())
            Return 1
        Catch
            Return 0
        End Try
    End Function

    ' The machine name in capitals, as Windows gives the NetBIOS name; nSize becomes its length.
    Public Function GetComputerName(ByRef lpBuffer As String, ByRef nSize As Integer) As Integer
        Dim sName As String = UCase(Environment.MachineName)
        If Len(sName) >= nSize Then nSize = Len(sName) + 1 : Return 0
        nSize = FillBuffer(lpBuffer, sName)
        Return 1
    End Function

    Public Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    ' Nothing here creates mutexes, so no handle is one this process owns: the call fails.
    Public Function ReleaseMutex(ByVal hMutex As IntPtr) As Boolean
        Return False
    End Function

End Module
