Partial Friend Class frmPanelView
    Inherits System.Windows.Forms.Form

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
        TreeNodeList = New System.Collections.ArrayList()
        Form_Initialize_Renamed()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents lblPanel As System.Windows.Forms.Label
    Public WithEvents lblSpdIndex As System.Windows.Forms.Label
    Public WithEvents frameTitles As System.Windows.Forms.Panel
    Public WithEvents lblLastSend As System.Windows.Forms.Label
    Public WithEvents lblLastReceive As System.Windows.Forms.Label
    Public WithEvents lblLastModified As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents lblLastSendLabel As System.Windows.Forms.Label
    Public WithEvents lblLastReceiveLabel As System.Windows.Forms.Label
    Public WithEvents lblLastModifiedLabel As System.Windows.Forms.Label
    Public WithEvents frameLast As System.Windows.Forms.GroupBox
    Public WithEvents chkColor As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents chkPivot As System.Windows.Forms.CheckBox
    Public WithEvents frameBottom As System.Windows.Forms.Panel
    Public WithEvents tmrUnlock As System.Windows.Forms.Timer
    Public WithEvents listSpeedIndex As System.Windows.Forms.ListBox
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageListDOTNETTool As System.Windows.Forms.ImageList
    Friend WithEvents imgSplitter As System.Windows.Forms.PictureBox
    Friend WithEvents imgHSplitter As System.Windows.Forms.PictureBox
    Friend WithEvents picHSplitter As System.Windows.Forms.PictureBox
    Friend WithEvents picSplitter As System.Windows.Forms.PictureBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chkExpert As System.Windows.Forms.CheckBox
    Friend WithEvents ToolBarDOTNET As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel

    Private Shared m_vb6FormDefInstance As frmPanelView
    Private Shared m_InitializingDefInstance As Boolean
    Private Const mcMODULE_NAME As String = "frmPanelView"
    Private ppCurrent As PEGDLL.clsPropertyPage
    Private prmCurrent As PEGDLL.clsPEGParameter
    Private dsoCurrent As NET_RpsTLB.IDSObject
    Private m_Panel As clsPanel
    Private btnAL As Short
    Private m_bShowDescription As Boolean
    Private chk_basic_ext As Boolean = False
    Private pre_selec_node As System.Windows.Forms.TreeNode
    Private m_bAllowPPSet As Boolean
    Private m_bPanelStolen As Boolean
    Private m_bPanelDirty As Boolean
    Private m_szPIFDataFile As String
    Private m_lLastPropPageID As Integer
    Private m_bExpertMode As Boolean
    Private Const btnHidden As Short = -1
    Private Const btnBack As Short = 0
    Private Const btnForward As Short = 1
    Private Const btnCheck As Short = 2
    Private Const btnCompare As Short = 3
    Private Const btnFindReplace As Short = 4
    Private Const btnCall As Short = 5
    Private Const btnSendReceive As Short = 6
    Private Const btnHistory As Short = 7
    Private Const btnGetHistory As Short = 8
    Private Const btnDiagnostics As Short = 9
    Private Const btnDisconnect As Short = 10
    Private Const btnAuthorityLevel As Short = 11
    Private Const btnSaveAuthorityLevel As Short = 12
    Private Const btnAccountNotes As Short = 13
    Private obtnHidden As System.Windows.Forms.ToolStripButton
    Private obtnBack As System.Windows.Forms.ToolStripButton
    Private obtnForward As System.Windows.Forms.ToolStripButton
    Private obtnCheck As System.Windows.Forms.ToolStripButton
    Private obtnCompare As System.Windows.Forms.ToolStripButton
    Private obtnFindReplace As System.Windows.Forms.ToolStripButton
    Private obtnCall As System.Windows.Forms.ToolStripButton
    Private obtnSendReceive As System.Windows.Forms.ToolStripButton
    Private obtnHistory As System.Windows.Forms.ToolStripButton
    Private obtnGetHistory As System.Windows.Forms.ToolStripButton
    Private obtnDiagnostics As System.Windows.Forms.ToolStripButton
    Private obtnDisconnect As System.Windows.Forms.ToolStripButton
    Private obtnAuthorityLevel As System.Windows.Forms.ToolStripButton
    Private obtnAccountNotes As System.Windows.Forms.ToolStripButton
    Private Const WM_HELP As Short = 83
    Public PEG As PEGDLL.clsPEG
    Public bPanelEditable As Boolean
    Public bOkToClose As Boolean
    Private mComState As eCommStates
    Private mComMode As eCommModes
    Private FirstDisplayNode As System.Windows.Forms.TreeNode
    Private m_ProxyManager As Object
    Private m_lSDIID As Integer
    Private SDI As Object
    Private pifTemp As NET_RpsTLB.IPifDef
    Private CommSettings As NET_RpsTLB.ICommSettings
    Private m_bMoving As Boolean
    Private Const sglSplitLimit As Short = 1500
    Private moCoolbar0Bands As ComCtl3.Bands
    Private m_iRemoveIndex As Short
    Private m_PageHistory As tPageHistory
    Private FReplace As frmReplace
    Private m_objPanelView As clsPanelView
    Private m_hWndPrev As Long
    Private Const NwPort As String = "7700"
    Private m_objAccountNotes As Object
    Private m_bColWidthDirty As Boolean
    Private TreeNodeList As System.Collections.ArrayList

End Class
