''' <summary>
''' The window that a report object calls back while it builds a report: it shows the finished
''' report, which the report object hands over as text.
''' </summary>
Friend Class frmCallBack
    Inherits System.Windows.Forms.Form

    Private Const mcMODULE_NAME As String = "frmCallBack"

    Friend txtReport As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}

    ''' <summary>Called by the report object with the report's title and its text.</summary>
    Public Sub ShowReport(ByVal sTitle As String, ByVal sReport As String)
        On Error GoTo ShowReport_Error

        Text = sTitle
        Size = New Size(720, 480)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(txtReport)
        txtReport.Text = sReport
        Icon = New Icon(App_Icon)
        Show()
        txtReport.Select(0, 0)
        Exit Sub

ShowReport_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ShowReport()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()
    End Sub
End Class
