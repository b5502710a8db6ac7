Partial Class frmProgress
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'the start-up form is its own default instance
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
      End If
      MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents lblActivity As System.Windows.Forms.Label
  Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.lblActivity = New System.Windows.Forms.Label()
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
    Me.SuspendLayout()
    '
    'lblActivity
    '
    Me.lblActivity.BackColor = System.Drawing.SystemColors.Control
    Me.lblActivity.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblActivity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblActivity.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblActivity.Location = New System.Drawing.Point(11, 8)
    Me.lblActivity.Name = "lblActivity"
    Me.lblActivity.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblActivity.Size = New System.Drawing.Size(405, 49)
    Me.lblActivity.TabIndex = 1
    '
    'ProgressBar1
    '
    Me.ProgressBar1.Location = New System.Drawing.Point(11, 72)
    Me.ProgressBar1.Name = "ProgressBar1"
    Me.ProgressBar1.Size = New System.Drawing.Size(405, 25)
    Me.ProgressBar1.TabIndex = 0
    '
    'frmProgress
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(436, 112)
    Me.ControlBox = False
    Me.Controls.Add(Me.ProgressBar1)
    Me.Controls.Add(Me.lblActivity)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Location = New System.Drawing.Point(334, 394)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmProgress"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Form1"
    Me.ResumeLayout(False)

  End Sub
#End Region 
End Class
