' Stands in for standard.dll, standard.clsInfo: panel-type information (modRemoteMan.RequestInfo).
' The information comes from PanelTypeInfo.txt in the program folder (its header names the elements).
Imports System.IO

Public Class clsInfo
    ' The info of the last request: 9 elements, or none for an unknown panel type.
    Public vInfo As Object

    ' Fills vReturn.vInfo for PanelType and returns the hash of Key (the sum of the bytes of its
    ' first 256 characters in lower case), which the caller checks.
    Public Function Request(ByVal Key As String, ByVal PanelType As Integer, ByRef vReturn As Object) As Integer
        vInfo = New Object() {}
        Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PanelTypeInfo.txt")
        For Each sLine As String In File.ReadAllLines(sFile)
            Dim f() As String = sLine.Split(ControlChars.Tab)
            If f.Length >= 9 AndAlso f(0) = CStr(PanelType) Then
                Dim a(f.Length - 1) As Object
                For i As Integer = 0 To f.Length - 1
                    If f(i) = "True" Or f(i) = "False" Then a(i) = CBool(f(i)) Else a(i) = f(i)
                Next
                vInfo = a
                Exit For
            End If
        Next
        vReturn = Me

        Dim b() As Byte = Text.Encoding.Default.GetBytes(LCase(Key))
        Dim nHash As Integer
        For i As Integer = 0 To Math.Min(Len(Key), 256) - 1
            nHash += b(i)
        Next
        Return nHash
    End Function
End Class
