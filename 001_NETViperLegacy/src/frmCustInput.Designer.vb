Partial Class frmCustInput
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
	Public WithEvents cmdSkipAll As System.Windows.Forms.Button
	Public WithEvents cmdSkip As System.Windows.Forms.Button
	Public WithEvents cmdOverWrite As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents txtRevisedPnlName As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lblGetNewPanelName As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustInput))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ToolTip1.Active = True
		Me.cmdSkipAll = New System.Windows.Forms.Button()
		Me.cmdSkip = New System.Windows.Forms.Button()
		Me.cmdOverWrite = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.txtRevisedPnlName = New System.Windows.Forms.TextBox()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.lblGetNewPanelName = New System.Windows.Forms.Label()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Panel Name Exists"
		Me.ClientSize = New System.Drawing.Size(449, 140)
		Me.Location = New System.Drawing.Point(341, 307)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmCustInput"
		Me.cmdSkipAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdSkipAll.Text = "Skip &All"
		Me.cmdSkipAll.Size = New System.Drawing.Size(57, 25)
		Me.cmdSkipAll.Location = New System.Drawing.Point(308, 104)
		Me.cmdSkipAll.TabIndex = 4
		Me.cmdSkipAll.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSkipAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSkipAll.CausesValidation = True
		Me.cmdSkipAll.Enabled = True
		Me.cmdSkipAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSkipAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSkipAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSkipAll.TabStop = True
		Me.cmdSkipAll.Name = "cmdSkipAll"
		Me.cmdSkip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdSkip.Text = "&Skip"
		Me.cmdSkip.Size = New System.Drawing.Size(57, 25)
		Me.cmdSkip.Location = New System.Drawing.Point(240, 104)
		Me.cmdSkip.TabIndex = 3
		Me.cmdSkip.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSkip.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSkip.CausesValidation = True
		Me.cmdSkip.Enabled = True
		Me.cmdSkip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSkip.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSkip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSkip.TabStop = True
		Me.cmdSkip.Name = "cmdSkip"
		Me.cmdOverWrite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOverWrite.Text = "Over&Write"
		Me.cmdOverWrite.Size = New System.Drawing.Size(57, 25)
		Me.cmdOverWrite.Location = New System.Drawing.Point(104, 104)
		Me.cmdOverWrite.TabIndex = 1
		Me.cmdOverWrite.Visible = False
		Me.cmdOverWrite.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOverWrite.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOverWrite.CausesValidation = True
		Me.cmdOverWrite.Enabled = True
		Me.cmdOverWrite.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOverWrite.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOverWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOverWrite.TabStop = True
		Me.cmdOverWrite.Name = "cmdOverWrite"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(61, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(376, 104)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.txtRevisedPnlName.AutoSize = False
		Me.txtRevisedPnlName.Size = New System.Drawing.Size(433, 25)
		Me.txtRevisedPnlName.Location = New System.Drawing.Point(8, 64)
		Me.txtRevisedPnlName.MaxLength = 32
		Me.txtRevisedPnlName.TabIndex = 0
		Me.txtRevisedPnlName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRevisedPnlName.AcceptsReturn = True
		Me.txtRevisedPnlName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtRevisedPnlName.BackColor = System.Drawing.SystemColors.Window
		Me.txtRevisedPnlName.CausesValidation = True
		Me.txtRevisedPnlName.Enabled = True
		Me.txtRevisedPnlName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRevisedPnlName.HideSelection = True
		Me.txtRevisedPnlName.ReadOnly = False
		Me.txtRevisedPnlName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRevisedPnlName.MultiLine = False
		Me.txtRevisedPnlName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRevisedPnlName.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtRevisedPnlName.TabStop = True
		Me.txtRevisedPnlName.Visible = True
		Me.txtRevisedPnlName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtRevisedPnlName.Name = "txtRevisedPnlName"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.Text = "&OK"
		Me.AcceptButton = Me.cmdOK
		Me.cmdOK.Size = New System.Drawing.Size(57, 25)
		Me.cmdOK.Location = New System.Drawing.Point(172, 104)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.lblGetNewPanelName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGetNewPanelName.ForeColor = System.Drawing.Color.Blue
		Me.lblGetNewPanelName.Size = New System.Drawing.Size(428, 48)
		Me.lblGetNewPanelName.Location = New System.Drawing.Point(8, 8)
		Me.lblGetNewPanelName.TabIndex = 6
		Me.lblGetNewPanelName.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblGetNewPanelName.BackColor = System.Drawing.SystemColors.Control
		Me.lblGetNewPanelName.Enabled = True
		Me.lblGetNewPanelName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGetNewPanelName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGetNewPanelName.UseMnemonic = True
		Me.lblGetNewPanelName.Visible = True
		Me.lblGetNewPanelName.AutoSize = False
		Me.lblGetNewPanelName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblGetNewPanelName.Name = "lblGetNewPanelName"
		Me.Controls.Add(cmdSkipAll)
		Me.Controls.Add(cmdSkip)
		Me.Controls.Add(cmdOverWrite)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(txtRevisedPnlName)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(lblGetNewPanelName)
	End Sub
#End Region 
End Class
