' A Windows form that compares two panel configuration files, a source and a target, and lists
' every item whose value differs. Display loads the target through a dynamically loaded assembly,
' takes the source from the panel view's PEG, and then shows the form modally. Compare runs
' BeginCompare, which walks every property page, parameter and item. For each item it switches the
' shared PEG between the two configurations, reads the value from each, and adds one tab-joined
' grid row per difference. A shared interruption flag links Cancel, Closing, OK and the compare
' loop. The grid can then be printed through a report assembly that is loaded at run time.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.ComponentModel
Imports NET_RpsTLB
Imports RAMV.DatFileIntegration

Friend Class frmCompare
	
	Inherits System.Windows.Forms.Form
	
	'**************************************************************************************************
	'** CLASS:           Compare.frm
	'** PROJECT:         VIPER 1.84152
	'** DESCRIPTION:     Generates a report of differences between two PIFs
	'**************************************************************************************************
	Const mcMODULE_NAME As String = "frmCompare"

	Private m_Peg As PEGDLL.clsPEG
	Private m_PifTarget As IPifDef
	Private m_PifSource As IPifDef
	Private m_szPanelGUID As String
	Private m_bInterrupted As Boolean
	
	''' <summary>
	''' Grid column order. The header setup loops over these values, and every row built in
	''' BeginCompare joins exactly these five fields with tabs in this same order, so reordering
	''' them would shift the data under the wrong headers.
	''' </summary>
	Private Enum eColID
		colPAGE
		colPARAMETER
		colITEM
		colSOURCE
		colTARGET
	End Enum

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmCompare
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Returns a single lazily created form, and builds a new one if the previous instance has been
	''' disposed.
	''' </summary>
	Public Shared Property DefInstance() As frmCompare
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCompare()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCompare)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	Private Function BeginCompare() As Integer
		Dim objPage As PEGDLL.clsPropertyPage
		Dim objParm As PEGDLL.clsPEGParameter
		Dim objDSObj As IDSObject
		Dim varSourceItemVal As Object
		Dim varTargetItemVal As Object
		Dim sPageName As String
		Dim sItemDesc As String
		Dim sRowData As String
		Dim iDayCtr As Short

		' Setting Rows to 1 next keeps only the header row, so a repeated compare starts from an
		' empty result list.
		On Error GoTo ErrHand

		' set up initial conditions
		vsfCompare.Rows = 1
		' The PEG is taken from the panel view again rather than from the one passed to Display.
		' Its PIF is switched back and forth below.
		m_Peg = frmPanelView.DefInstance.PEG

		' set up progress bar
		ProgressBar1.Maximum = m_Peg.PropertyPages.Count
		ProgressBar1.Value = 0
		ProgressBar1.Visible = True
		m_bInterrupted = False		'clear flag, meaning that compare is not interrupted
		' allow cancel
		cmdCancel.Enabled = True

		' loop thru property pages/parameters
		For Each objPage In m_Peg.PropertyPages

			' Cancel only sets m_bInterrupted. The DoEvents calls at each loop level let that
			' click be processed, and the flag is checked at page, parameter and item level so the
			' loops exit at the next step.
			If m_bInterrupted Then Exit For

			ProgressBar1.Value = ProgressBar1.Value + 1
			Application.DoEvents()
			' Pages are loaded on demand, so their parameters and items exist before they are
			' walked.
			If Not objPage.Loaded Then m_Peg.LoadPropertyPage(objPage.ID)
			For Each objParm In objPage.PEGParameters

				If m_bInterrupted Then Exit For

				Application.DoEvents()

				' save page name
				sPageName = objPage.Text

				' cycle through all items in parameters
				For Each objDSObj In objParm.DSObjects

					If m_bInterrupted Then Exit For

					Application.DoEvents()

					' save item desc
					If IsNumeric(objDSObj.Key) Then
						'*** MetaBuilder does not handle all characters in
						'** item descriptions - use alternative string
						sItemDesc = Trim(CStr(objPage.SubItemText(CInt(objDSObj.Key)).Value))
					Else
						' Any key that is not numeric gets a fixed localized description instead
						' of a sub-item text.
						sItemDesc = modRemoteMan.GetMultiString(135)
					End If

					' if item no longer displayed, skip it
					If sItemDesc <> "ERROR" Then

						' SOURCE:  get value
						m_Peg.PIF = m_PifSource
						Application.DoEvents()
						'*** MetaBuilder will return an array of days only for
						' ***OSP parameters - Array property
						If objParm.ParamType = IDSObject.eDSObjTypes.DS_OSP Then
							varSourceItemVal = objDSObj.Value
						Else
							varSourceItemVal = objDSObj.DisplayValue
						End If

						' TARGET: get value
						m_Peg.PIF = m_PifTarget
						Application.DoEvents()
						'*** MetaBuilder will return an array of days only for
						' ***OSP parameters - Array property
						If objParm.ParamType = IDSObject.eDSObjTypes.DS_OSP Then
							varTargetItemVal = objDSObj.Value
						Else
							varTargetItemVal = objDSObj.DisplayValue
						End If

						' if values not equal ...
						If objParm.ParamType = IDSObject.eDSObjTypes.DS_OSP Then
							' Each day that differs gets its own row, with the day shown in
							' brackets and a localized marker placed in the source or the target
							' column. The marker goes in the source column when the source day
							' value is true, and in the target column otherwise.
							For iDayCtr = 0 To 365
								If varSourceItemVal(iDayCtr) <> varTargetItemVal(iDayCtr) Then
									' if access not authorized, don't display parameters values
									If gOperator.iAuthorityLevel >= objParm.ViewLevel Then
										If varSourceItemVal(iDayCtr) Then
											sRowData = sPageName & vbTab & objParm.Text & vbTab & sItemDesc & " (" & GetHolidayIndexDay(iDayCtr) & ")" & vbTab & GetMultiString(1905) & vbTab
										Else
											sRowData = sPageName & vbTab & objParm.Text & vbTab & sItemDesc & " (" & GetHolidayIndexDay(iDayCtr) & ")" & vbTab & vbTab & GetMultiString(1905)
										End If
										vsfCompare.AddItem(sRowData)
									Else
										vsfCompare.AddItem(sPageName & vbTab & objParm.Text & vbTab & sItemDesc & vbTab & vbTab)
										Exit For
									End If
								End If
							Next
						Else
							' The embedded-null removal applies only to the source value and
							' happens after the comparison, so it affects the displayed text only.
							If varSourceItemVal <> varTargetItemVal Then
								varSourceItemVal = Replace(CStr(varSourceItemVal), Chr(0), "") ' remove embedded nulls
								' if access not authorized, don't display parameters values
								If gOperator.iAuthorityLevel >= objParm.ViewLevel Then
									sRowData = sPageName & vbTab & objParm.Text & vbTab & sItemDesc & vbTab & varSourceItemVal & vbTab & varTargetItemVal
								Else
									sRowData = sPageName & vbTab & objParm.Text & vbTab & sItemDesc & vbTab & vbTab
								End If
								vsfCompare.AddItem(sRowData)
							End If
						End If
					End If
				Next objDSObj
			Next objParm
		Next objPage

		ProgressBar1.Visible = False
		' The source configuration is reattached so the PEG is left as it was before the compare.
		' Display also reattaches it after the dialog closes.
		m_Peg.PIF = m_PifSource

		cmdCancel.Enabled = False

		BeginCompare = 0

ErrExit:
		On Error Resume Next
		objPage = Nothing
		objParm = Nothing
		objDSObj = Nothing
		System.Windows.Forms.Cursor.Current = Cursors.Default
		Exit Function

ErrHand:
		' The error number is returned to cmdCompare_Click, which treats any nonzero result as a
		' failure.
		BeginCompare = Err.Number
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "BeginCompare()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
		End With
		Resume ErrExit
		Resume
	End Function

	''' <summary>
	''' Turns a day index from a 366-day layout into a day label. In a leap year, index 59 is Jan 1
	''' + 59 = Feb 29 and index 60 is Mar 1. In a non-leap year, 59 returns "02/29" directly, and 60
	''' gives Jan 1 + 60 = Mar 2, minus one = Mar 1. Every index therefore keeps the same calendar
	''' day in any year.
	''' </summary>
	Private Function GetHolidayIndexDay(ByVal iDOY As Short) As String
		Dim varDOY As String
		Dim oDate As Object

		On Error Resume Next

		' A date with no year is taken in the current year, which is why the leap-year check below
		' uses Year(Now).
		varDOY = DateAdd(Microsoft.VisualBasic.DateInterval.Day, iDOY, CDate("01/01"))

		' if non-leap year do not display possible Feb 29 date
		If Not isLeapYear(Year(Now)) Then
			If iDOY = 59 Then
				Return "02/29"
			ElseIf iDOY > 59 Then
				' adjust date - day of year position for non-leap year
				varDOY = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, CDate(varDOY))
			End If
		End If

		' get m/d from full day
		oDate = CreateObject("DateConversions.CDate")
		GetHolidayIndexDay = oDate.BuildDayMonth(CDate(varDOY))
	End Function

	''' <summary>
	''' Uses the Gregorian rule: 2024 is a leap year, 1900 is not (divisible by 100 but not by 400),
	''' and 2000 is (divisible by 400).
	''' </summary>
	Private Function isLeapYear(ByVal yr As Short) As Boolean
		Dim bLeapYear As Boolean

		On Error Resume Next

		bLeapYear = False

		If yr Mod 4 = 0 Then bLeapYear = True
		If yr Mod 100 = 0 And yr Mod 400 <> 0 Then bLeapYear = False

		Return bLeapYear
	End Function

	''' <summary>
	''' Prepares both configurations and the grid, shows the form modally, and returns 0 or the
	''' error number. The form stays open until cmdOK sets DialogResult.
	''' </summary>
	Public Function Display(ByVal PEG As PEGDLL.clsPEG, ByVal PDName As String, ByRef szSourceDat As String, ByRef szSourceName As String, ByRef szSourceGUID As String, ByRef szTargetDat As String, ByRef szTargetName As String, ByRef szTargetGUID As String) As Integer
		Dim iRet As Integer
		Dim szAssembly As String
		Dim objAssembly As System.Reflection.Assembly

		On Error GoTo ErrHand

		m_Peg = PEG
		m_szPanelGUID = szSourceGUID

		' The assembly name is the part of PDName before its first dot. For example, "Abc.Def"
		' loads Abc.dll from the application folder and creates the type "Abc.Def". A PDName with
		' no dot makes Substring fail, which goes to ErrHand.
		szAssembly = AppDomain.CurrentDomain.BaseDirectory & PDName.Substring(0, PDName.IndexOf(".")) & ".dll"
		objAssembly = System.Reflection.Assembly.LoadFrom(szAssembly)  'Load the assembly
		m_PifTarget = objAssembly.CreateInstance(PDName, True)

		m_PifSource = frmPanelView.DefInstance.PEG.PIF

		' Any nonzero result from LoadPIF is turned into an error, so the form is never shown with
		' an unloaded target.
		iRet = m_PifTarget.LoadPIF(szTargetDat)
		If iRet Then
			Err.Raise(-2147218150)
		End If
		' The target takes the panel type and name from the source, so both configurations
		' describe the same panel.
		m_PifTarget.PanelType = m_PifSource.PanelType
		m_PifTarget.PanelName = m_PifSource.PanelName

		lblSource.Text = szSourceName
		lblTarget.Text = szTargetName

		With vsfCompare
			' Merging the page and parameter columns groups consecutive rows that repeat the same
			' page and parameter.
			.MergeCells = VSFlex8U.MergeSettings.flexMergeFree
			.MergeCol(eColID.colPAGE) = True
			.MergeCol(eColID.colPARAMETER) = True
			.TextMatrix(0, eColID.colSOURCE) = szSourceName
			.TextMatrix(0, eColID.colTARGET) = szTargetName
		End With

		ShowDialog()

		' This runs only after ShowDialog returns. It reattaches the source PIF in case a compare
		' left the target attached.
		PEG.PIF = m_PifSource

		Display = 0

ErrExit:
		On Error Resume Next
		' These fields are cleared on both the success and the error path, so each Display call
		' starts with fresh references.
		m_PifTarget = Nothing
		m_PifSource = Nothing
		m_Peg = Nothing
		Exit Function

ErrHand:
		Display = Err.Number
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Display()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
		End With
		Resume ErrExit
		Resume
	End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		Dim response As Integer

		On Error GoTo ErrHand

		' The No button is the default, so pressing Enter does not stop the compare.
		response = MsgBox(GetMultiString(136), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, GetMultiString(137))
		' stop comparing
		If response = MsgBoxResult.Yes Then m_bInterrupted = True

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub cmdCompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCompare.Click

		Dim iRetCode As Integer
		Dim szMsg As String

		On Error GoTo ErrHand

		' setup environment
		cmdCompare.Enabled = False
		cmdCancel.Enabled = True
		cmdOK.Enabled = False
		mnuFile.Enabled = False

		' start compare
		iRetCode = BeginCompare()

		' BeginCompare has already reported its own error. The new error here sends control to
		' ErrExit, which restores the buttons.
		If iRetCode Then Err.Raise(-2147219004)

		If Not m_bInterrupted Then
			szMsg = GetMultiString(138)
		Else
			szMsg = GetMultiString(139)
		End If

		MsgBox(szMsg, MsgBoxStyle.Information, GetMultiString(140))

ErrExit:
		On Error Resume Next
		cmdCompare.Enabled = True
		cmdOK.Enabled = True
		mnuFile.Enabled = True
		' The flag is set to True after every run, finished or not, so that Closing no longer
		' treats the form as busy.
		m_bInterrupted = True
		System.Windows.Forms.Cursor.Current = Cursors.Default
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCompare_Click()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error GoTo ErrHand

		Dim oDatIntegration As New DatFileOperations
		' The temporary compare file is removed here and again in FormClosed, so it is deleted on
		' every way of closing the form.
		oDatIntegration.DeleteTempDatFile("temp_cmpr.dat")

		' Setting the result ends ShowDialog in Display; under Mono, Hide would leave the owner window disabled.
		m_bInterrupted = True
		Me.DialogResult = System.Windows.Forms.DialogResult.OK

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOK_Click()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub frmCompare_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		On Error GoTo ErrHand

		' While a compare runs (Compare is disabled then) Cancel stays available.
		If cmdCompare.Enabled Then cmdCancel.Enabled = False

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Activate()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub Form_Initialize_Renamed()
		Dim aHeaders As Object
		Dim aColWidths As Object
		Dim aAlignment As Object

		On Error GoTo ErrHand

		' Localized headers, default widths and left alignment are set for the five columns.
		' ColumnWidth receives a 1-based column number together with the default width for that
		' column.
		aHeaders = New Object() {GetMultiString(141), GetMultiString(142), GetMultiString(143), GetMultiString(144), GetMultiString(145)}
		aColWidths = New Object() {1905, 2790, 1965, 1455, 1365}
		aAlignment = New Object() {VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter}
		Dim CurrCol As Short

		With vsfCompare
			For CurrCol = 0 To eColID.colTARGET
				.TextMatrix(0, CurrCol) = CStr(aHeaders(CurrCol))
				.ColAlignment(CurrCol) = CType(aAlignment(CurrCol), VSFlex8U.AlignmentSettings)
				.ColWidth(CurrCol) = ColumnWidth("Compare", CurrCol + 1, CInt(aColWidths(CurrCol)))
			Next
		End With

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Initialize()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub frmCompare_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Dim objFont As New RPSFont.clsFont
		objFont.SetFont(Me.Controls)
		VBLM_SetProperties() ' ** language support

		On Error GoTo ErrHand

		Icon = New System.Drawing.Icon(modRemoteMan.App_Icon)
		' Centers the form on the primary screen by converting its size to twips and back to
		' pixels. Only X and Y are applied, so the size stays the same.
		SetBounds((VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX((Me.Width))) / 2)), (VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY((Me.Height))) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
		modRemoteMan.set_top_most(Me, -1)

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub frmCompare_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Dim iCurrColWidth As Single
		Dim iColCt As Short

		On Error Resume Next

		' adjust grid width
		With vsfCompare
			' The old grid width is saved in twips so that the change can be spread over the
			' columns.
			iCurrColWidth = VB6.PixelsToTwipsX(.Width)
			.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 360)
			.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 2670)

			' adjust for column width changes
			iCurrColWidth = (VB6.PixelsToTwipsX(.Width) - iCurrColWidth) / .Cols
			For iColCt = 0 To .Cols - 1
				.ColWidth(iColCt) = CInt(.ColWidth(iColCt) + iCurrColWidth)
			Next iColCt
		End With

		' adjust buttons
		cmdCompare.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(cmdCompare.Width) - 660)
		cmdCancel.Left = cmdCompare.Left
		cmdOK.Left = cmdCompare.Left

	End Sub

	Private Sub frmCompare_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

	End Sub

	Public Sub mnuFilePrint_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePrint.Popup
		' Opening the print menu starts printing right away, through the same handler as a click.
		mnuFilePrint_Click(eventSender, eventArgs)
	End Sub

	Public Sub mnuFilePrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePrint.Click
		Dim objReporter As IReports
		Dim oCB As frmCallBack
		Dim iRet As Object
		Dim szAssembly As String
		Dim objAssembly As System.Reflection.Assembly

		On Error GoTo ErrHand

		set_top_most(Me, 0)

		oCB = New frmCallBack

		' The report assembly name is "NET_" plus the part of REPORT_SERVER before its first dot,
		' plus ".dll". The reporter type created from it is fixed.
		szAssembly = AppDomain.CurrentDomain.BaseDirectory & "NET_" & REPORT_SERVER.Substring(0, REPORT_SERVER.IndexOf(".")) & ".dll"
		objAssembly = System.Reflection.Assembly.LoadFrom(szAssembly)  'Load the assembly
		objReporter = objAssembly.CreateInstance("NET_RPSReport.clsReporter", True)
		' The panel GUID is the source GUID saved by Display, so Display must have run before
		' printing.
		objReporter.PanelGUID = m_szPanelGUID

		' output report to grid using call back
		objReporter.CallBack(oCB)

		' create report
		iRet = objReporter.StartCompareReport(vsfCompare)
		' Any nonzero result from the report is turned into an error that ErrHand reports.
		If iRet <> 0 Then
			Err.Raise(-2147218002)
		End If

ErrExit:
		On Error Resume Next
		objReporter = Nothing
		oCB = Nothing
		System.Windows.Forms.Cursor.Current = Cursors.Default
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "mnuFilePrint_Click()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	' ** language support
	Private Sub VBLM_SetProperties()
		' Errors are ignored so that one caption that cannot be set does not stop the rest.
		On Error Resume Next

		Me.Text = GetMultiString(127)
		Me.cmdCancel.Text = GetMultiString(128)
		Me.cmdOK.Text = GetMultiString(129)
		Me.cmdCompare.Text = GetMultiString(130)
		Me.label2.Text = GetMultiString(131)
		Me.label1.Text = GetMultiString(132)
		Me.mnuFile.Text = GetMultiString(133)
		Me.mnuFilePrint.Text = GetMultiString(134)

		On Error GoTo 0
	End Sub

	Private Sub frmCompare_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

		On Error GoTo ErrHand

		' While a compare is running, closing is refused and the user is asked to cancel instead.
		' The user has to close again after the loop stops and cmdCompare_Click sets the flag.
		If Not m_bInterrupted And Not cmdCompare.Enabled Then
			cmdCancel_Click(cmdCancel, New System.EventArgs())
			e.Cancel = True
		End If

ErrExit:
		On Error Resume Next
		Exit Sub

ErrHand:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ErrExit
		Resume
	End Sub

	Private Sub vsfCompare_MouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex8U._IVSFlexGridEvents_MouseMoveEvent) Handles vsfCompare.MouseMoveEvent
		' Shows the full text of the cell under the mouse pointer, which helps when a cell is too
		' narrow to show all of it.
		ToolTip1.SetToolTip(vsfCompare, vsfCompare.TextMatrix(vsfCompare.MouseRow, vsfCompare.MouseCol))
	End Sub

	Private Sub frmCompare_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Dim oDatIntegration As New DatFileOperations
		oDatIntegration.DeleteTempDatFile("temp_cmpr.dat")
	End Sub
End Class
