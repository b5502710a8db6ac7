Imports PEGDLL
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmPanelView
    Inherits System.Windows.Forms.Form

    'Global Variables
    Private WithEvents PEGHook As clsPEG

    '*******************************************************************************************
    ' Added from code conversion
    '*******************************************************************************************
    Public Shared Property DefInstance() As frmPanelView
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced by a fresh
            ' one on the next access.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This flag is true only while the shared instance is being constructed.
                m_InitializingDefInstance = True
                ' The flag stays set for the whole constructor call, so code that runs during
                ' construction can tell it is building the shared instance rather than a separate
                ' form.
                m_vb6FormDefInstance = New frmPanelView()
                ' Cleared as soon as the constructor returns, so later accesses see it false.
                m_InitializingDefInstance = False
            End If
            ' Assigning to the property name sets the Get's return value, so each access gets the
            ' same form until it is disposed or replaced through Set.
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmPanelView)
            ' Setting Nothing makes the next Get build a new form.
            m_vb6FormDefInstance = value
        End Set
    End Property

#Region "Windows Form Designer generated code "
    'Required by the Visual Basic .NET Windows Form Designer
    ''' <summary>
    ''' The grid's settings load from the OcxState resource, not from code.
    ''' </summary>
    Friend WithEvents vsfGrid As AxVSFlex8U.AxVSFlexGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPanelView))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameTitles = New System.Windows.Forms.Panel()
        Me.ToolBarDOTNET = New System.Windows.Forms.ToolStrip()
        Me.ImageListDOTNETTool = New System.Windows.Forms.ImageList(Me.components)
        Me.lblPanel = New System.Windows.Forms.Label()
        Me.lblSpdIndex = New System.Windows.Forms.Label()
        Me.frameBottom = New System.Windows.Forms.Panel()
        Me.chkExpert = New System.Windows.Forms.CheckBox()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.frameLast = New System.Windows.Forms.GroupBox()
        Me.lblLastSend = New System.Windows.Forms.Label()
        Me.lblLastReceive = New System.Windows.Forms.Label()
        Me.lblLastModified = New System.Windows.Forms.Label()
        Me.Line3 = New System.Windows.Forms.Label()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line1 = New System.Windows.Forms.Label()
        Me.lblLastSendLabel = New System.Windows.Forms.Label()
        Me.lblLastReceiveLabel = New System.Windows.Forms.Label()
        Me.lblLastModifiedLabel = New System.Windows.Forms.Label()
        Me.chkColor = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkPivot = New System.Windows.Forms.CheckBox()
        Me.tmrUnlock = New System.Windows.Forms.Timer(Me.components)
        Me.listSpeedIndex = New System.Windows.Forms.ListBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.imgSplitter = New System.Windows.Forms.PictureBox()
        Me.imgHSplitter = New System.Windows.Forms.PictureBox()
        Me.picHSplitter = New System.Windows.Forms.PictureBox()
        Me.picSplitter = New System.Windows.Forms.PictureBox()
        Me.vsfGrid = New AxVSFlex8U.AxVSFlexGrid()
        Me.frameTitles.SuspendLayout()
        Me.frameBottom.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameLast.SuspendLayout()
        CType(Me.imgSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgHSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.vsfGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'frameTitles
        '
        Me.frameTitles.BackColor = System.Drawing.SystemColors.Control
        Me.frameTitles.Controls.Add(Me.ToolBarDOTNET)
        Me.frameTitles.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameTitles.Dock = System.Windows.Forms.DockStyle.Top
        Me.frameTitles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameTitles.Location = New System.Drawing.Point(0, 0)
        Me.frameTitles.Name = "frameTitles"
        Me.frameTitles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameTitles.Size = New System.Drawing.Size(808, 42)
        Me.frameTitles.TabIndex = 12
        Me.frameTitles.Text = "Frame1"
        '
        'ToolBarDOTNET
        '
        Me.ToolBarDOTNET.ImageScalingSize = New System.Drawing.Size(25, 25)
        Me.ToolBarDOTNET.Location = New System.Drawing.Point(0, 0)
        Me.ToolBarDOTNET.Name = "ToolBarDOTNET"
        Me.ToolBarDOTNET.Size = New System.Drawing.Size(808, 25)
        Me.ToolBarDOTNET.TabIndex = 16
        Me.ToolBarDOTNET.Text = "ToolStrip1"
        '
        'ImageListDOTNETTool
        '
        Me.ImageListDOTNETTool.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListDOTNETTool.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageListDOTNETTool.TransparentColor = System.Drawing.SystemColors.Control
        '
        'lblPanel
        '
        Me.lblPanel.BackColor = System.Drawing.SystemColors.Control
        Me.lblPanel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPanel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPanel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPanel.Location = New System.Drawing.Point(8, 45)
        Me.lblPanel.Name = "lblPanel"
        Me.lblPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPanel.Size = New System.Drawing.Size(464, 19)
        Me.lblPanel.TabIndex = 14
        Me.lblPanel.Text = "Panel -"
        '
        'lblSpdIndex
        '
        Me.lblSpdIndex.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpdIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSpdIndex.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpdIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSpdIndex.Location = New System.Drawing.Point(544, 45)
        Me.lblSpdIndex.Name = "lblSpdIndex"
        Me.lblSpdIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSpdIndex.Size = New System.Drawing.Size(204, 15)
        Me.lblSpdIndex.TabIndex = 13
        Me.lblSpdIndex.Text = "Panel Items"
        '
        'frameBottom
        '
        Me.frameBottom.BackColor = System.Drawing.SystemColors.Control
        Me.frameBottom.Controls.Add(Me.chkExpert)
        Me.frameBottom.Controls.Add(Me.StatusBar1)
        Me.frameBottom.Controls.Add(Me.frameLast)
        Me.frameBottom.Controls.Add(Me.chkColor)
        Me.frameBottom.Controls.Add(Me.cmdOK)
        Me.frameBottom.Controls.Add(Me.cmdSave)
        Me.frameBottom.Controls.Add(Me.cmdCancel)
        Me.frameBottom.Controls.Add(Me.chkPivot)
        Me.frameBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.frameBottom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameBottom.Location = New System.Drawing.Point(0, 538)
        Me.frameBottom.Name = "frameBottom"
        Me.frameBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameBottom.Size = New System.Drawing.Size(808, 67)
        Me.frameBottom.TabIndex = 6
        Me.frameBottom.Text = "Frame1"
        '
        'chkExpert
        '
        Me.chkExpert.Location = New System.Drawing.Point(1, 3)
        Me.chkExpert.Name = "chkExpert"
        Me.chkExpert.Size = New System.Drawing.Size(119, 17)
        Me.chkExpert.TabIndex = 19
        Me.chkExpert.Text = "Expert Mode"
        Me.chkExpert.UseVisualStyleBackColor = True
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 52)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(808, 15)
        Me.StatusBar1.TabIndex = 18
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 2000
        '
        'frameLast
        '
        Me.frameLast.BackColor = System.Drawing.SystemColors.Control
        Me.frameLast.Controls.Add(Me.lblLastSend)
        Me.frameLast.Controls.Add(Me.lblLastReceive)
        Me.frameLast.Controls.Add(Me.lblLastModified)
        Me.frameLast.Controls.Add(Me.Line3)
        Me.frameLast.Controls.Add(Me.Line2)
        Me.frameLast.Controls.Add(Me.Line1)
        Me.frameLast.Controls.Add(Me.lblLastSendLabel)
        Me.frameLast.Controls.Add(Me.lblLastReceiveLabel)
        Me.frameLast.Controls.Add(Me.lblLastModifiedLabel)
        Me.frameLast.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLast.Location = New System.Drawing.Point(122, 0)
        Me.frameLast.Name = "frameLast"
        Me.frameLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLast.Size = New System.Drawing.Size(410, 40)
        Me.frameLast.TabIndex = 17
        Me.frameLast.TabStop = False
        '
        'lblLastSend
        '
        Me.lblLastSend.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastSend.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastSend.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastSend.Location = New System.Drawing.Point(273, 22)
        Me.lblLastSend.Name = "lblLastSend"
        Me.lblLastSend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastSend.Size = New System.Drawing.Size(133, 13)
        Me.lblLastSend.TabIndex = 23
        Me.lblLastSend.Text = "1/1/00 12:00:00 AM"
        Me.lblLastSend.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLastReceive
        '
        Me.lblLastReceive.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastReceive.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastReceive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastReceive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastReceive.Location = New System.Drawing.Point(139, 22)
        Me.lblLastReceive.Name = "lblLastReceive"
        Me.lblLastReceive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastReceive.Size = New System.Drawing.Size(133, 13)
        Me.lblLastReceive.TabIndex = 22
        Me.lblLastReceive.Text = "1/1/00 12:00:00 AM"
        Me.lblLastReceive.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLastModified
        '
        Me.lblLastModified.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastModified.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastModified.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastModified.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastModified.Location = New System.Drawing.Point(4, 22)
        Me.lblLastModified.Name = "lblLastModified"
        Me.lblLastModified.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastModified.Size = New System.Drawing.Size(133, 13)
        Me.lblLastModified.TabIndex = 21
        Me.lblLastModified.Text = "1/1/00 12:00:00 AM"
        Me.lblLastModified.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(273, 21)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(124, 1)
        Me.Line3.TabIndex = 24
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(139, 21)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(124, 1)
        Me.Line2.TabIndex = 25
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(6, 21)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(124, 1)
        Me.Line1.TabIndex = 26
        '
        'lblLastSendLabel
        '
        Me.lblLastSendLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastSendLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastSendLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastSendLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastSendLabel.Location = New System.Drawing.Point(273, 8)
        Me.lblLastSendLabel.Name = "lblLastSendLabel"
        Me.lblLastSendLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastSendLabel.Size = New System.Drawing.Size(127, 13)
        Me.lblLastSendLabel.TabIndex = 20
        Me.lblLastSendLabel.Text = "Last Send:"
        Me.lblLastSendLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLastReceiveLabel
        '
        Me.lblLastReceiveLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastReceiveLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastReceiveLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastReceiveLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastReceiveLabel.Location = New System.Drawing.Point(139, 8)
        Me.lblLastReceiveLabel.Name = "lblLastReceiveLabel"
        Me.lblLastReceiveLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastReceiveLabel.Size = New System.Drawing.Size(127, 13)
        Me.lblLastReceiveLabel.TabIndex = 19
        Me.lblLastReceiveLabel.Text = "Last Receive:"
        Me.lblLastReceiveLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLastModifiedLabel
        '
        Me.lblLastModifiedLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastModifiedLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLastModifiedLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastModifiedLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastModifiedLabel.Location = New System.Drawing.Point(6, 8)
        Me.lblLastModifiedLabel.Name = "lblLastModifiedLabel"
        Me.lblLastModifiedLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLastModifiedLabel.Size = New System.Drawing.Size(127, 13)
        Me.lblLastModifiedLabel.TabIndex = 18
        Me.lblLastModifiedLabel.Text = "Last Modified:"
        Me.lblLastModifiedLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'chkColor
        '
        Me.chkColor.BackColor = System.Drawing.SystemColors.Control
        Me.chkColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkColor.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkColor.Location = New System.Drawing.Point(1, 19)
        Me.chkColor.Name = "chkColor"
        Me.chkColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkColor.Size = New System.Drawing.Size(121, 17)
        Me.chkColor.TabIndex = 7
        Me.chkColor.Text = "S&how Color"
        Me.chkColor.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(654, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(68, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Enabled = False
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(547, 8)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(68, 25)
        Me.cmdSave.TabIndex = 10
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(728, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(68, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'chkPivot
        '
        Me.chkPivot.BackColor = System.Drawing.SystemColors.Control
        Me.chkPivot.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPivot.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPivot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPivot.Location = New System.Drawing.Point(1, 36)
        Me.chkPivot.Name = "chkPivot"
        Me.chkPivot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPivot.Size = New System.Drawing.Size(115, 17)
        Me.chkPivot.TabIndex = 8
        Me.chkPivot.Text = "&Pivot"
        Me.chkPivot.UseVisualStyleBackColor = False
        '
        'tmrUnlock
        '
        Me.tmrUnlock.Interval = 60000
        '
        'listSpeedIndex
        '
        Me.listSpeedIndex.BackColor = System.Drawing.SystemColors.Window
        Me.listSpeedIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.listSpeedIndex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listSpeedIndex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listSpeedIndex.ItemHeight = 14
        Me.listSpeedIndex.Location = New System.Drawing.Point(544, 78)
        Me.listSpeedIndex.Name = "listSpeedIndex"
        Me.listSpeedIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listSpeedIndex.Size = New System.Drawing.Size(239, 242)
        Me.listSpeedIndex.Sorted = True
        Me.listSpeedIndex.TabIndex = 2
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(8, 78)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(520, 242)
        Me.TreeView1.TabIndex = 31
        '
        'imgSplitter
        '
        Me.imgSplitter.Location = New System.Drawing.Point(528, 80)
        Me.imgSplitter.Name = "imgSplitter"
        Me.imgSplitter.Size = New System.Drawing.Size(8, 240)
        Me.imgSplitter.TabIndex = 32
        Me.imgSplitter.TabStop = False
        '
        'imgHSplitter
        '
        Me.imgHSplitter.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.imgHSplitter.Location = New System.Drawing.Point(8, 318)
        Me.imgHSplitter.Name = "imgHSplitter"
        Me.imgHSplitter.Size = New System.Drawing.Size(768, 8)
        Me.imgHSplitter.TabIndex = 33
        Me.imgHSplitter.TabStop = False
        '
        'picHSplitter
        '
        Me.picHSplitter.BackColor = System.Drawing.Color.Gray
        Me.picHSplitter.Location = New System.Drawing.Point(0, 516)
        Me.picHSplitter.Name = "picHSplitter"
        Me.picHSplitter.Size = New System.Drawing.Size(896, 24)
        Me.picHSplitter.TabIndex = 34
        Me.picHSplitter.TabStop = False
        Me.picHSplitter.Visible = False
        '
        'picSplitter
        '
        Me.picSplitter.BackColor = System.Drawing.Color.Gray
        Me.picSplitter.Location = New System.Drawing.Point(776, 80)
        Me.picSplitter.Name = "picSplitter"
        Me.picSplitter.Size = New System.Drawing.Size(8, 240)
        Me.picSplitter.TabIndex = 35
        Me.picSplitter.TabStop = False
        Me.picSplitter.Visible = False
        '
        'vsfGrid
        '
        Me.vsfGrid.DataSource = Nothing
        Me.vsfGrid.Location = New System.Drawing.Point(8, 320)
        Me.vsfGrid.Name = "vsfGrid"
        Me.vsfGrid.OcxState = CType(resources.GetObject("vsfGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.vsfGrid.Size = New System.Drawing.Size(776, 208)
        Me.vsfGrid.TabIndex = 3
        '
        'frmPanelView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(808, 605)
        Me.Controls.Add(Me.picSplitter)
        Me.Controls.Add(Me.picHSplitter)
        Me.Controls.Add(Me.frameBottom)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.frameTitles)
        Me.Controls.Add(Me.listSpeedIndex)
        Me.Controls.Add(Me.lblPanel)
        Me.Controls.Add(Me.lblSpdIndex)
        Me.Controls.Add(Me.imgHSplitter)
        Me.Controls.Add(Me.imgSplitter)
        Me.Controls.Add(Me.vsfGrid)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(147, 133)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmPanelView"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmPanelView"
        Me.frameTitles.ResumeLayout(False)
        Me.frameTitles.PerformLayout()
        Me.frameBottom.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameLast.ResumeLayout(False)
        CType(Me.imgSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgHSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.vsfGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
