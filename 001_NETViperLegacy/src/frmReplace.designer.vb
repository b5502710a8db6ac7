Partial Class frmReplace
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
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
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtReplace As System.Windows.Forms.TextBox
	Public WithEvents cmdReplace As System.Windows.Forms.Button
	Public WithEvents chkMatchCase As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdFind As System.Windows.Forms.Button
	Public WithEvents txtFind As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtReplace = New System.Windows.Forms.TextBox
		Me.cmdReplace = New System.Windows.Forms.Button
		Me.chkMatchCase = New System.Windows.Forms.CheckBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdFind = New System.Windows.Forms.Button
		Me.txtFind = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.txtReplace.AcceptsReturn = True
		Me.txtReplace.BackColor = System.Drawing.SystemColors.Window
		Me.txtReplace.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtReplace.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtReplace.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtReplace.Location = New System.Drawing.Point(120, 32)
		Me.txtReplace.MaxLength = 0
		Me.txtReplace.Name = "txtReplace"
		Me.txtReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtReplace.Size = New System.Drawing.Size(177, 19)
		Me.txtReplace.TabIndex = 1
		Me.cmdReplace.BackColor = System.Drawing.SystemColors.Control
		Me.cmdReplace.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdReplace.Enabled = False
		Me.cmdReplace.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdReplace.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReplace.Location = New System.Drawing.Point(312, 40)
		Me.cmdReplace.Name = "cmdReplace"
		Me.cmdReplace.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdReplace.Size = New System.Drawing.Size(81, 25)
		Me.cmdReplace.TabIndex = 4
		Me.cmdReplace.Text = "&Replace"
		Me.cmdReplace.UseVisualStyleBackColor = False
		Me.chkMatchCase.BackColor = System.Drawing.SystemColors.Control
		Me.chkMatchCase.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMatchCase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkMatchCase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkMatchCase.Location = New System.Drawing.Point(120, 67)
		Me.chkMatchCase.Name = "chkMatchCase"
		Me.chkMatchCase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkMatchCase.Size = New System.Drawing.Size(177, 17)
		Me.chkMatchCase.TabIndex = 2
		Me.chkMatchCase.Text = "&Match Case"
		Me.chkMatchCase.UseVisualStyleBackColor = False
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(312, 72)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdFind.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFind.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFind.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdFind.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFind.Location = New System.Drawing.Point(312, 8)
		Me.cmdFind.Name = "cmdFind"
		Me.cmdFind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFind.Size = New System.Drawing.Size(81, 25)
		Me.cmdFind.TabIndex = 3
		Me.cmdFind.Text = "&Find"
		Me.cmdFind.UseVisualStyleBackColor = False
		Me.txtFind.AcceptsReturn = True
		Me.txtFind.BackColor = System.Drawing.SystemColors.Window
		Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFind.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFind.Location = New System.Drawing.Point(120, 8)
		Me.txtFind.MaxLength = 0
		Me.txtFind.Name = "txtFind"
		Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFind.Size = New System.Drawing.Size(177, 19)
		Me.txtFind.TabIndex = 0
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(10, 33)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(104, 19)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Replace &with:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(10, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(104, 19)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Fi&nd what:"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.AcceptButton = Me.cmdFind
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(400, 104)
		Me.Controls.Add(txtReplace)
		Me.Controls.Add(cmdReplace)
		Me.Controls.Add(chkMatchCase)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdFind)
		Me.Controls.Add(txtFind)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(361, 517)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmReplace"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Find/Replace"
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
