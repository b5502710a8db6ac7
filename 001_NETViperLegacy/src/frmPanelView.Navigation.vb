' Lays out the panel view form and keeps its speed list, tree and property page in step.
' SizeControls places every control from two splitter positions in twips, converting to pixels per
' control. Choosing a speed selects the matching top-level tree node and loads its page; clicking
' a node selects the matching speed and loads the page only when that selection will not already
' do so. Each handler reports errors through gErrObj and leaves by its exit label.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' X is the vertical splitter position and Y the horizontal one, both in twips and passed
	''' ByRef, so the caller gets back the clamped values. The minimum is applied first, so on a
	''' form narrower than 3000 twips the maximum wins and X ends below 1500.
	''' </summary>
	Private Sub SizeControls(ByRef X As Single, ByRef Y As Single)
		
		On Error GoTo SizeControls_Error
		
		'tree minimum width is 1500 twips
		If X < 1500 Then
			X = 1500
		End If
		
		'tree maximum width is form width - 1500 twips
		If X > VB6.PixelsToTwipsX(Me.Width) - 1500 Then
			' At 15 twips per pixel, a form 400 pixels wide is 6000 twips, so any X above 4500
			' becomes 4500.
			X = VB6.PixelsToTwipsX(Me.Width) - 1500
		End If
		
		' X moves only the splitter image; the tree width comes from the client width less the
		' speed list width and a 50-twip gap, with the list pinned to the right edge.
		imgSplitter.Left = VB6.TwipsToPixelsX(X)
		listSpeedIndex.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(listSpeedIndex.Width)) + 5
		TreeView1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - (VB6.PixelsToTwipsX(listSpeedIndex.Width) + 50))
		
		frameTitles.Width = Me.ClientRectangle.Width
		lblPanel.Width = TreeView1.Width
		lblSpdIndex.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(listSpeedIndex.Left) + 20)
		lblSpdIndex.Width = listSpeedIndex.Width
		
		' The buttons keep fixed offsets of 4000, 2800 and 1200 twips from the right edge, so they
		' stay right-aligned on resize.
		cmdSave.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 4000)
		cmdOK.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 2800)
		cmdCancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 1200)
		
		vsfGrid.Width = Me.ClientRectangle.Width - 10
		
		frameBottom.Width = Me.ClientRectangle.Width
		imgHSplitter.Width = Me.ClientRectangle.Width
		
		'detail section minimum height is 2000 twips
		If Y < 2000 Then
			Y = 2000
		End If
		
		'detail section maximum height is form height - 2000 twips
		If Y > VB6.PixelsToTwipsY(Me.Height) - 2000 Then
			Y = VB6.PixelsToTwipsY(Me.Height) - 2000
		End If
		
		TreeView1.Top = lblPanel.Height + frameTitles.Height
		listSpeedIndex.Top = TreeView1.Top
		imgSplitter.Top = TreeView1.Top
		imgHSplitter.Top = VB6.TwipsToPixelsY(Y)
		' The grid starts 40 twips below the horizontal splitter and fills down to above the
		' bottom frame and status bar less 200 twips, then gains 20 pixels.
		vsfGrid.Top = VB6.TwipsToPixelsY(Y + 40)
		frameBottom.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - (VB6.PixelsToTwipsY(StatusBar1.Height) + VB6.PixelsToTwipsY(frameBottom.Height)))
		
		TreeView1.Height = VB6.TwipsToPixelsY(Y - VB6.PixelsToTwipsY(TreeView1.Top))
		listSpeedIndex.Height = TreeView1.Height
		vsfGrid.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - (Y + VB6.PixelsToTwipsY(StatusBar1.Height) + VB6.PixelsToTwipsY(frameBottom.Height) + 200))
		vsfGrid.Height += 20
		imgSplitter.Height = TreeView1.Height
		imgHSplitter.Top = VB6.TwipsToPixelsY(Y)
		
SizeControls_Exit: 
		On Error Resume Next
		Exit Sub
		
SizeControls_Error: 
		' The error is recorded with its number, date, time, module and procedure name, then
		' shown, logged and cleared before returning to the exit label.
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SizeControls", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume SizeControls_Exit
		Resume 
		
	End Sub
	
	Private Sub listSpeedIndex_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listSpeedIndex.SelectedIndexChanged
		Dim oNode As System.Windows.Forms.TreeNode
		Dim lcount As Integer
		
		On Error GoTo listSpeedIndex_Error
		
		If listSpeedIndex.SelectedIndex >= 0 Then
			' Errors are ignored during the scan, so a tree without a root leaves oNode as
			' Nothing; only root children are compared, and with no early exit the last matching
			' text wins.
			On Error Resume Next
			
			For lcount = 0 To TreeView1.Nodes(0).GetNodeCount(False) - 1
				If listSpeedIndex.SelectedItem = TreeView1.Nodes(0).Nodes(lcount).Text Then
					oNode = TreeView1.Nodes(0).Nodes(lcount)
				End If
			Next 
			
			On Error GoTo listSpeedIndex_Error
			
			If Not oNode Is Nothing Then
				TreeView1.SelectedNode = oNode
				SetPropertyPage(Fieldx(oNode.Tag, eProperty.PropertyPage, ";"), -1, False)
				TreeView1.SelectedNode.TreeView.Focus()
			End If
		End If
		
listSpeedIndex_Exit: 
		On Error Resume Next
		oNode = Nothing
		
		Exit Sub
		
listSpeedIndex_Error: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "listSpeedIndex_Click()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume listSpeedIndex_Exit
		Resume 
		
	End Sub
	
	Private Sub TreeView1_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs)
		Dim oNode As System.Windows.Forms.TreeNode
		Dim lListIndex As Short
		Dim bFound As Boolean
		Dim bLoadPage As Boolean
		
		On Error GoTo TreeView1_Error
		
		With PEG.TREE
			oNode = .SelectedNode
			If Not oNode Is Nothing Then
				'find the speeds and match the node
				For lListIndex = 0 To listSpeedIndex.Items.Count - 1
					If VB6.GetItemString(listSpeedIndex, lListIndex) = oNode.Text Then
						bFound = True
						' Setting SelectedIndex to a new value raises
						' listSpeedIndex_SelectedIndexChanged, which loads the page, so this
						' method loads it only when the index is unchanged or no speed matched.
						bLoadPage = (listSpeedIndex.SelectedIndex <> lListIndex)
						listSpeedIndex.SelectedIndex = lListIndex
						Exit For
					End If
				Next lListIndex
				If Not bFound Then
					listSpeedIndex.SelectedIndex = -1
				End If
				
				'If the user selects the same PP Node, do not reload!
				If Not bLoadPage Then
					Call SetPropertyPage(Fieldx(oNode.Tag, eProperty.PropertyPage, ";"), -1, False)
				End If
			End If
		End With
		
TreeView1_Exit: 
		On Error Resume Next
		
		oNode = Nothing
		
		Exit Sub
		
TreeView1_Error: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "TreeView1_NodeClick", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume TreeView1_Exit
		Resume 
		
	End Sub
	
	Private Sub chkColor_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkColor.CheckStateChanged
		Dim lLine As Integer
		Dim sLicenseType As String
		Dim Grid As Object
		
		On Error GoTo chkColor_Click_Error
		
		' m_bShowDescription stays False during the refresh and is set back to True at the exit
		' label, which the error path also reaches.
		m_bShowDescription = False
		gPropertyPageColors = chkColor.CheckState
		If Not ppCurrent Is Nothing Then
			
			' Coloring is on only for Checked (state 1); Unchecked and Indeterminate both turn it
			' off.
			ppCurrent.ShowColor = (gPropertyPageColors = 1)
			
			'checking to see if a user has tried to set the L1 license
			sLicenseType = ReadFromRegistry("RPS", "Installation", "ABC", "-1")
			'set the property page to be off if :
			'they don't have enough racks to use an L1 license (new USERS)
			'set to false
			'not checked (old user panels) set to false
			If (sLicenseType = "L1") And ((m_Panel.lPanelTypeID = ePanelType.VDC_60_Ft) Or (m_Panel.lPanelTypeID = ePanelType.VDC_60_Ft_Two_Speed)) And (VB.Left(ppCurrent.Text, 4) = "USER") Then
				ppCurrent.LicenseType = True
			Else
				ppCurrent.LicenseType = False
			End If
			
			ppCurrent.Refresh(gOperator.iAuthorityLevel)
			
			' The grid is used late-bound; after the refresh it selects the origin and moves to
			' row 1 and column 1 when they exist.
			Grid = ppCurrent.Grid
			Call Grid.Select(0, 0)
			If Grid.Rows > 1 Then
				Grid.Row = 1
				If Not Grid.get_RowIsVisible(1) Then
					lLine = Grid.CellTop
				End If
			End If
			
			If Grid.Cols > 1 Then
				Grid.Col = 1
				If Not Grid.get_ColIsVisible(1) Then
					lLine = Grid.CellLeft
				End If
			End If
			
			Grid = Nothing
		End If
		
chkColor_Click_Exit: 
		On Error Resume Next
		
		m_bShowDescription = True
		
		Exit Sub
		
chkColor_Click_Error: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "chkColor_Click", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume chkColor_Click_Exit
		Resume 
		
	End Sub
	
End Class
