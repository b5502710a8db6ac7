' Keeps the form's toolbar and its enabled-state queries in order, and keeps the speed-index list
' in step with the selected tree node. InitializeImageList loads thirteen images from a file-based
' resource set into the image list it attaches to the toolbar. InitializeViperToolbar builds the
' buttons, and each button's ImageIndex points into that list, so the list must be filled for the
' icons to show. EnabledToolbarButton maps an eToolbarButtons value to one button's Enabled flag,
' and EnabledToolbarButtons scans a range of those values to collect the ones in a requested
' state. Most routines report failures through gErrObj and then resume at their exit label.
Option Explicit On
Imports System.Windows.Forms

Imports NET_RPSFont.clsRPSFont
Imports NET_RPSFont.clsImageList
Imports NET_RPSFont.Public_RTN
Imports AxVSFlex8U.AxVSFlexGrid
Imports NET_PEGDLL.clsPEG
Imports Microsoft.VisualBasic.Compatibility

Imports RAMV.GlobalSettings

Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form
#Region "NET ReSize Form Variables"


	''' <summary>
	''' Reads the selection from PEG.TREE and stores it in pre_selec_node. It then highlights the
	''' list entry whose text equals the node's text and may open the node's property page.
	''' </summary>
	Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
		Dim mbChangeNode, mbFound As Boolean
		Dim lCtr, lTopLimit As Short
		Dim TreeView As System.Windows.Forms.TreeView
		Dim NewNode As System.Windows.Forms.TreeNode

		On Error GoTo ErrorHandler
		TreeView = PEG.TREE
		With TreeView
			NewNode = .SelectedNode
			pre_selec_node = .SelectedNode

			If Not NewNode Is Nothing Then
				' With an empty list this is -1, so the loop does not run, mbFound stays False and
				' the list selection is cleared.
				lTopLimit = listSpeedIndex.Items.Count - 1
				' Synchronize the list speed index with the tree so
				' the selected node is highlighted in the list
				For lCtr = 0 To lTopLimit Step 1
					' Matching is by exact item text, and the first matching index wins; later
					' duplicates are never reached.
					If VB6.GetItemString(listSpeedIndex, lCtr) = NewNode.Text Then
						mbFound = True
						' This is computed before the assignment below, so it is True only when
						' the list selection actually moves to a new index.
						mbChangeNode = listSpeedIndex.SelectedIndex <> lCtr
						listSpeedIndex.SelectedIndex = CInt(lCtr)
						Exit For
					End If
				Next lCtr
				If mbFound = False Then
					listSpeedIndex.SelectedIndex = -1
				End If
				' The call runs only when the list selection did not move, meaning the item was
				' already selected or nothing matched. The page argument is what fieldx returns
				' for the node's Tag with eProperty.PropertyPage and a semicolon separator.
				If mbChangeNode = False Then
					SetPropertyPage(fieldx(NewNode.Tag, eProperty.PropertyPage, ";"), -1, False)
				End If
			End If

		End With
Exit_Procedure:
		' Cleanup runs with errors suppressed, so releasing the references cannot jump back into
		' the handler.
		On Error Resume Next
		NewNode = Nothing
		TreeView = Nothing
		Exit Sub
ErrorHandler:
		' The log entry carries the routine name "OnNodeChange_PEGTree", not the handler's own
		' name.
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "OnNodeChange_PEGTree", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume Exit_Procedure
	End Sub
	Private Sub vsfGrid_KeyUpEvent(ByVal sender As Object, ByVal e As AxVSFlex8U._IVSFlexGridEvents_KeyUpEvent) Handles vsfGrid.KeyUpEvent
		Dim KeyCode As Short = e.keyCode
		Dim Shift As Short = e.Shift
		On Error GoTo ErrorHandler
		Select Case KeyCode
			' F5 calls SetAuthorityLevel whatever the Shift value; no other key is acted on.
			Case Keys.F5
				SetAuthorityLevel()
				KeyCode = 0
		End Select
Exit_Procedure:
		On Error Resume Next
		Exit Sub
ErrorHandler:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_KeyUp()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume Exit_Procedure
	End Sub
	''' <summary>
	''' Intercepts the Windows WM_HELP message (0x53) and passes the form's window handle to
	''' DisplayHelpFile. That message is not forwarded to the base class, while every other message
	''' is.
	''' </summary>
	Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
		Const WM_HELP As Integer = 83
		If m.Msg = WM_HELP Then
			DisplayHelpFile(Me.Handle.ToInt64())
		Else
			MyBase.DefWndProc(m)
		End If
	End Sub

	Private Sub InitializeImageList()
		Dim AppImages As System.Resources.ResourceManager
		' Thirteen slots (0 to 12), whose order matches the ImageIndex values given to the buttons
		' in InitializeViperToolbar.
		Dim AppImagesArray(12) As System.Drawing.Image
		Dim Counter As Integer
		Dim Resxpath As String
		' Declare an ImageList and fill it with images
		' from the designated folder.
		Resxpath = RAMV.GlobalSettings.CGlobalSettings.GetResxFolder()
		' Reads the ApplicationImages resource set from the Resources subfolder of the configured
		' resx folder; passing Nothing uses the default ResourceSet type.
		AppImages = System.Resources.ResourceManager.CreateFileBasedResourceManager("ApplicationImages", Resxpath + "\Resources", Nothing)
		AppImagesArray(0) = CType(AppImages.GetObject("Back"), System.Drawing.Image)
		AppImagesArray(1) = CType(AppImages.GetObject("Forward"), System.Drawing.Image)
		AppImagesArray(2) = CType(AppImages.GetObject("Check"), System.Drawing.Image)
		AppImagesArray(3) = CType(AppImages.GetObject("Compare"), System.Drawing.Image)
		AppImagesArray(4) = CType(AppImages.GetObject("Locate"), System.Drawing.Image)
		AppImagesArray(5) = CType(AppImages.GetObject("Connect"), System.Drawing.Image)
		AppImagesArray(6) = CType(AppImages.GetObject("SendReceive"), System.Drawing.Image)
		AppImagesArray(7) = CType(AppImages.GetObject("ViewHistory"), System.Drawing.Image)
		AppImagesArray(8) = CType(AppImages.GetObject("GetHistory"), System.Drawing.Image)
		AppImagesArray(9) = CType(AppImages.GetObject("Diagnostics"), System.Drawing.Image)
		AppImagesArray(10) = CType(AppImages.GetObject("Disconnect"), System.Drawing.Image)
		AppImagesArray(11) = CType(AppImages.GetObject("Security"), System.Drawing.Image)
		AppImagesArray(12) = CType(AppImages.GetObject("AccIcon"), System.Drawing.Image)
		' Images are appended, so positions 0 to 12 line up with the buttons' ImageIndex values
		' only when the image list starts empty.
		For Counter = 0 To AppImagesArray.GetUpperBound(0)
			ImageListDOTNETTool.Images.Add(AppImagesArray(Counter))
		Next
		ToolBarDOTNET.ImageList = ImageListDOTNETTool
	End Sub

	Private Sub InitializeViperToolbar()
		On Error GoTo ErrorHandler
		' Resets the page history to empty key and name collections at index 0 before the buttons
		' are built.
		With m_PageHistory
			.PageKeys = New Collection
			.PageNames = New Collection
			.PageIndex = 0
		End With
		obtnHidden = New System.Windows.Forms.ToolStripButton
		obtnBack = New System.Windows.Forms.ToolStripButton
		obtnForward = New System.Windows.Forms.ToolStripButton
		obtnCheck = New System.Windows.Forms.ToolStripButton
		obtnCompare = New System.Windows.Forms.ToolStripButton
		obtnFindReplace = New System.Windows.Forms.ToolStripButton
		obtnCall = New System.Windows.Forms.ToolStripButton
		obtnSendReceive = New System.Windows.Forms.ToolStripButton
		obtnHistory = New System.Windows.Forms.ToolStripButton
		obtnGetHistory = New System.Windows.Forms.ToolStripButton
		obtnDiagnostics = New System.Windows.Forms.ToolStripButton
		obtnDisconnect = New System.Windows.Forms.ToolStripButton
		obtnAuthorityLevel = New System.Windows.Forms.ToolStripButton
		obtnAccountNotes = New System.Windows.Forms.ToolStripButton
		' Clearing first means a repeated call rebuilds the strip instead of adding a second copy
		' of each button.
		ToolBarDOTNET.Items.Clear()
		' Back Button:
		obtnBack.Text = GetMultiString(629)
		obtnBack.Tag = "BtnBack"
		obtnBack.ToolTipText = GetMultiString(629)
		obtnBack.ImageIndex = 0
		obtnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		' Back and Forward start disabled; their state can be changed later through
		' EnabledToolbarButton.
		obtnBack.Enabled = False

		' Forward Button
		obtnForward.Text = GetMultiString(631)
		obtnForward.Tag = "BtnForward"
		obtnForward.ToolTipText = GetMultiString(631)
		obtnForward.ImageIndex = 1
		obtnForward.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnForward.Enabled = False
		' Check Button
		obtnCheck.Text = GetMultiString(637)
		obtnCheck.Tag = "BtnCheck"
		obtnCheck.ToolTipText = GetMultiString(637)
		obtnCheck.ImageIndex = 2
		obtnCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnCheck.Enabled = False
		' Compare Button
		obtnCompare.Text = GetMultiString(127)
		obtnCompare.ToolTipText = GetMultiString(127)
		obtnCompare.Tag = "BtnCompare"
		obtnCompare.ImageIndex = 3
		obtnCompare.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnCompare.Enabled = True
		' Find Replace Button
		obtnFindReplace.Text = GetMultiString(638)
		obtnFindReplace.ToolTipText = GetMultiString(638)
		obtnFindReplace.Tag = "BtnFind"
		obtnFindReplace.ImageIndex = 4
		obtnFindReplace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnFindReplace.Enabled = True
		' Call Button
		obtnCall.Text = GetMultiString(639)
		obtnCall.Tag = "BtnConnect"
		obtnCall.ToolTipText = GetMultiString(639)
		obtnCall.ImageIndex = 5
		obtnCall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnCall.Enabled = True
		' Send Receive Button
		obtnSendReceive.Text = GetMultiString(640)
		obtnSendReceive.ToolTipText = GetMultiString(640)
		obtnSendReceive.Tag = "BtnSend"
		obtnSendReceive.ImageIndex = 6
		obtnSendReceive.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnSendReceive.Enabled = False
		' View History Button
		obtnHistory.Text = GetMultiString(641)
		obtnHistory.ToolTipText = GetMultiString(641)
		obtnHistory.Tag = "BtnViewHistory"
		obtnHistory.ImageIndex = 7
		obtnHistory.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnHistory.Enabled = True
		' Get History Button
		obtnGetHistory.Text = GetMultiString(642)
		obtnGetHistory.ToolTipText = GetMultiString(642)
		obtnGetHistory.Tag = "BtnGetHistory"
		obtnGetHistory.ImageIndex = 8
		obtnGetHistory.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnGetHistory.Enabled = False
		' Diagnostics Button
		obtnDiagnostics.Text = GetMultiString(643)
		obtnDiagnostics.ToolTipText = GetMultiString(643)
		obtnDiagnostics.Tag = "BtnDiag"
		obtnDiagnostics.ImageIndex = 9
		obtnDiagnostics.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnDiagnostics.Enabled = False
		' Disconnect Button
		obtnDisconnect.Text = GetMultiString(644)
		obtnDisconnect.ToolTipText = GetMultiString(644)
		obtnDisconnect.Tag = "BtnStop"
		obtnDisconnect.ImageIndex = 10
		obtnDisconnect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnDisconnect.Enabled = False
		' Security button
		obtnAuthorityLevel.Text = GetMultiString(158)
		obtnAuthorityLevel.ToolTipText = GetMultiString(158)
		obtnAuthorityLevel.Tag = "BtnSecurity"
		obtnAuthorityLevel.ImageIndex = 11
		obtnAuthorityLevel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnAuthorityLevel.Enabled = True
		' AccountNotes button
		obtnAccountNotes.Text = GetMultiString(401) ' get text from multilingual
		obtnAccountNotes.ToolTipText = GetMultiString(401)
		obtnAccountNotes.Tag = "BtnAccountNotes"
		obtnAccountNotes.ImageIndex = 12
		obtnAccountNotes.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		obtnAccountNotes.Enabled = True

		' Only eight of the fourteen buttons created above are placed on the strip. The others
		' still keep an Enabled flag that EnabledToolbarButton reads and writes.
		ToolBarDOTNET.Items.Add(obtnBack)
		ToolBarDOTNET.Items.Add(obtnForward)
		ToolBarDOTNET.Items.Add(obtnCompare)
		ToolBarDOTNET.Items.Add(obtnFindReplace)
		ToolBarDOTNET.Items.Add(obtnAuthorityLevel)
		ToolBarDOTNET.Items.Add(obtnCall)
		ToolBarDOTNET.Items.Add(obtnHistory)
		ToolBarDOTNET.Items.Add(obtnAccountNotes)


		' The Security button shows only above level 14; for example, level 15 shows it and level
		' 14 hides it.
		If gOperator.iAuthorityLevel > 14 Then
			obtnAuthorityLevel.Visible = True
		Else
			obtnAuthorityLevel.Visible = False
		End If
		ToolBarDOTNET.Refresh()

ExitProc:
		On Error Resume Next
		Exit Sub
ErrorHandler:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "LoadCoolBar", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume ExitProc
	End Sub

	''' <summary>
	''' Indexed by an eToolbarButtons value. For a value not listed, Get returns False (the Boolean
	''' default) and Set changes nothing.
	''' </summary>
	Private Property EnabledToolbarButton(ByVal BtnNo As Short) As Boolean
		Get
			On Error GoTo ErrorHandler
			' **PURPOSE: Returns the current state of a given cool button
			Select Case BtnNo
				Case eToolbarButtons.tbBack
					EnabledToolbarButton = obtnBack.Enabled
				Case eToolbarButtons.tbForward
					EnabledToolbarButton = obtnForward.Enabled
				Case eToolbarButtons.tbCheck
					EnabledToolbarButton = obtnCheck.Enabled
				Case eToolbarButtons.tbCompare
					EnabledToolbarButton = obtnCompare.Enabled
				Case eToolbarButtons.tbFind
					EnabledToolbarButton = obtnFindReplace.Enabled
				Case eToolbarButtons.tbConnect
					EnabledToolbarButton = obtnCall.Enabled
				Case eToolbarButtons.tbSend
					EnabledToolbarButton = obtnSendReceive.Enabled
				Case eToolbarButtons.tbViewHistory
					EnabledToolbarButton = obtnHistory.Enabled
				Case eToolbarButtons.tbGetHistory
					EnabledToolbarButton = obtnGetHistory.Enabled
				Case eToolbarButtons.tbDiag
					EnabledToolbarButton = obtnDiagnostics.Enabled
				Case eToolbarButtons.tbStop
					EnabledToolbarButton = obtnDisconnect.Enabled
				Case eToolbarButtons.tbSecurity
					EnabledToolbarButton = obtnAuthorityLevel.Enabled
				' tbSoftware and tbSecurity both read the same obtnAuthorityLevel button, so they
				' always report the same state.
				Case eToolbarButtons.tbSoftware
					EnabledToolbarButton = obtnAuthorityLevel.Enabled
				Case eToolbarButtons.tbAccountNotes
					EnabledToolbarButton = obtnAccountNotes.Enabled
			End Select
ExitProc:
			On Error Resume Next
			Exit Property
ErrorHandler:
			gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "EnabledCoolButton[Get]", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
			gErrObj.Clear()
			Resume ExitProc
		End Get
		Set(ByVal Value As Boolean)
			On Error GoTo ErrorHandler
			' **PURPOSE: Sets the state of a give cool button
			' **ARGUMENTS: BtnNo, the phyiscal button location in the control
			'               Value - boolean to inidicate state
			Select Case BtnNo

				Case eToolbarButtons.tbBack
					obtnBack.Enabled = Value
				Case eToolbarButtons.tbForward
					obtnForward.Enabled = Value
				Case eToolbarButtons.tbCheck
					obtnCheck.Enabled = Value
				Case eToolbarButtons.tbCompare
					obtnCompare.Enabled = Value
				Case eToolbarButtons.tbFind
					obtnFindReplace.Enabled = Value
				Case eToolbarButtons.tbConnect
					obtnCall.Enabled = Value
				Case eToolbarButtons.tbSend
					obtnSendReceive.Enabled = Value
				Case eToolbarButtons.tbViewHistory
					obtnHistory.Enabled = Value
				Case eToolbarButtons.tbGetHistory
					obtnGetHistory.Enabled = Value
				Case eToolbarButtons.tbDiag
					obtnDiagnostics.Enabled = Value
				Case eToolbarButtons.tbStop
					obtnDisconnect.Enabled = Value
				Case eToolbarButtons.tbSecurity
					' Setting either tbSecurity or tbSoftware also rewrites this shared button's
					' caption (string 158 here, 645 below), so the last call decides which caption
					' shows.
					obtnAuthorityLevel.Text = GetMultiString(158) ' "Au&thority Level"
					obtnAuthorityLevel.Enabled = Value
				Case eToolbarButtons.tbSoftware
					obtnAuthorityLevel.Text = GetMultiString(645) ' "Acc&ept"
					obtnAuthorityLevel.Enabled = Value
				Case eToolbarButtons.tbAccountNotes
					obtnAccountNotes.Enabled = Value
			End Select
ExitProc:
			On Error Resume Next
			Exit Property
ErrorHandler:
			gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "EnabledCoolButton[Let]", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
			gErrObj.Clear()
			Resume ExitProc
		End Set
	End Property

	''' <summary>
	''' Returns its result through btnArray, which is a Short array of the button values whose
	''' Enabled flag equals bEnabled, in loop order.
	''' </summary>
	Private Sub EnabledToolbarButtons(ByRef btnArray As Object, Optional ByRef bEnabled As Boolean = True)
		' **PURPOSE: Returns an array of buttons enabled or disabled
		' **ARGUMENTS: btnArray - array of button numbers to return enabled or disabled
		'               bEnabled - optional boolean to indicate state of buttons to return
		Dim btnResults() As Short
		Dim bEntryFound As Boolean
		' Loop through the buttons
		Dim iBtnNo As Short
		On Error GoTo ErrorHandler
		' The scan covers the numeric range from tbCheck to tbAccountNotes. Which buttons it
		' includes therefore depends on the enum values lying inside that range.
		For iBtnNo = eToolbarButtons.tbCheck To eToolbarButtons.tbAccountNotes
			If Me.EnabledToolbarButton(iBtnNo) = bEnabled Then
				If Not bEntryFound Then
					' The first match creates a one-element array, and each later match grows it
					' by one while keeping earlier entries. For example, if only tbCompare and
					' tbFind are enabled and bEnabled is True, the result holds those two values.
					ReDim btnResults(0)
				Else
					ReDim Preserve btnResults(UBound(btnResults) + 1)
				End If
				bEntryFound = True
				btnResults(UBound(btnResults)) = iBtnNo
			End If
		Next iBtnNo
		If bEntryFound Then
			' Hands the caller a copy of the collected array rather than the local one.
			btnArray = VB6.CopyArray(btnResults)
		Else
			' When nothing matches, the caller gets a zero-length array instead of Nothing.
			btnArray = New Object() {}
		End If
ExitProc:
		On Error Resume Next
		Exit Sub
ErrorHandler:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "EnabledCoolButtons", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume ExitProc
	End Sub

#End Region

End Class
