' Stands in for user32.dll SetWindowPos and hhctrl.ocx HtmlHelpA as the library declares them (modRemoteMan.vb).
Public Module User32

    ' Only the z-order part, on a WinForms form: hWndInsertAfter -1 (HWND_TOPMOST) puts the form
    ' on top, -2 (HWND_NOTOPMOST) takes it off. Returns 0 when hWnd is not a form of this process.
    Public Function SetWindowPos(ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
        Dim frm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If frm Is Nothing Then Return 0
        If hWndInsertAfter = -1 Then frm.TopMost = True
        If hWndInsertAfter = -2 Then frm.TopMost = False
        Return 1
    End Function

End Module

Public Module HHCtrl

    ' No help viewer exists here: no window opens, and the result is 0 as for a failed call.
    Public Function HTMLHelp(ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
        Return 0
    End Function

End Module
