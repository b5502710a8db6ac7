' Shows, as a modal dialog, the event history recorded for one panel in a seven-column VSFlexGrid.
' Display sets the title from the string table, shows or hides the retrieve button, and empties
' the grid down to its header row. It then has FillHistoryData read the matching History rows,
' joined to tblHistoryGroupEvents, from the secured History database into the grid before
' ShowDialog blocks. Form_Initialize_Renamed defines the column headers, widths and alignment that
' the tab-separated rows line up with, while the Resize handler keeps the grid and buttons
' anchored to the form edges. DefInstance hands out one shared form, and the Done button ends the
' dialog by setting DialogResult.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmUnitHistory
	Inherits System.Windows.Forms.Form
	
	Const mcMODULE_NAME As String = "frmUnitHistory"
	Private Shared m_vb6FormDefInstance As frmUnitHistory
	Private Shared m_InitializingDefInstance As Boolean
	
	''' <summary>
	''' Creates a new form only when none exists or the previous one was disposed, so repeated calls
	''' reuse the same dialog; the initializing flag is raised only while the constructor runs.
	''' </summary>
	Public Shared Property DefInstance() As frmUnitHistory
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmUnitHistory()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Returns 0 in every path shown, including when an exception is caught. RetrieveButton is only
	''' read, to set the visibility of cmdHistory.
	''' </summary>
	Public Function Display(ByVal szPanelGUID As String, ByVal szPanelName As String, Optional ByRef RetrieveButton As Boolean = False) As Integer
		
		Dim szSelTblHistory As String
		Dim szTitle As String
		
		Try
			'RetrieveButton is optional
			
			Display = 0
			
			' String 716 is expected to contain a PANEL variable, which ReplaceVariable swaps for
			' the panel name.
			szTitle = GetMultiString(716)
			szTitle = ReplaceVariable(szTitle, "PANEL", szPanelName)
			Me.Text = szTitle
			'Fill the panel history with records from the History table
			szSelTblHistory = "SELECT * FROM History INNER JOIN tblHistoryGroupEvents ON History.EventID = tblHistoryGroupEvents.EventID WHERE History.PanelGUID = '" & Replace(szPanelGUID, "'", "''") & "'" & "ORDER BY CreateDate,EventDate,EventTime"
			
			cmdHistory.Visible = RetrieveButton
			' The form may be shown again, so earlier rows are cleared first.
			faUnitHistory.Rows = 1
			' The query doubles any single quote in the GUID so it stays inside the SQL literal,
			' and sorts rows by CreateDate, EventDate and EventTime.
			FillHistoryData(faUnitHistory, szSelTblHistory)
			
			' Blocks until cmdDone sets DialogResult or the user closes the window.
			Me.ShowDialog()
		Catch ex As Exception
			' Errors raised by FillHistoryData, including its database failures, surface here as a
			' message box with the full exception text, and the dialog is then not shown.
			MessageBox.Show(ex.ToString())
		End Try
	End Function
	
	
	Private Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click
		
		On Error GoTo ERROR_HANDLER
		
		' Setting the result ends ShowDialog in Display without disposing the form, so DefInstance
		' can hand the same form back; under Mono, Hide would leave the owner window disabled.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		
EXIT_HANDLER: 
		On Error Resume Next
		Exit Sub
		
ERROR_HANDLER: 
		'handle error
		With gErrObj
			' Logged with warning level 0, whereas Form_Load uses gWarningLevel. The sequence adds
			' the entry, shows it, writes it to the log and clears it before resuming.
			.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdDone_Click()", , , , , 0)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume EXIT_HANDLER
		Resume
	End Sub
	
	''' <summary>
	''' Column 0 holds the record GUID with a default width of 0, keeping it hidden unless
	''' ColumnWidth returns a stored width for the UnitHistory grid. The other six columns take the
	''' panel name, event date, account, area, event name and details values that FillHistoryData
	''' adds per row.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		Dim fnt As New RPSFont.clsFont
		Dim TitleList, ColWidths, ColAlignment As Object
		Dim i As Short
		
		fnt.SetFont(Me.Controls)
		
		TitleList = New Object() {"GUID", GetMultiString(190), GetMultiString(407), GetMultiString(765), GetMultiString(766), GetMultiString(767), GetMultiString(761)}
		ColWidths = New Object() {0, 1500, 2500, 1000, 1000, 2000, 2000}
		' Every column is left-centred except the last, which uses general alignment.
		ColAlignment = New Object() {VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignGeneral}
		
		With faUnitHistory
			For i = 0 To 6
				.set_TextMatrix(0, i, TitleList(i))
				.set_ColAlignment(i, ColAlignment(i))
				.set_ColWidth(i, ColumnWidth("UnitHistory", i, ColWidths(i)))
			Next i
			
		End With
		
	End Sub
	
	Private Sub frmUnitHistory_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Captions are set before the error handler is armed; VBLM_SetProperties ignores its own
		' errors.
		VBLM_SetProperties()
		
		On Error GoTo ERROR_HANDLER
		
		CenterForm((Me))
		
EXIT_HANDLER: 
		On Error Resume Next
		Exit Sub
		
ERROR_HANDLER: 
		'handle error
		With gErrObj
			.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume EXIT_HANDLER
		Resume
	End Sub
	
	Private Sub frmUnitHistory_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		' Any failed assignment is skipped and the remaining ones still run.
		On Error Resume Next
		
		' Sizes are worked out in twips and converted back to pixels. At 15 twips per pixel, an
		' 800-pixel-wide form is 12000 twips; minus 500 leaves 11500, about 767 pixels of grid.
		' The grid leaves 1600 twips below it for the buttons.
		faUnitHistory.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((Me.Width)) - 500)
		faUnitHistory.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.Height)) - 1600)
		
		' Done sits 300 twips in from the right edge and 600 up from the bottom; cmdHistory is
		' placed 200 twips to its left on the same row.
		cmdDone.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((Me.Width)) - VB6.PixelsToTwipsX((cmdDone.Width)) - 300)
		cmdDone.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.Height)) - VB6.PixelsToTwipsY((cmdDone.Height)) - 600)
		
		cmdHistory.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((cmdDone.Left)) - VB6.PixelsToTwipsX((cmdHistory.Width)) - 200)
		cmdHistory.Top = cmdDone.Top
	End Sub
	
	Private Sub VBLM_SetProperties()
		
		On Error Resume Next
		
		' Errors from the string table are ignored so one missing caption does not stop the other;
		' On Error GoTo 0 then restores normal error raising.
		cmdDone.Text = GetMultiString(129)
		cmdHistory.Text = GetMultiString(717)
		
		On Error GoTo 0
	End Sub
	
	
	''' <summary>
	''' Has no handler of its own, so raised errors propagate to the Try block in Display. A
	''' non-zero code from OpenSecureDB is raised as is, while a failed CreateDynaWise raises
	''' vbObjectError + 2602.
	''' </summary>
	Private Sub FillHistoryData(ByRef fa As AxVSFlex8U.AxVSFlexGrid, ByRef SQL As String)
		
		Dim RS As DAO.Recordset
		Dim DB As DAO.Database
		Dim dataDatabase As String = "History"
		
		Dim lRetVal As Integer
		Dim szLongFormatDateTime As String
		Dim szLongFormatTime As String
		Dim szEventDate As String
		Dim DateConv As Object
		
		lRetVal = OpenSecureDB(dataDatabase, DB)
		If lRetVal <> 0 Then
			Err.Raise(lRetVal)
		End If
		
		lRetVal = gDbObj.CreateDynaWise(DB, RS, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "History", DAO.RecordsetOptionEnum.dbReadOnly)
		If lRetVal <> 0 Then
			Err.Raise(vbObjectError + 2602)
		End If
		
		' MoveFirst is skipped on an empty recordset, where DAO would raise a no-current-record
		' error; the loop below then adds no rows.
		If Not RS.EOF Then
			RS.MoveFirst()
		End If
		
		' Late-bound COM object created by ProgID; Option Strict Off lets its methods be called
		' through an Object variable.
		DateConv = CreateObject("DateConversions.CDate")
		
		' The listed panel types get a date-time format without year or seconds, and every other
		' type keeps the year. Times shown alone always drop seconds.
		Select Case giPanelType
			Case ePanelType.pnl9412, ePanelType.pnl9112, ePanelType.pnl7412, ePanelType.pnl7212, ePanelType.pnl5800, ePanelType.pnl5900, ePanelType.pnl9112B1, ePanelType.pnl7212B1, ePanelType.pnl9512G, ePanelType.pnl7512G, ePanelType.pnl7312G, ePanelType.pnl9412GV2, ePanelType.pnl7412GV2, ePanelType.pnl7212GV2
				szLongFormatDateTime = DateConv.GetDateTimeFormatWithoutYearAndSec()
			Case Else
				szLongFormatDateTime = DateConv.GetDateTimeFormatWithoutSec()
		End Select
		szLongFormatTime = DateConv.GetTimeFormatWithoutSec()
		
		
		Do While Not RS.EOF
			szEventDate = ""
			If Not IsDBNull(RS.Fields("EventDate").Value) Then
				' A value whose year is 1899, the base date of OLE Automation dates, holds only a
				' time of day, so only the time is shown; a year of 99 is handled the same way.
				If Year(CDate(RS.Fields("EventDate").Value)) = 1899 Or Year(CDate(RS.Fields("EventDate").Value)) = 99 Then
					szEventDate = Format(CDate(RS.Fields("EventDate").Value), szLongFormatTime)
				Else
					szEventDate = Format(CDate(RS.Fields("EventDate").Value), szLongFormatDateTime)
				End If
			End If
			
			' Fields are joined with tabs in the same order as the seven grid columns, with the
			' event name upper-cased; AddItem appends the row below the existing ones.
			fa.AddItem(RS.Fields("GUID").Value & vbTab & RS.Fields("PanelName").Value & vbTab & szEventDate & vbTab & RS.Fields("AccountNum").Value & vbTab & RS.Fields("AreaNum").Value & vbTab & UCase(RS.Fields("EventName").Value) & vbTab & RS.Fields("Details").Value)
			
			RS.MoveNext()
		Loop
		
		' Both objects are closed only after the whole recordset is read, and the cursor is then
		' set back to the arrow.
		RS.Close()
		DB.Close()
		
		'SET THE CURSOR ICON = ARROW
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
End Class
