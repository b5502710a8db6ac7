Imports System.ComponentModel
Friend Class frmCustInput
	Inherits System.Windows.Forms.Form
	
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmCustInput
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmCustInput
		Get
			' A default instance that has been closed and disposed is replaced by a new one.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag makes the constructor register this new form as the default instance.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCustInput()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCustInput)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Const mcMODULE_NAME As String = "frmCustInput"
	''' <summary>
	''' Set by the button handlers and read by GetFileName after the dialog returns.
	''' </summary>
	Private m_Status As eFileActions
	
	'
	'Description:
	'
	'   Purpose: Asks the user what to do with a panel or template name
	'             that already exists.
	'
	'Parameters:
	'   NewFileName ( Byref ) -
	'      The existing name; receives the revised name when OK is pressed
	'   Category    (ByRef)   -
	'     "U" for a panel, any other value for a template
	'
	'Returns: The action chosen by the user
	'
	'Creation Date: 02/01/2002
	
	Public Function GetFileName(ByRef NewFileName As String, Optional ByRef Category As String = "U") As eFileActions
		
		On Error GoTo ErrHandler
		
		' Start from cancel so that any way the dialog ends without a button choice reports
		' FILE_CANCEL to the caller.
		m_Status = eFileActions.FILE_CANCEL
		
		' MaxLength only limits typing, so an existing name longer than 32 characters is still
		' shown in full here.
		txtRevisedPnlName.Text = NewFileName
		
		Dim sMsg As String
		
		If Category = "U" Then
			
			Me.Text = GetMultiString(213) 'Panel Name Exists
			
			
			' An empty name selects the message that has no name in it.
			If NewFileName <> "" Then
				sMsg = GetMultiString(217) 'A Panel Named PANEL already exists. What would you like to do?
				sMsg = ReplaceVariable(sMsg, "PANEL", NewFileName)
			Else
				sMsg = GetMultiString(219) 'A Template already exists. What would you like to do?
			End If
			
			lblGetNewPanelName.Text = sMsg
			
		Else
			
			Me.Text = GetMultiString(221) 'Template Name Exists
			
			If NewFileName <> "" Then
				sMsg = GetMultiString(222) 'A Template NAMED TEMPLATE already exists. What would you like to do?
				sMsg = ReplaceVariable(sMsg, "TEMPLATE", NewFileName)
			Else
				sMsg = GetMultiString(223) 'A Template already exists. What would you like to do?
			End If
			
			lblGetNewPanelName.Text = sMsg
			
		End If
		
		' Each button handler hides the form, which ends this modal call. Escape runs cmdCancel,
		' so it asks for confirmation too.
		Me.ShowDialog()
		
		' Only OK sends a name back. Skip, Skip All, Overwrite and Cancel leave NewFileName as it
		' was passed in.
		If m_Status = eFileActions.FILE_RENAME Then
			
			' A name typed by the user is at most 32 characters, but an untouched long name comes
			' back at its full length.
			NewFileName = txtRevisedPnlName.Text
			
		End If
		
		GetFileName = m_Status
		
HandleExit: 
		
		On Error Resume Next
		' Reached on both the normal and the error path, so the form is closed either way.
		Me.Close()
		Exit Function
		
ErrHandler: 
		
		' Errors are reported and logged, and the function then returns the status it held when
		' the error occurred.
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetFileName()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		
		
		Resume HandleExit
		Resume
		
	End Function
	
	'
	'Description:
	'   Called when the Cancel button is pressed
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error GoTo ErrHandler
		
        Dim Msg As String = GetMultiString(225) & vbNewLine & vbNewLine & GetMultiString(226)
		' Only Yes ends the dialog. No leaves it open for another choice.
		If MsgBox(Msg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, GetMultiString(227)) = MsgBoxResult.Yes Then
			m_Status = eFileActions.FILE_CANCEL
			Me.Hide()
		End If
		
HandleExit: 
		
		On Error Resume Next
		Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	'
	'Description:
	'   Called when the Ok button is pressed
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error GoTo ErrHandler
		
		m_Status = eFileActions.FILE_RENAME
		Me.Hide()
		
HandleExit: 
		
		On Error Resume Next
		Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOK_Click()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	'
	'Description:
	'   Called when the Over Write button is pressed
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002
	
	Private Sub cmdOverWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOverWrite.Click
		On Error GoTo ErrHandler
		
		m_Status = eFileActions.FILE_OVERWRITE
		Me.Hide()
		
HandleExit: 
		
		On Error Resume Next
		Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOverWrite_Click()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	'
	'Description:
	'   Called when the Skip button is pressed
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002
	
	Private Sub cmdSkip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSkip.Click
		On Error GoTo ErrHandler
		
		m_Status = eFileActions.FILE_SKIP
		Me.Hide()
		
HandleExit: 
		
		On Error Resume Next
		Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdSkip_Click()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	'
	'Description:
	'   Called when the Skip All button is pressed
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002
	
	Private Sub cmdSkipAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSkipAll.Click
		On Error GoTo ErrHandler
		
		m_Status = eFileActions.FILE_SKIPALL
		Me.Hide()
		
HandleExit: 
		
		On Error Resume Next
		Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdSkipAll_Click()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	'
	'Description:
	'
	'   Purpose: Sets the fonts and the translated captions of the form.
	'
	'Parameters: None
	'
	'Returns: Nothing
	'
	'Creation Date: 02/01/2002
	
	Private Sub frmCustInput_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		On Error GoTo ErrHandler
		
		Dim clsFontObj As RPSFont.clsFont
        clsFontObj = New RPSFont.clsFont
        With clsFontObj
            .SetFont(Me.Controls)
        End With
		
		' Captions are set after the fonts are applied by SetFont.
		VBLM_SetProperties()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
		
HandleExit: 
		
		On Error Resume Next
        Exit Sub
		
ErrHandler: 
		
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume HandleExit
		Resume
		
	End Sub
	
	Private Sub VBLM_SetProperties()
		' A string that fails to load does not stop the remaining captions from being set.
		On Error Resume Next
		
        Me.Text = GetMultiString(213) 'Panel Name Exists
        cmdSkipAll.Text = GetMultiString(214) 'Skip &All
        cmdSkip.Text = GetMultiString(215) 'Skip
        cmdOverWrite.Text = GetMultiString(216) 'OverWrite
        cmdCancel.Text = GetMultiString(119) 'Cancel
        cmdOK.Text = GetMultiString(101) 'OK
		On Error GoTo 0
		
	End Sub
End Class
