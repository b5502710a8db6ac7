Partial Class frmUnitHistory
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
	Public WithEvents dataHistoryStorage As System.Windows.Forms.Label
	Public WithEvents cmdDone As System.Windows.Forms.Button
	Friend WithEvents faUnitHistory As AxVSFlex8U.AxVSFlexGrid
	Public WithEvents cmdHistory As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnitHistory))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.dataHistoryStorage = New System.Windows.Forms.Label()
		Me.cmdDone = New System.Windows.Forms.Button()
		Me.cmdHistory = New System.Windows.Forms.Button()
		Me.faUnitHistory = New AxVSFlex8U.AxVSFlexGrid()
		CType(Me.faUnitHistory,System.ComponentModel.ISupportInitialize).BeginInit
		Me.SuspendLayout
		'
		'dataHistoryStorage
		'
		Me.dataHistoryStorage.BackColor = System.Drawing.Color.Red
		Me.dataHistoryStorage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.dataHistoryStorage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.dataHistoryStorage.ForeColor = System.Drawing.Color.Black
		Me.dataHistoryStorage.Location = New System.Drawing.Point(16, 400)
		Me.dataHistoryStorage.Name = "dataHistoryStorage"
		Me.dataHistoryStorage.Size = New System.Drawing.Size(161, 33)
		Me.dataHistoryStorage.TabIndex = 0
		Me.dataHistoryStorage.Text = "dataHistoryStorage"
		Me.dataHistoryStorage.Visible = false
		'
		'cmdDone
		'
		Me.cmdDone.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDone.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDone.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.cmdDone.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDone.Location = New System.Drawing.Point(667, 400)
		Me.cmdDone.Name = "cmdDone"
		Me.cmdDone.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDone.Size = New System.Drawing.Size(80, 27)
		Me.cmdDone.TabIndex = 1
		Me.cmdDone.Text = "&Done"
		Me.cmdDone.UseVisualStyleBackColor = false
		'
		'cmdHistory
		'
		Me.cmdHistory.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHistory.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHistory.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.cmdHistory.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHistory.Location = New System.Drawing.Point(574, 400)
		Me.cmdHistory.Name = "cmdHistory"
		Me.cmdHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHistory.Size = New System.Drawing.Size(80, 27)
		Me.cmdHistory.TabIndex = 0
		Me.cmdHistory.Text = "&Get History"
		Me.cmdHistory.UseVisualStyleBackColor = false
		'
		'faUnitHistory
		'
		Me.faUnitHistory.DataSource = Nothing
		Me.faUnitHistory.Location = New System.Drawing.Point(14, 14)
		Me.faUnitHistory.Name = "faUnitHistory"
		Me.faUnitHistory.OcxState = CType(resources.GetObject("faUnitHistory.OcxState"),System.Windows.Forms.AxHost.State)
		Me.faUnitHistory.Size = New System.Drawing.Size(734, 374)
		Me.faUnitHistory.TabIndex = 2
		'
		'frmUnitHistory
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(759, 440)
		Me.Controls.Add(Me.faUnitHistory)
		Me.Controls.Add(Me.dataHistoryStorage)
		Me.Controls.Add(Me.cmdDone)
		Me.Controls.Add(Me.cmdHistory)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Location = New System.Drawing.Point(159, 177)
		Me.Name = "frmUnitHistory"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Panel History"
		CType(Me.faUnitHistory,System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)

End Sub
#End Region 
End Class
