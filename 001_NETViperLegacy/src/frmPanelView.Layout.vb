' Handles setup and layout events for the panel view form. Initialization applies fonts, load sets
' the icon and gets a proxy manager from a late-bound COM object, and the pivot checkbox passes
' its state to the current panel. Dragging the horizontal splitter takes three steps: mouse-down
' shows picHSplitter over imgHSplitter and sets m_bMoving, mouse-move moves the bar while that
' flag is set, and mouse-up passes the final positions to SizeControls. Resizing calls
' SizeControls again with the current splitter positions. Each handler logs errors through gErrObj
' and then resumes at ERROR_RESUME_NEXT, so the cleanup there runs whether the handler succeeded
' or failed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form
	
	Private Sub chkPivot_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPivot.CheckStateChanged
		On Error GoTo ERROR_HANDLER
		
		' The description display is off during the pivot, and the ERROR_RESUME_NEXT block turns
		' it back on and resets the cursor, whether Pivot succeeds or raises an error.
		m_bShowDescription = False
		
		If Not ppCurrent Is Nothing Then
			' Passes True only when the box is checked; with no current panel the checkbox change
			' has no other effect.
			ppCurrent.Pivot((chkPivot.CheckState = System.Windows.Forms.CheckState.Checked))
		End If
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		m_bShowDescription = True
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		Exit Sub
		
ERROR_HANDLER: 
		' Errors are logged under the name chkPivot_Click, then control returns to the cleanup
		' block.
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "chkPivot_Click", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	Private Sub frmPanelView_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error GoTo ERROR_HANDLER
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Activate", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	'UPGRADE_WARNING: Event frmPanelView.Initialize may fire when form is initialized.
	Private Sub Form_Initialize_Renamed()
		On Error GoTo ERROR_HANDLER
		
		Dim cFont As RPSFont.clsFont
		
		cFont = New RPSFont.clsFont
		' Fonts are applied to the whole Controls collection before bOkToClose is set, so a font
		' error skips that assignment.
		cFont.SetFont(Me.Controls)
		
		bOkToClose = False
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Initialize", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	
	Private Sub imgHSplitter_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgHSplitter.MouseDown
		' Converts .NET values to VB6 codes, for example MouseButtons.Left (&H100000) becomes 1
		' and Right (&H200000) becomes 2, while Keys.Shift (&H10000) becomes 1.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo ERROR_HANDLER
		
		With imgHSplitter
			' The drag bar covers the splitter image, 20 twips narrower and half as tall; a
			' 3000-twip-wide image gives a 2980-twip bar.
			picHSplitter.SetBounds(.Left, .Top, VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Width) - 20), VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Height) \ 2))
		End With
		picHSplitter.Visible = True
		' MouseMove moves the bar only while this flag is set.
		m_bMoving = True
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "imgHSplitter_MouseDown", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	Private Sub imgHSplitter_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgHSplitter.MouseMove
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo ERROR_HANDLER
		
		If m_bMoving Then
			Dim yPos As Single
			' Y is relative to imgHSplitter, so its Top is added; with Top at 4000 twips and the
			' mouse at 60, the bar moves to 4060.
			yPos = Y + VB6.PixelsToTwipsY(imgHSplitter.Top)
			picHSplitter.Top = VB6.TwipsToPixelsY(yPos)
		End If
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "imgHSplitter_MouseMove", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	Private Sub imgHSplitter_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgHSplitter.MouseUp
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		On Error GoTo ERROR_HANDLER
		
		' The vertical position comes from the dragged bar, and the horizontal one from
		' picSplitter's current Left.
		SizeControls(VB6.PixelsToTwipsX(picSplitter.Left), VB6.PixelsToTwipsY(picHSplitter.Top))
		
		picHSplitter.Visible = False
		' Clearing the flag stops later mouse moves from moving the hidden bar.
		m_bMoving = False
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "imgHSplitter_MouseUp", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	Private Sub frmPanelView_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo ERROR_HANDLER
		
		Dim objTemp As Object
		
		Me.Icon = New System.Drawing.Icon(App_Icon)
		
		' Late binding by ProgID; if creation or GetAppObject fails, m_ProxyManager keeps its
		' previous value and the error is logged.
		objTemp = CreateObject("RPSProxy.RunningService")
		m_ProxyManager = objTemp.GetAppObject
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		' Releases the temporary COM reference on both the success path and the error path.
		objTemp = Nothing
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
	
	Private Sub frmPanelView_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error GoTo ERROR_HANDLER
		
		Dim X, Y As Single
		
		'INITS
		System.Windows.Forms.Application.DoEvents()
		
		' Layout runs only while the form is wider than 9000 and taller than 6000 twips, about 600
		' by 400 pixels at 96 DPI; smaller sizes leave the controls as they are.
		If (VB6.PixelsToTwipsX(Me.Width) > 9000) And (VB6.PixelsToTwipsY(Me.Height) > 6000) Then
			X = VB6.PixelsToTwipsX(imgSplitter.Left)
			Y = VB6.PixelsToTwipsY(imgHSplitter.Top)
			SizeControls(X, Y)
		End If
		
ERROR_RESUME_NEXT: 
		On Error Resume Next
		
		Exit Sub
		
ERROR_HANDLER: 
		gErrObj.Add((Err.Number).ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Resize", , , , , gWarningLevel)
		
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		
		Resume ERROR_RESUME_NEXT
		Resume
	End Sub
End Class
