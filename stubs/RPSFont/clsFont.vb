' Stands in for RPSFont.dll, RPSFont.clsFont: gives a form's controls the application font.
Public Class clsFont
    Private Const FONT_NAME As String = "Arial"

    ' Every control, and the controls inside it, gets the application font in its own size and style.
    Public Sub SetFont(ByVal Controls As Control.ControlCollection)
        For Each c As Control In Controls
            c.Font = New Font(FONT_NAME, c.Font.Size, c.Font.Style)
            SetFont(c.Controls)
        Next
    End Sub
End Class
