Partial Class frmCompare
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
		Form_Initialize_Renamed()
	End Sub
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCompare As System.Windows.Forms.Button
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents lblTarget As System.Windows.Forms.Label
	Public WithEvents lblSource As System.Windows.Forms.Label
	Public WithEvents label2 As System.Windows.Forms.Label
	Public WithEvents label1 As System.Windows.Forms.Label
	Public WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
	Public WithEvents mnuFile As System.Windows.Forms.MenuItem
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents vsfCompare As AxVSFlex8U.AxVSFlexGrid
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompare))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.cmdCancel = New System.Windows.Forms.Button
Me.cmdOK = New System.Windows.Forms.Button
Me.cmdCompare = New System.Windows.Forms.Button
Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
Me.lblTarget = New System.Windows.Forms.Label
Me.lblSource = New System.Windows.Forms.Label
Me.label2 = New System.Windows.Forms.Label
Me.label1 = New System.Windows.Forms.Label
Me.MainMenu1 = New System.Windows.Forms.MainMenu(components)
Me.mnuFile = New System.Windows.Forms.MenuItem
Me.mnuFilePrint = New System.Windows.Forms.MenuItem
Me.vsfCompare = New AxVSFlex8U.AxVSFlexGrid
CType(Me.vsfCompare, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancel.Enabled = False
Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(514, 40)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(139, 25)
Me.cmdCancel.TabIndex = 8
Me.cmdCancel.Text = "C&ancel Compare"
Me.cmdCancel.UseVisualStyleBackColor = False
Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdOK.Location = New System.Drawing.Point(514, 80)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOK.Size = New System.Drawing.Size(139, 25)
Me.cmdOK.TabIndex = 3
Me.cmdOK.Text = "&Done"
Me.cmdOK.UseVisualStyleBackColor = False
Me.cmdCompare.BackColor = System.Drawing.SystemColors.Control
Me.cmdCompare.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCompare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCompare.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCompare.Location = New System.Drawing.Point(514, 0)
Me.cmdCompare.Name = "cmdCompare"
Me.cmdCompare.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCompare.Size = New System.Drawing.Size(139, 25)
Me.cmdCompare.TabIndex = 0
Me.cmdCompare.Text = "Begin &Compare"
Me.cmdCompare.UseVisualStyleBackColor = False
Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
Me.ProgressBar1.Location = New System.Drawing.Point(0, 380)
Me.ProgressBar1.Name = "ProgressBar1"
Me.ProgressBar1.Size = New System.Drawing.Size(669, 16)
Me.ProgressBar1.TabIndex = 1
Me.ProgressBar1.Visible = False
Me.lblTarget.BackColor = System.Drawing.SystemColors.Control
Me.lblTarget.Cursor = System.Windows.Forms.Cursors.Default
Me.lblTarget.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblTarget.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblTarget.Location = New System.Drawing.Point(100, 64)
Me.lblTarget.Name = "lblTarget"
Me.lblTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblTarget.Size = New System.Drawing.Size(400, 21)
Me.lblTarget.TabIndex = 7
Me.lblTarget.Text = "[Target Account Name]"
Me.lblSource.BackColor = System.Drawing.SystemColors.Control
Me.lblSource.Cursor = System.Windows.Forms.Cursors.Default
Me.lblSource.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblSource.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblSource.Location = New System.Drawing.Point(100, 24)
Me.lblSource.Name = "lblSource"
Me.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblSource.Size = New System.Drawing.Size(400, 21)
Me.lblSource.TabIndex = 6
Me.lblSource.Text = "[Source Account Name]"
Me.label2.BackColor = System.Drawing.SystemColors.Control
Me.label2.Cursor = System.Windows.Forms.Cursors.Default
Me.label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.label2.Location = New System.Drawing.Point(16, 64)
Me.label2.Name = "label2"
Me.label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.label2.Size = New System.Drawing.Size(80, 16)
Me.label2.TabIndex = 5
Me.label2.Text = "Target:"
Me.label1.BackColor = System.Drawing.SystemColors.Control
Me.label1.Cursor = System.Windows.Forms.Cursors.Default
Me.label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.label1.Location = New System.Drawing.Point(16, 24)
Me.label1.Name = "label1"
Me.label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.label1.Size = New System.Drawing.Size(80, 16)
Me.label1.TabIndex = 4
Me.label1.Text = "Source:"
Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
Me.mnuFile.Index = 0
Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFilePrint})
Me.mnuFile.Text = "&File"
Me.mnuFilePrint.Index = 0
Me.mnuFilePrint.Text = "&Print"
Me.vsfCompare.DataSource = Nothing
Me.vsfCompare.Location = New System.Drawing.Point(8, 112)
Me.vsfCompare.Name = "vsfCompare"
Me.vsfCompare.OcxState = CType(resources.GetObject("vsfCompare.OcxState"), System.Windows.Forms.AxHost.State)
Me.vsfCompare.Size = New System.Drawing.Size(653, 287)
Me.vsfCompare.TabIndex = 2
Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(669, 396)
Me.Controls.Add(Me.vsfCompare)
Me.Controls.Add(Me.ProgressBar1)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.cmdCompare)
Me.Controls.Add(Me.lblTarget)
Me.Controls.Add(Me.lblSource)
Me.Controls.Add(Me.label2)
Me.Controls.Add(Me.label1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Location = New System.Drawing.Point(90, 188)
Me.Menu = Me.MainMenu1
Me.Name = "frmCompare"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
Me.Text = "Compare"
CType(Me.vsfCompare, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

End Sub
#End Region 
End Class
