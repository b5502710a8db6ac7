Option Strict Off
Option Explicit On
Imports RPSFont
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmReplace
	Inherits System.Windows.Forms.Form
	
	' frmReplace - configurable find and replace. (Replace is necessary for GW2.000 / TR13325)
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmReplace
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmReplace
		Get
			' Recreates the default instance after disposal. The flag tells the constructor to
			' register itself as that instance.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmReplace()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	Private Const mcMODULE_NAME As String = "frmReplace"

	Private mTarget As System.Windows.Forms.Form
	Private mPeg As PEGDLL.clsPEG
	
	Private bSuspendFind As Boolean
	
	Private mbAllowEdits As Boolean
	
	Private mbWrapped As Boolean
	Private mlLastNode, mlLastParam, mlLastDSO As Integer
	Private msLastFind As String
	Private mlInitialNode, mlInitialParam, mlInitialDSO As Integer
	
	Private PegTree As TreeView
	Private mSelectedNode As Integer 'equals the item.index value of the selected treeview node.
	
	Private mbPegNodeSelected As Boolean
	
	''' <summary>
	''' Returns 0, or the error number if setup or the dialog fails. The cast below fails unless
	''' Target is a frmPanelView. With bSilent the dialog is neither shown nor closed.
	''' </summary>
	Public Function Display(ByRef Target As System.Windows.Forms.Form, ByVal bPanelEditable As Boolean, Optional ByVal bSilent As Boolean = False) As Integer
		' main entry point - specify the target and whether an execution panel is editable.
		
		On Error GoTo ErrHandler
		mTarget = Target
		mPeg = CType(Target, NET_ViperLegacy.frmPanelView).PEG
		' This must be set before ShowDialog because Load reads it to enable the replace box.
		mbAllowEdits = bPanelEditable

		' The last-match fields are reset so the first Find starts at the current cell.
		mlLastNode = -1
		mlLastParam = -1
		mlLastDSO = -1
		msLastFind = ""

		If bSilent Then
		Else
			Me.ShowDialog()
		End If
L0: 
		On Error Resume Next
		If bSilent Then
		Else
			Me.Close()
		End If
		Exit Function
ErrHandler: 
		Display = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Display", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		Resume L0
	End Function
	
	''' <summary>
	''' Flattens the tree: each node and then its descendants, depth first, become top-level
	''' nodes of PegTree, so one index walks every screen in tree order. Tags and the selection
	''' are copied so a match can be mapped back to the real tree.
	''' </summary>
	Private Sub AddNodeRecursive(ByVal node As System.Windows.Forms.TreeNode)
		
		' Add a node
		
		PegTree.Nodes.Add(New System.Windows.Forms.TreeNode(node.Text))
		PegTree.Nodes(PegTree.Nodes.Count - 1).Tag = node.Tag
		
		If node.IsSelected Then PegTree.SelectedNode = PegTree.Nodes(PegTree.Nodes.Count - 1)
		
		' add child nodes
		Dim mChildNode As System.Windows.Forms.TreeNode
		For Each mChildNode In node.Nodes
			AddNodeRecursive(mChildNode)
		Next mChildNode
		
	End Sub
	
	Private Sub GetVBTree(ByVal aTreeView As TreeView)
		
		Dim vbNode As System.Windows.Forms.TreeNode
		
		For Each vbNode In aTreeView.Nodes
			AddNodeRecursive(vbNode)
		Next vbNode
		
	End Sub
	
	Private Function SetSelectedNodeRecursive(ByVal mPegNode As System.Windows.Forms.TreeNode, ByVal selNode As System.Windows.Forms.TreeNode)
		
		Dim mChildNode As System.Windows.Forms.TreeNode
		
		Try
			' First, we test this node to see if we can set it.
			If mPegNode.Tag = selNode.Tag Then
				mPeg.TREE.SelectedNode = mPegNode
				mbPegNodeSelected = True
			End If
			
			'Loop through the peg treeview's child nodes to see if we can find a match.
			For Each mChildNode In mPegNode.Nodes
				
				' The caller must clear mbPegNodeSelected before each search; once it is set,
				' every level stops descending.
				If mbPegNodeSelected Then Exit For
				
				SetSelectedNodeRecursive(mChildNode, selNode)
			Next mChildNode
			
			
		Catch ex As Exception
			
		End Try
		
	End Function
	
	Private Sub SetSelectedNode(ByVal selNode As System.Windows.Forms.TreeNode)
		
		Dim mPegNode As System.Windows.Forms.TreeNode
		
		For Each mPegNode In mPeg.TREE.Nodes
			
			If mbPegNodeSelected Then Exit For
			
			SetSelectedNodeRecursive(mPegNode, selNode)
			
		Next mPegNode
	End Sub
	
	Private Function HasDisplayValue(ByVal oDsObject As NET_RpsTLB.IDSObject) As Boolean
		
		Try
			' Reading DisplayValue is the only test. Any exception means the object has no
			' displayable value, so it is skipped instead of aborting the search.
			Dim dummy As String = oDsObject.DisplayValue
			HasDisplayValue = True
		Catch ex As Exception
			HasDisplayValue = False
		End Try
	End Function
	
	''' <summary>
	''' Returns 0 on a match, with iEditLevel set to that parameter's edit level; 1 when nothing
	''' matched; otherwise the error number.
	''' </summary>
	Public Function Find(ByRef iEditLevel As Short) As Integer
		
		On Error GoTo ErrHandler
		
		Dim mNode As System.Windows.Forms.TreeNode
		Dim mProp As PEGDLL.clsPropertyPage
		Dim mParam As PEGDLL.clsPEGParameter
		Dim mDso As NET_RpsTLB.IDSObject
		
		Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		
		' The flat copy is rebuilt on every Find so it reflects the panel's tree as it is now.
		PegTree = New TreeView

		GetVBTree(mPeg.TREE)
		
		Dim iFindNode, iFindParam, iFindDSO As Integer
		Dim iStartNode, iEndParam, iEndDSO As Integer
		
		Dim sLookFor As String
		Dim bFound As Boolean
		
		Dim iNodeIndex As Integer
		Dim iNodeCount As Integer
		Dim iStrPos As Integer
		Dim sProp As String
		
		With PegTree
			If .SelectedNode Is Nothing Then
				mNode = .Nodes.Item(0)
			Else
				mNode = .SelectedNode
			End If
			iNodeCount = .Nodes.Count
		End With
		'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		sProp = fieldx(mNode.Tag, 2, ";")

		'skip any phantom
		If sProp = "0" Then
			' A "0" in the second Tag field marks a node with no property page. The loop moves
			' on to the next real node and stops after one full lap.
			iStartNode = mNode.Index
			iNodeIndex = iStartNode
			Do
				iNodeIndex = iNodeIndex + 1
				If iNodeIndex >= iNodeCount Then iNodeIndex = 0
				mNode = PegTree.Nodes(iNodeIndex)
				'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				sProp = fieldx(mNode.Tag, 2, ";")
			Loop Until Not sProp = "0" Or iNodeIndex = iStartNode
			If sProp = "0" Then Err.Raise(-2147220403) 'should never be necessary, but what if someone deletes all the screens?
		End If
		
		iFindNode = mNode.Index
		' iFindParam and iFindDSO are where we start looking
		' but then we change them to start at 1
		
		With mPeg.PropertyPages.Item(sProp)
			' In a pivoted page parameters run across columns and objects down rows; otherwise
			' rows are parameters and columns are objects. The same mapping places the cursor
			' on a match.
			If .Pivoted Then
				iFindParam = .Grid.Col
				iFindDSO = .Grid.Row
			Else
				iFindParam = .Grid.Row
				iFindDSO = .Grid.Col
			End If
		End With
		
		sLookFor = txtFind.Text
		' A new search text or a moved grid cursor starts a fresh search from the current
		' cell. Otherwise the cursor still sits on the last match, so the object index moves
		' one past it and the same cell is not found again.
		If Not sLookFor = msLastFind Or (Not iFindNode = mlLastNode Or Not iFindParam = mlLastParam Or Not iFindDSO = mlLastDSO) Then
			mlInitialNode = iFindNode
			mlInitialParam = iFindParam
			mlInitialDSO = iFindDSO
			mbWrapped = False
		Else
			iFindDSO = iFindDSO + 1
		End If
		
		bSuspendFind = False
		bFound = False
		
		' The scan runs to the end of the flattened tree, then wraps once and stops where this
		' search began. After the wrap, the start node is searched only up to its start
		' parameter, and that parameter only up to its start object. For example, a search
		' that begins at node 3, parameter 2, object 4 ends the second pass on that same cell.
		Do While ((iFindNode <= iNodeCount And Not mbWrapped) Or (iFindNode <= mlInitialNode And mbWrapped)) And Not bFound And Not bSuspendFind
			
			' DoEvents lets a Cancel click set bSuspendFind during a long scan; every loop
			' condition checks it.
			System.Windows.Forms.Application.DoEvents()
			
			mNode = PegTree.Nodes(iFindNode)
			'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not fieldx(mNode.Tag, 2, ";") = "0" Then
				'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				mProp = mPeg.PropertyPages.Item(fieldx(mNode.Tag, 2, ";"))
				mPeg.LoadPropertyPage(mProp.ID)
				
				If (iFindNode = mlInitialNode) And mbWrapped Then
					iEndParam = mlInitialParam
				Else
					iEndParam = mProp.ParameterCount
				End If
				
				Do While iFindParam <= iEndParam And Not bFound And Not bSuspendFind
					System.Windows.Forms.Application.DoEvents()
					mParam = mProp.PEGParameters.Item(iFindParam)
					
					If iFindNode = mlInitialNode And iFindParam = mlInitialParam And mbWrapped Then
						iEndDSO = mlInitialDSO
					Else
						iEndDSO = mProp.SubItemCount
					End If
					
					' Parameters above the operator's view level are never compared, so their
					' values can be neither found nor replaced.
					If Not (gOperator.iAuthorityLevel < mParam.ViewLevel) Then 'Skip this parameter entirely if the user can't view it.
						
						Do While (iFindDSO <= iEndDSO) And Not bFound And Not bSuspendFind
							
							System.Windows.Forms.Application.DoEvents()
							
							mDso = mParam.DSObjects.Item(iFindDSO)
							If (Not mDso Is Nothing) And HasDisplayValue(mDso) Then
								If Me.chkMatchCase.CheckState = System.Windows.Forms.CheckState.Checked Then
									If sLookFor = Trim(mDso.DisplayValue) Then
										bFound = True
									End If
								Else
									If UCase(sLookFor) = UCase(Trim(mDso.DisplayValue)) Then
										bFound = True
									End If
								End If

								' A value containing the text is a match too, in the same case
								' when Match Case is set.
								iStrPos = InStr(1, Trim(mDso.DisplayValue), sLookFor, IIf(Me.chkMatchCase.CheckState = System.Windows.Forms.CheckState.Checked, CompareMethod.Binary, CompareMethod.Text))
								If iStrPos > 0 Then
									bFound = True
								End If

								If bFound Then
									System.Windows.Forms.Application.DoEvents()

									' This position is where the next Find continues from and
									' what Replace checks against the grid cursor.
									mlLastNode = iFindNode
									mlLastParam = iFindParam
									mlLastDSO = iFindDSO

									mbPegNodeSelected = False
									SetSelectedNode(mNode)
									PegTree.SelectedNode = mNode

									' The panel switches page only when the match lies on a
									' different page from the one selected when Find started.
									If Not sProp = mProp.ID Then
										CType(mTarget, frmPanelView).SetPropertyPage(mProp.ID, -1, False)
									End If

									If mProp.Pivoted Then
										With mProp.Grid
											' TopRow scrolls the match into view before the
											' cursor is placed on it.
											.TopRow = iFindDSO
											.Row = iFindDSO
											.Col = iFindParam
										End With
									Else
										With mProp.Grid
											.TopRow = iFindParam
											.Row = iFindParam
											.Col = iFindDSO
										End With
									End If
									Exit Do
								End If
							End If
							
							iFindDSO = iFindDSO + 1
						Loop 
					End If
					
					If bFound Then Exit Do
					
					iFindDSO = 1
					iFindParam = iFindParam + 1
				Loop 
				
				If bFound Then Exit Do
				
				iFindParam = 1
			End If
			
			iFindNode = iFindNode + 1
			
			If iFindNode >= iNodeCount And Not mbWrapped Then
				iFindNode = 0
				mbWrapped = True
			End If
		Loop 
		
		If bSuspendFind Then
			Me.Close()
		Else
			If Not bFound Then
				set_top_most(Me, 0)
				MsgBox(GetMultiString(300), MsgBoxStyle.Information, GetMultiString(1859))
				set_top_most(Me, -1)
				' Clearing the last match makes the next Find start from the current cell
				' rather than one past it.
				mlLastNode = -1
				mlLastParam = -1
				mlLastDSO = -1
				Find = 1
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object mParam.EditLevel. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				iEditLevel = mParam.EditLevel
				Find = 0
			End If
			
		End If
		
L0: 
		On Error Resume Next
		' This runs on every exit, including cancel and error, so the next call compares
		' against this text.
		msLastFind = sLookFor ' don't augment index the next time
		Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		'UPGRADE_NOTE: Object mNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mNode = Nothing
		'UPGRADE_NOTE: Object mProp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mProp = Nothing
		'UPGRADE_NOTE: Object mParam may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mParam = Nothing
		'UPGRADE_NOTE: Object mDso may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mDso = Nothing
		Exit Function
ErrHandler: 
		Find = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Find", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		Resume L0
	End Function
	
	Private Function Replace_Renamed() As Integer
		
		On Error GoTo ErrHandler
		
		Dim mNode As System.Windows.Forms.TreeNode
		Dim mProp As PEGDLL.clsPropertyPage
		Dim mParam As PEGDLL.clsPEGParameter
		Dim mDso As NET_RpsTLB.IDSObject
		
		set_top_most(Me, 0)
		
		' Without a previous Find there is no flat tree, so nothing is replaced and 0 is
		' returned.
		If PegTree Is Nothing Then Exit Function
		
		Dim iFindNode, iFindParam, iFindDSO As Integer
		Dim iStartNode As Integer
		
		Dim iNodeIndex As Integer 'looping variable for iterating thru treeview nodes.
		Dim iNodeCount As Integer 'total node count for the treeview.
		
		With PegTree
			If .SelectedNode Is Nothing Then
				mNode = .Nodes.Item(0)
			Else
				mNode = .SelectedNode
			End If
			iNodeCount = .Nodes.Count
		End With
		
		Dim sPropCode As String
		
		'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		sPropCode = fieldx(mNode.Tag, 2, ";")
		
		'skip any phantom
		If sPropCode = "0" Then
			iStartNode = mNode.Index
			iNodeIndex = iStartNode
			Do
				iNodeIndex = iNodeIndex + 1
				If iNodeIndex >= iNodeCount Then iNodeIndex = 0
				mNode = PegTree.Nodes(iNodeIndex)
				'UPGRADE_WARNING: Couldn't resolve default property of object mNode.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				sPropCode = fieldx(mNode.Tag, 2, ";")
			Loop Until Not sPropCode = "0" Or iNodeIndex = iStartNode
			If sPropCode = "0" Then Err.Raise(-2147220403) 'should never be necessary, but what if someone deletes all the screens?
		End If
		
		iFindNode = mNode.Index
		
		' Only the node of the last match can hold the cell to replace.
		If iFindNode = mlLastNode Then
			mProp = mPeg.PropertyPages.Item(sPropCode)
			With mProp
				If .Pivoted Then
					iFindParam = .Grid.Col
					iFindDSO = .Grid.Row
				Else
					iFindParam = .Grid.Row
					iFindDSO = .Grid.Col
				End If
			End With
			
			' Replace writes only when the selected node and grid cursor still sit on the cell
			' the last Find matched. If the operator moved the cursor, nothing is written and
			' 0 is returned.
			If iFindParam = mlLastParam And iFindDSO = mlLastDSO Then
				mParam = mProp.PEGParameters.Item(iFindParam)
				
				' The whole display value is overwritten with the replacement text, not just
				' the matched part.
				mProp.PEGParameters.Item(iFindParam).DSObjects.Item(iFindDSO).DisplayValue = txtReplace.Text
				mProp.RefreshItem(iFindParam, iFindDSO, gOperator.iAuthorityLevel)
			End If
		End If
		
L0: 
		On Error Resume Next
		set_top_most(Me, -1)
		'UPGRADE_NOTE: Object mNode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mNode = Nothing
		'UPGRADE_NOTE: Object mProp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mProp = Nothing
		'UPGRADE_NOTE: Object mParam may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mParam = Nothing
		'UPGRADE_NOTE: Object mDso may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mDso = Nothing
		Exit Function
ErrHandler: 
		Replace_Renamed = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Replace", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		Resume L0
	End Function
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error GoTo ErrHandler
		' While a Find is running cmdFind is disabled, so Cancel only flags the scan to stop
		' and Find closes the form itself. Otherwise Cancel closes at once.
		bSuspendFind = True
		If cmdFind.Enabled = True Then
			Me.Close()
		Else
			cmdCancel.Enabled = False
		End If
	
L0: 
		On Error Resume Next
		Exit Sub
ErrHandler: 
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click", , , , , 0)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume L0
	End Sub
	
	Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click

		On Error GoTo ErrHandler
		Dim iEditLevel As Short
		' Both buttons stay disabled during Find so the DoEvents calls inside it cannot start
		' a second Find or a Replace mid-scan. cmdFind is re-enabled on every exit path.
		cmdFind.Enabled = False
		cmdReplace.Enabled = False
		
		Select Case Find(iEditLevel)
			Case 0
				If mbAllowEdits Then
					' Replace is offered only when the panel is editable and the operator's
					' authority reaches the matched parameter's edit level.
					cmdReplace.Enabled = gOperator.iAuthorityLevel >= iEditLevel
				End If
			Case 1
			Case Else
				Err.Raise(-2147218154) 'icon_replace_fai (lngCategoryCode) = "This item does not contain a field in the chosen category."
		End Select
	
L0:
		On Error Resume Next
		cmdFind.Enabled = True
		Exit Sub
		
ErrHandler:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdFind_Click", , , , , 0)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume L0
	End Sub
	
	Private Sub cmdReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReplace.Click
		
		On Error GoTo ErrHandler
		Dim iRetVal As Integer
		iRetVal = Replace_Renamed()
		If iRetVal Then
			Err.Raise(-2147218153)
		End If
		
L0:
		On Error Resume Next
		' Replace is disabled after every attempt, so each write needs a new Find first.
		cmdReplace.Enabled = False
		Exit Sub
		
ErrHandler:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdReplace_Click", , , , , 0)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume L0
	End Sub
	
	Private Sub frmReplace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim objFont As New clsFont
		objFont.SetFont(Me.Controls)
		
		VBLM_SetProperties()
		
		' set the icon before showing the form
		
		On Error GoTo ErrHandler
		
		'UPGRADE_WARNING: Couldn't resolve default property of object App_Icon. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me.Icon = New System.Drawing.Icon(App_Icon)
		' Centres the form on the primary screen; only X and Y change, so the designer size is
		' kept.
		Me.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		
		With txtFind
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
		If mbAllowEdits Then
			With txtReplace
				.Enabled = True
				'UPGRADE_WARNING: Couldn't resolve default property of object txtReplace.BackColor. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				.BackColor = System.Drawing.SystemColors.Window
			End With
		Else
			With txtReplace
				.Enabled = False
				'UPGRADE_WARNING: Couldn't resolve default property of object txtReplace.BackColor. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				.BackColor = System.Drawing.SystemColors.Control
			End With
		End If
		
		cmdFind.Enabled = True
		cmdReplace.Enabled = False
		
L0: 
		On Error Resume Next
		Exit Sub
ErrHandler: 
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume L0
	End Sub
	
	Private Sub frmReplace_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		On Error GoTo ErrHandler
		
		If Not mTarget Is Nothing Then
			'UPGRADE_WARNING: Couldn't resolve default property of object mTarget.Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If mTarget.Name = "frmPanelView" Then
				CType(mTarget, NET_ViperLegacy.frmPanelView).vsfGrid.HighLight = VSFlex8U.ShowSelSettings.flexHighlightNever
			End If
		End If
		
		mTarget = Nothing
		mPeg = Nothing
L0: 
		On Error Resume Next
		Exit Sub
ErrHandler: 
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume L0
	End Sub
	
	Private Sub VBLM_SetProperties()
		
		' A string that fails to load leaves the designer text in place.
		On Error Resume Next
		
		Me.Text = GetMultiString(638) ' "Find/Replace"
		
		Me.cmdReplace.Text = GetMultiString(668) ' "&Replace":
		Me.chkMatchCase.Text = GetMultiString(669) ' "&Match Case":
		Me.cmdCancel.Text = GetMultiString(119) ' "&Cancel"
		Me.cmdFind.Text = GetMultiString(670) ' "&Find":
		Me.Label2.Text = GetMultiString(671) ' "Replace &with:"
		Me.Label1.Text = GetMultiString(672) ' "Fi&nd what:"
		
		On Error GoTo 0
	End Sub
End Class
