''' <summary>
''' The window that a report object calls back while it builds a report.
''' </summary>
Friend Class frmCallBack
    Inherits System.Windows.Forms.Form
End Class
