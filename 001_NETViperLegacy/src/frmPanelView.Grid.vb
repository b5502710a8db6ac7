' Handles the panel's parameter grid: each grid handler turns a grid cell into a parameter index
' and a sub-item index, with chkPivot deciding whether Row or Col is the parameter, and does its
' work only when ppCurrent is set. Click and RowColChange store the chosen parameter and sub-item
' in prmCurrent and dsoCurrent and set gHelpContextID. EnterCell and MouseMove show the parameter
' description in the status bar. DblClick and KeyPress check read-only, security, authority and
' link state, then pass the cell's screen position to the sub-item's DblClick or Click. KeyPress
' picks its editor from prmCurrent, so it relies on an earlier Click or RowColChange.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports PEGDLL.clsPEG
Imports PEGDLL.clsPEGParameter
Imports PEGDLL.clsPropertyPage

Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form
	
	'Set the module constant
	
	'**** Properties and Variables ***********************************************************************************************
	
	'Initialize property variables
	
	Private Sub vsfGrid_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfGrid.ClickEvent
		Dim iRow As Short
		Dim iCol As Short
		
		On Error GoTo ErrorHandler
		
		' When the setting is L1, panel types 8 and 26 use the reverse of the usual pivot mapping.
		' Any other panel type leaves iRow and iCol at 0, so nothing below is chosen. Any other
		' setting uses the same mapping as the other handlers.
		Select Case modRegistry.ReadFromRegistry("RPS", "Installation", "ABC", "-1")
			
			Case "L1"
				
				If (m_Panel.lPanelTypeID = 8) Or (m_Panel.lPanelTypeID = 26) Then
					'If this is a Tank Alarm Panel
					If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
						iRow = vsfGrid.Row
						iCol = vsfGrid.Col
					Else
						iRow = vsfGrid.Col
						iCol = vsfGrid.Row
					End If
				End If
				
			Case Else
				
				If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
					iRow = vsfGrid.Col
					iCol = vsfGrid.Row
				Else
					iRow = vsfGrid.Row
					iCol = vsfGrid.Col
				End If
				
		End Select
		
		If Not ppCurrent Is Nothing Then
			' Indexes are 1-based. An index outside 1 to ParameterCount, or outside 1 to
			' SubItemCount, leaves the earlier selection in place rather than clearing it.
			If (iRow >= 1) And (iRow <= ppCurrent.ParameterCount) Then
				prmCurrent = ppCurrent.PEGParameters.Item(iRow)
			End If
			If (iCol >= 1) And (iCol <= ppCurrent.SubItemCount) Then
				dsoCurrent = prmCurrent.DSObjects.Item(iCol)
			End If
			If Not prmCurrent Is Nothing Then
				gHelpContextID = prmCurrent.HelpContextID
			End If
		End If
		
StatExit: 
		On Error Resume Next
		Exit Sub
ErrorHandler: 
		' Any error is recorded in gErrObj, tagged with the module and handler name, then shown,
		' logged and cleared. Control then returns to StatExit, so the handler ends without
		' raising further.
		With gErrObj
			.Add(Err.Number.ToString,  ,  ,  , Today, TimeOfDay,  , mcMODULE_NAME, "vsfGrid_Click", ,  ,  ,  , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume StatExit
		Resume
	End Sub
	
	Private Sub vsfGrid_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfGrid.DblClick
		On Error GoTo ErrorHandler
		
		Dim iRow As Short
		Dim iCol As Short
		Dim lTop As Integer
		Dim lLeft As Integer
		Dim lWidth As Integer
		Dim lHeight As Integer
		Dim sUseTankLevelDescription As String
		Dim iEditLevel As Short
		
		If Not (ppCurrent Is Nothing) Then
			If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
				iRow = vsfGrid.Col
				iCol = vsfGrid.Row
			Else
				iRow = vsfGrid.Row
				iCol = vsfGrid.Col
			End If
			
			sUseTankLevelDescription = modRegistry.ReadFromRegistry("RPS", "Installation", "ABC", "-1")
			' For the L1 setting on panel types 8 or 26, with a menu whose text starts with USER,
			' the edit level is taken from the parameter at the column index instead of the row
			' index.
			If (sUseTankLevelDescription = "L1") And ((m_Panel.lPanelTypeID = 8) Or (m_Panel.lPanelTypeID = 26)) And (Strings.Left(ppCurrent.Text, 4) = "USER") Then
				'If this is a Tank Alarm Panel and User Setup menu is selected
				iEditLevel = ppCurrent.PEGParameters.Item(iCol).EditLevel
			Else
				iEditLevel = ppCurrent.PEGParameters.Item(iRow).EditLevel
			End If
			
			If (iRow > 0) And (iCol > 0) Then
				' The gates run in this order. A read-only parameter beeps. A non-editable panel
				' shows a message whose text depends on category T. Too low an authority, or a
				' busy link, does nothing.
				If Not ppCurrent.PEGParameters.Item(iRow).ReadOnly_Renamed Then
					If bPanelEditable Then
						If gOperator.iAuthorityLevel >= iEditLevel Then
							If (mComState <> eCommStates.csBUSY) And (mComState <> eCommStates.csBUSYDISCONNECTING) Then
								' Form and grid positions are turned into twips so they add to
								' CellTop and CellLeft. They are passed in the order DblClick
								' takes them: top edge, left edge, width, height.
								lTop = VB6.PixelsToTwipsY(Me.Top) + VB6.PixelsToTwipsY(vsfGrid.Top) + vsfGrid.CellTop + 345
								' At 15 twips per pixel, a form Top of 100 px, a grid Top of 20 px
								' and a CellTop of 240 twips give lTop = 1500 + 300 + 240 + 345 =
								' 2385.
								lLeft = VB6.PixelsToTwipsX(Me.Left) + VB6.PixelsToTwipsX(vsfGrid.Left) + vsfGrid.CellLeft + 75
								lWidth = vsfGrid.CellWidth
								lHeight = vsfGrid.CellHeight
								'**** Added to Fix Problem
								If Not ppCurrent.PEGParameters.Item(iRow).DSObjects.Item(iCol) Is Nothing Then
									ppCurrent.PEGParameters.Item(iRow).DSObjects.Item(iCol).DblClick((Me), lTop, lLeft, lWidth, lHeight)
								End If
								
								' After the edit, a stolen panel with unsaved changes is marked
								' clean before its data is reloaded from m_szPIFDataFile.
								If m_bPanelStolen And m_bPanelDirty Then
									DirtyPanel = False
									PEG.PIF.LoadPIF(m_szPIFDataFile)
								End If
							End If
						End If
					Else
						'This panel is not editable. Security Setting is in effect in Database.
						'Accessing and Edit of Panel data is restricted. See your System Administrator.
						If m_Panel.sCategory = "T" Then
							MsgBox(GetMultiString(572), MsgBoxStyle.Information, GetMultiString(573))
						Else
							MsgBox(GetMultiString(574), MsgBoxStyle.Information, GetMultiString(573))
						End If
					End If
				Else
					Beep()
				End If
				' Runs after every branch, including the beep and message ones, as long as both
				' indexes are positive.
				ppCurrent.RefreshItem(iRow, iCol, gOperator.iAuthorityLevel)
				vsfGrid.Focus()
			End If
		End If
		
StatExit: 
		On Error Resume Next
		Exit Sub
ErrorHandler: 
		With gErrObj
			.Add(Err.Number.ToString,  ,  ,  , Today, TimeOfDay,  , mcMODULE_NAME, "vsfGrid_DblClick", ,  ,  ,  , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume StatExit
		Resume
	End Sub
	
	Private Sub vsfGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfGrid.EnterCell
		On Error GoTo ErrorHandler
		
		Dim iRow As Short
		
		If (m_bShowDescription) And Not (ppCurrent Is Nothing) Then
			If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
				' Only the parameter index matters here. The status bar text stays as it was when
				' descriptions are off or the index falls outside the parameter range.
				iRow = vsfGrid.Col
			Else
				iRow = vsfGrid.Row
			End If
			If (iRow >= 1) And (iRow <= ppCurrent.ParameterCount) Then
				StatusBarPanel1.Text = ppCurrent.PEGParameters.Item(iRow).Description
			End If
		End If
		
StatExit: 
		On Error Resume Next
		Exit Sub
ErrorHandler: 
		With gErrObj
			.Add(Err.Number.ToString,  ,  ,  , Today, TimeOfDay,  , mcMODULE_NAME, "vsfGrid_EnterCell", ,  ,  ,  , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume StatExit
		Resume
	End Sub
	
	Private Sub vsfGrid_KeyPressEvent(ByVal sender As Object, ByVal e As AxVSFlex8U._IVSFlexGridEvents_KeyPressEvent) Handles vsfGrid.KeyPressEvent
		On Error GoTo ErrorHandler
		If ppCurrent Is Nothing Then Exit Sub
		
		Dim lTop As Integer
		Dim lLeft As Integer
		Dim lWidth As Integer
		Dim lHeight As Integer
		Dim iRow As Short
		Dim iCol As Short
		Dim sUseTankLevelDescription As String
		Dim iEditLevel As Short
		
		If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
			iRow = vsfGrid.Col
			iCol = vsfGrid.Row
		Else
			iRow = vsfGrid.Row
			iCol = vsfGrid.Col
		End If
		
		sUseTankLevelDescription = modRegistry.ReadFromRegistry("RPS", "Installation", "ABC", "-1")
		' KeyPress repeats DblClick's choice of edit level, so both entry points apply the same
		' authority rule to the same cell.
		If (sUseTankLevelDescription = "L1") And ((m_Panel.lPanelTypeID = 8) Or (m_Panel.lPanelTypeID = 26)) And (Strings.Left(ppCurrent.Text, 4) = "USER") Then
			'If this is a Tank Alarm Panel and User Setup menu is selected
			iEditLevel = ppCurrent.PEGParameters.Item(iCol).EditLevel
		Else
			iEditLevel = ppCurrent.PEGParameters.Item(iRow).EditLevel
		End If
		
		' Codes 27, 8 and 37 to 40 open no editor, but they still reach the refresh and focus
		' steps at the end.
		Select Case e.keyAscii
			Case 27, 8, 37, 38, 39, 40
			Case Else
				If Not prmCurrent Is Nothing Then
					' These offsets (+360, +90, width less 45) differ from DblClick's. An editor
					' opened by typing therefore sits 15 twips lower and further right, and 45
					' twips narrower, than one opened by double-click.
					lTop = VB6.PixelsToTwipsY(Me.Top) + VB6.PixelsToTwipsY(vsfGrid.Top) + vsfGrid.CellTop + 360
					lLeft = VB6.PixelsToTwipsX(Me.Left) + VB6.PixelsToTwipsX(vsfGrid.Left) + vsfGrid.CellLeft + 90
					lWidth = vsfGrid.CellWidth - 45
					lHeight = vsfGrid.CellHeight
					' The editor type comes from prmCurrent, which Click or RowColChange set, not
					' from the parameter at iRow. The two match only when one of those handlers
					' ran for this cell.
					Select Case prmCurrent.ParamType
						Case NET_RpsTLB.IDSObject.eDSObjTypes.DS_NUMBER, NET_RpsTLB.IDSObject.eDSObjTypes.DS_TEXT, NET_RpsTLB.IDSObject.eDSObjTypes.DS_LIST
							If Not ppCurrent.PEGParameters.Item(iRow).ReadOnly_Renamed Then
								If bPanelEditable Then
									If gOperator.iAuthorityLevel >= iEditLevel Then
										If (mComState <> eCommStates.csBUSY) And (mComState <> eCommStates.csBUSYDISCONNECTING) Then
											' The typed character is handed to PEG before the
											' sub-item's Click is called.
											PEG.KeyPress = Chr(e.keyAscii)
											ppCurrent.PEGParameters.Item(iRow).DSObjects.Item(iCol).Click((Me), lTop, lLeft, lWidth, lHeight)
											If m_bPanelStolen And m_bPanelDirty Then
												DirtyPanel = False
												PEG.PIF.LoadPIF(m_szPIFDataFile)
											End If
										End If
									End If
								Else
									'This panel is not editable. Security Setting is in effect in Database.
									'Accessing and Edit of Panel data is restricted. See your System Administrator.
									If m_Panel.sCategory = "T" Then
										MsgBox(GetMultiString(572) & vbCrLf & GetMultiString(575), MsgBoxStyle.Information, GetMultiString(573))
									Else
										MsgBox(GetMultiString(574) & vbCrLf & GetMultiString(575), MsgBoxStyle.Information, GetMultiString(573))
									End If
								End If
							Else
								Beep()
							End If
						Case NET_RpsTLB.IDSObject.eDSObjTypes.DS_CHECK, 14
							' Open and close the combo box
							If e.keyAscii = Asc(" ") Then
								If Not ppCurrent.PEGParameters.Item(iRow).ReadOnly_Renamed Then
									If bPanelEditable Then
										If gOperator.iAuthorityLevel >= iEditLevel Then
											If (mComState <> eCommStates.csBUSY) And (mComState <> eCommStates.csBUSYDISCONNECTING) Then
												PEG.KeyPress = Chr(e.keyAscii)
												' A zero sub-item index skips Click, while the
												' dirty-panel reload check below still runs.
												If iCol <> 0 Then
													ppCurrent.PEGParameters.Item(iRow).DSObjects.Item(iCol).Click((Me), lTop, lLeft, lWidth, lHeight)
												End If
												If m_bPanelStolen And m_bPanelDirty Then
													DirtyPanel = False
													PEG.PIF.LoadPIF(m_szPIFDataFile)
												End If
											End If
										End If
									Else
										'This panel is not editable. Security Setting is in effect in Database.
										'Accessing and Edit of Panel data is restricted. See your System Administrator.
										If m_Panel.sCategory = "T" Then
											MsgBox(GetMultiString(572) & vbCrLf & GetMultiString(575), MsgBoxStyle.Information, GetMultiString(573))
										Else
											MsgBox(GetMultiString(574) & vbCrLf & GetMultiString(575), MsgBoxStyle.Information, GetMultiString(573))
										End If
									End If
								Else
									Beep()
								End If
							End If
						Case NET_RpsTLB.IDSObject.eDSObjTypes.DS_OSP
							' Do Nothing
					End Select
				End If
		End Select
		
		' Unlike DblClick, this refresh runs only when the operator's authority reaches the edit
		' level.
		If gOperator.iAuthorityLevel >= iEditLevel Then
			ppCurrent.RefreshItem(iRow, iCol, gOperator.iAuthorityLevel)
		End If
		
		vsfGrid.Focus()
		
StatExit: 
		On Error Resume Next
		Exit Sub
ErrorHandler: 
		With gErrObj
			.Add(Err.Number.ToString,  ,  ,  , Today, TimeOfDay,  , mcMODULE_NAME, "vsfGrid_KeyPress", ,  ,  ,  , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume StatExit
		Resume
	End Sub
	
	Private Sub vsfGrid_MouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex8U._IVSFlexGridEvents_MouseMoveEvent) Handles vsfGrid.MouseMoveEvent
		On Error Resume Next
		
		If Not ppCurrent Is Nothing Then
			' DoEvents lets pending messages run before the status text is set. With On Error
			' Resume Next, any failure here is ignored rather than reported.
			System.Windows.Forms.Application.DoEvents()
			'Need to set StatusBarPanel1.Text to the description of the referred parameter
			Dim i As Short
			' MouseCol and MouseRow follow the pointer, not the selected cell, so the description
			' tracks the cell under the mouse.
			If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
				i = vsfGrid.MouseCol
			Else
				i = vsfGrid.MouseRow
			End If
			If (i >= 1) And (i <= ppCurrent.ParameterCount) Then
				StatusBarPanel1.Text = ppCurrent.PEGParameters.Item(i).Description
			End If
		End If
	End Sub
	
	Private Sub vsfGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsfGrid.RowColChange
		On Error GoTo ErrorHandler
		
		Dim iRow As Short
		Dim iCol As Short
		
		' Makes the same selection as the click handler, but without the L1 case and only while
		' descriptions are shown. With m_bShowDescription off, moving by keyboard leaves
		' prmCurrent and gHelpContextID unchanged.
		If (m_bShowDescription) And Not (ppCurrent Is Nothing) Then
			If chkPivot.CheckState = System.Windows.Forms.CheckState.Checked Then
				iRow = vsfGrid.Col
				iCol = vsfGrid.Row
			Else
				iRow = vsfGrid.Row
				iCol = vsfGrid.Col
			End If
			If (iRow >= 1) And (iRow <= ppCurrent.ParameterCount) Then
				prmCurrent = ppCurrent.PEGParameters.Item(iRow)
			End If
			If (iCol >= 1) And (iCol <= ppCurrent.SubItemCount) Then
				' dsoCurrent is read from prmCurrent as it stands after the row check above.
				dsoCurrent = prmCurrent.DSObjects.Item(iCol)
			End If
			If Not prmCurrent Is Nothing Then
				gHelpContextID = prmCurrent.HelpContextID
			End If
		End If
		
StatExit: 
		On Error Resume Next
		Exit Sub
ErrorHandler: 
		With gErrObj
			.Add(Err.Number.ToString,  ,  ,  , Today, TimeOfDay,  , mcMODULE_NAME, "vsfGrid_RowColChange", ,  ,  ,  , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume StatExit
		Resume
	End Sub
	
	Private Sub TreeView1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Has no Handles clause. It passes its arguments to TreeView1_AfterSelect, so a call runs
		' the same code as a selection.
		TreeView1_AfterSelect(sender, e)
	End Sub
End Class
