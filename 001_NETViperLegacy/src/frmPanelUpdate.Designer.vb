Partial Class frmPanelUpdate
#Region "Windows Form Designer generated code "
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
	Public WithEvents tmrBeep As System.Windows.Forms.Timer
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmdCompare As System.Windows.Forms.Button
	Public WithEvents lblCancel As System.Windows.Forms.Label
	Public WithEvents lblSave As System.Windows.Forms.Label
	Public WithEvents lblCompare As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPanelUpdate))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.tmrBeep = New System.Windows.Forms.Timer(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdSave = New System.Windows.Forms.Button
		Me.cmdCompare = New System.Windows.Forms.Button
		Me.lblCancel = New System.Windows.Forms.Label
		Me.lblSave = New System.Windows.Forms.Label
		Me.lblCompare = New System.Windows.Forms.Label
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Panel Update"
		Me.ClientSize = New System.Drawing.Size(291, 198)
		Me.Location = New System.Drawing.Point(312, 254)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmPanelUpdate"
		Me.tmrBeep.Enabled = False
		Me.tmrBeep.Interval = 1
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCancel.Size = New System.Drawing.Size(37, 37)
		Me.cmdCancel.Location = New System.Drawing.Point(12, 146)
		Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdSave.Size = New System.Drawing.Size(37, 37)
		Me.cmdSave.Location = New System.Drawing.Point(12, 78)
		Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
		Me.cmdSave.TabIndex = 1
		Me.cmdSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.CausesValidation = True
		Me.cmdSave.Enabled = True
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.TabStop = True
		Me.cmdSave.Name = "cmdSave"
		Me.cmdCompare.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCompare.Size = New System.Drawing.Size(37, 37)
		Me.cmdCompare.Location = New System.Drawing.Point(12, 10)
		Me.cmdCompare.Image = CType(resources.GetObject("cmdCompare.Image"), System.Drawing.Image)
		Me.cmdCompare.TabIndex = 0
		Me.cmdCompare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCompare.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCompare.CausesValidation = True
		Me.cmdCompare.Enabled = True
		Me.cmdCompare.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCompare.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCompare.TabStop = True
		Me.cmdCompare.Name = "cmdCompare"
		Me.lblCancel.Text = "lblCancel"
		Me.lblCancel.Size = New System.Drawing.Size(187, 53)
		Me.lblCancel.Location = New System.Drawing.Point(70, 146)
		Me.lblCancel.TabIndex = 5
		Me.lblCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCancel.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCancel.BackColor = System.Drawing.SystemColors.Control
		Me.lblCancel.Enabled = True
		Me.lblCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCancel.UseMnemonic = True
		Me.lblCancel.Visible = True
		Me.lblCancel.AutoSize = False
		Me.lblCancel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCancel.Name = "lblCancel"
		Me.lblSave.Text = "lblSave"
		Me.lblSave.Size = New System.Drawing.Size(187, 53)
		Me.lblSave.Location = New System.Drawing.Point(70, 78)
		Me.lblSave.TabIndex = 4
		Me.lblSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSave.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblSave.BackColor = System.Drawing.SystemColors.Control
		Me.lblSave.Enabled = True
		Me.lblSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSave.UseMnemonic = True
		Me.lblSave.Visible = True
		Me.lblSave.AutoSize = False
		Me.lblSave.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblSave.Name = "lblSave"
		Me.lblCompare.Text = "lblCompare"
		Me.lblCompare.Size = New System.Drawing.Size(184, 53)
		Me.lblCompare.Location = New System.Drawing.Point(70, 10)
		Me.lblCompare.TabIndex = 3
		Me.lblCompare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompare.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCompare.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompare.Enabled = True
		Me.lblCompare.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompare.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompare.UseMnemonic = True
		Me.lblCompare.Visible = True
		Me.lblCompare.AutoSize = False
		Me.lblCompare.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCompare.Name = "lblCompare"
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdSave)
		Me.Controls.Add(cmdCompare)
		Me.Controls.Add(lblCancel)
		Me.Controls.Add(lblSave)
		Me.Controls.Add(lblCompare)
	End Sub
#End Region 
End Class
