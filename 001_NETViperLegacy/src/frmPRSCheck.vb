' Lists the results of the check performed by an IPifDef object in a four-column grid, and can
' save those rows to a database table for a printed report. Display stores the source object and
' shows the form modally. The Check button runs BeginCheck, which asks the source for one batch of
' rows per check index and appends them to the grid. Cancel, OK and closing the form all work
' through the shared m_bInterrupted flag: the loop reads it between batches, and Closing reads it
' to decide whether a close may go ahead. The Print menu copies the grid rows into tblPRSCheck and
' then starts the report.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmPRSCheck
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Grid column indices 0 to 3. Their order must match the tab-separated cell order that
	''' BeginCheck builds and the header arrays in Form_Initialize_Renamed.
	''' </summary>
	Private Enum eColID
		colPAGE
		colPARAMETER
		colITEM
		colENTRY
	End Enum

    Private Const mcMODULE_NAME As String = "frmPRSCheck"
	
	''' <summary>
	''' Set only while Display's ShowDialog is running. It is cleared when the dialog returns, so
	''' BeginCheck can only run during that time.
	''' </summary>
	Private mPIF As NET_RpsTLB.IPifDef
    ''' <summary>
    ''' Passed to the reporter in mnuFilePrint_Click so the report knows which panel to use.
    ''' </summary>
    Private m_szPanelGUID As String
	
    ''' <summary>
    ''' A Yes in the Cancel prompt sets this flag, and BeginCheck stops at the next batch. It is
    ''' reset to False only when a new check starts.
    ''' </summary>
    Private m_bInterrupted As Boolean

    ''' <summary>
    ''' Returns 0 on success or the error number. In both cases any rows already added stay in the
    ''' grid.
    ''' </summary>
    Private Function BeginCheck() As Integer

        On Error GoTo BeginCheckErr

        Dim i As Short
        Dim j As Short
        Dim szItems As String

        Dim colPages As Collection
        Dim colParams As Collection
        Dim colItems As Collection
        Dim colEntries As Collection

        ' Removes the results of any earlier run but keeps header row 0.
        Me.vsfPRSCheck.Rows = 1
        ' The bar advances by one per check index, so after N batches it stands at N out of
        ' PRSCheckCount.
        Me.ProgressBar1.Maximum = Me.mPIF.PRSCheckCount
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Visible = True
        m_bInterrupted = False
        Me.cmdCancel.Enabled = True

        For i = 1 To Me.mPIF.PRSCheckCount

            ' A Yes given to the Cancel prompt during the previous batch's DoEvents ends the run
            ' here, before the next batch is requested.
            If m_bInterrupted Then Exit For

            Me.ProgressBar1.Value = Me.ProgressBar1.Value + 1
            ' Lets the form handle clicks and repaint during the loop. Without this call, the
            ' Cancel button could not set the flag until the run had finished.
            System.Windows.Forms.Application.DoEvents()

            ' The four collections are created once and then emptied before each batch, so
            ' PRSCheck always receives empty collections to fill.
            If colPages IsNot Nothing Then
                Do While colPages.Count > 0
                    colPages.Remove(1)
                Loop
            Else
                colPages = New Collection
            End If

            If colParams IsNot Nothing Then
                Do While colParams.Count > 0
                    colParams.Remove(1)
                Loop
            Else
                colParams = New Collection
            End If

            If colItems IsNot Nothing Then
                Do While colItems.Count > 0
                    colItems.Remove(1)
                Loop
            Else
                colItems = New Collection
            End If

            If colEntries IsNot Nothing Then
                Do While colEntries.Count > 0
                    colEntries.Remove(1)
                Loop
            Else
                colEntries = New Collection
            End If

            ' Fills the four collections as parallel 1-based lists. Element j of each list makes
            ' up grid row j of this batch.
            Me.mPIF.PRSCheck(i, colPages, colParams, colItems, colEntries)

            ' Rows > 1 means at least one data row is already present. The first non-empty batch
            ' therefore gets no separator, and empty batches never add one.
            If (Me.vsfPRSCheck.Rows > 1) And (colPages.Count > 0) Then
                'Add a blank line if this is not the first page
                szItems = vbTab & vbTab & vbTab
                Me.vsfPRSCheck.AddItem(szItems)
            End If

            For j = 1 To colPages.Count
                ' Builds a row from the fields at the same index. For example, j = 2 joins
                ' colPages(2), colParams(2), colItems(2) and colEntries(2) with tabs into the four
                ' cells.
                szItems = colPages(j) & vbTab & colParams(j) _
                    & vbTab & colItems(j) & vbTab & colEntries(j)
                Me.vsfPRSCheck.AddItem(szItems)
            Next j

        Next i

        ' An early exit through the flag also reaches this line, so the bar is hidden and Cancel
        ' disabled after an interrupted run as well.
        Me.ProgressBar1.Visible = False
        Me.cmdCancel.Enabled = False

        BeginCheck = 0

BeginCheckExit:
        ' Cleanup runs after both success and error, and errors here are ignored so that the
        ' function always returns.
        On Error Resume Next

        colPages = Nothing
        colParams = Nothing
        colItems = Nothing
        colEntries = Nothing

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function

BeginCheckErr:
        BeginCheck = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "BeginCheck()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        Resume BeginCheckExit
        Resume
    End Function

    ''' <summary>
    ''' Returns 0, or the error number after logging. Error 2 is returned without being logged or
    ''' shown.
    ''' </summary>
    Function Display(ByRef PIF As NET_RpsTLB.IPifDef, ByVal szPanelName As String, ByVal szPanelGUID As String) As Integer

        On Error GoTo DisplayErr

        Me.mPIF = PIF
        Me.m_szPanelGUID = szPanelGUID
        Me.lblPanelName.Text = szPanelName

		' Free merging of the Page and Parameter columns makes repeated values in adjacent rows
		' appear as one merged cell.
		Me.vsfPRSCheck.MergeCells = VSFlex8U.MergeSettings.flexMergeFree
        Me.vsfPRSCheck.set_MergeCol(eColID.colPAGE, True)
        Me.vsfPRSCheck.set_MergeCol(eColID.colPARAMETER, True)

        ' Blocks until the form is hidden or closed. The OK button hides it.
        Me.ShowDialog()

        Display = 0

DisplayExit:
        On Error Resume Next

        ' Releases the source object so that a later Check click cannot use it.
        Me.mPIF = Nothing

        '~~~ end of procedure ~~~
        Exit Function

DisplayErr:
        Display = Err.Number
        If Err.Number = 2 Then
            Resume DisplayExit
            Resume
        End If

        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Display()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        Resume DisplayExit
        Resume

    End Function
	
    ''' <summary>
    ''' Asks for confirmation and only sets the flag. The running loop notices it at its next
    ''' iteration.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo cmdCancel_Click_Error
        Dim rc As Integer

        rc = MsgBox(GetMultiString(662), MsgBoxStyle.ApplicationModal Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, GetMultiString(663))
        If rc = MsgBoxResult.Yes Then
            Me.m_bInterrupted = True
        End If

cmdCancel_Click_Exit:
        On Error Resume Next
        Exit Sub

cmdCancel_Click_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume cmdCancel_Click_Exit
        Resume
    End Sub

    Private Sub cmdPRSCheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPRSCheck.Click

        '~~~ Begin the PRS Check ~~~
        On Error GoTo cmdPRSCheck_Error
        Dim rc As Integer
        Dim szMsg As String

        ' While a run is in progress, Check, OK and the File menu are disabled. The Closing
        ' handler treats a disabled Check button as meaning a run is in progress.
        Me.cmdPRSCheck.Enabled = False
        Me.cmdCancel.Enabled = True
        Me.cmdOK.Enabled = False
        Me.mnuFile.Enabled = False

        rc = Me.BeginCheck()
        ' Turns a nonzero result from BeginCheck into a fixed error code, so that it is reported
        ' through the handler below.
        If rc Then
            Err.Raise(-2147219002)
        End If

        ' The closing message differs depending on whether the run finished or was stopped.
        If Not m_bInterrupted Then
            szMsg = GetMultiString(664)
        Else
            szMsg = GetMultiString(665)
        End If

        MsgBox(szMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, GetMultiString(666))

cmdPRSCheck_Exit:
        On Error Resume Next
        Me.cmdPRSCheck.Enabled = True
        Me.cmdOK.Enabled = True
        Me.mnuFile.Enabled = True

        ' Setting the flag after every run, even a successful one, lets the Closing handler allow
        ' the form to close without asking.
        Me.m_bInterrupted = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

cmdPRSCheck_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdPRSCheck_Click()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume cmdPRSCheck_Exit
        Resume

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo cmdOK_Click_Error

        ' Sets the flag so that the Closing handler does not intercept the close, then hides the
        ' dialog so that Display can continue.
        m_bInterrupted = True
        Me.Hide()

cmdOK_Click_Exit:
        On Error Resume Next
        Exit Sub

cmdOK_Click_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOK_Click()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume cmdOK_Click_Exit
        Resume
    End Sub

    Private Sub frmPRSCheck_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error GoTo Form_Activate_Error

        ' While a check runs (Check is disabled then) Cancel stays available.
        If cmdPRSCheck.Enabled Then cmdCancel.Enabled = False

Form_Activate_Exit:
        On Error Resume Next
        Exit Sub

Form_Activate_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Activate()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume Form_Activate_Exit
        Resume
    End Sub
	
	''' <summary>
	''' Sets the header text, alignment and width for each grid column, indexing the three arrays by
	''' the eColID values.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		
		On Error GoTo Form_Initialize_Error
		
        Dim rgHeaders As Object = New Object() {GetMultiString(141), GetMultiString(142), GetMultiString(143), GetMultiString(667)}
        Dim rgWidths As Object = New Object() {3480, 3780, 1200, 450}
        Dim rgAlignments As Object = New Object() {VSFlex8U.AlignmentSettings.flexAlignLeftCenter,
            VSFlex8U.AlignmentSettings.flexAlignLeftCenter,
            VSFlex8U.AlignmentSettings.flexAlignLeftCenter,
            VSFlex8U.AlignmentSettings.flexAlignLeftCenter}
        Dim iCol As Short

        With Me.vsfPRSCheck
            For iCol = 0 To eColID.colENTRY
                .set_TextMatrix(0, iCol, rgHeaders(iCol))
                .set_ColAlignment(iCol, rgAlignments(iCol))
                ' ColumnWidth receives the grid name, the 1-based column number and the built-in
                ' width for that column.
                .set_ColWidth(iCol, ColumnWidth("PRSCheck", iCol + 1, rgWidths(iCol)))
            Next iCol
        End With

Form_Initialize_Exit:
		On Error Resume Next
        
        '~~~ end of procedure ~~~
        Exit Sub

Form_Initialize_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Initialize()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume Form_Initialize_Exit
        Resume
		
    End Sub

    ''' <summary>
    ''' Fonts and captions are applied before the error handler is set. Errors in those two calls
    ''' are therefore not caught by the handler below.
    ''' </summary>
    Private Sub frmPRSCheck_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim clsFont As New RPSFont.clsFont

        clsFont.SetFont(Me.Controls)

        Me.VBLM_SetProperties()

        On Error GoTo Form_Load_Error

        Me.Icon = New System.Drawing.Icon(App_Icon)
        ' Centres the form on the primary screen by converting to twips and back. Only X and Y are
        ' set, so the size stays the same.
        Me.SetBounds((VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2))), (VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2))), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)

        'Set modelessly always on top
        set_top_most(Me, -1)

Form_Load_Exit:
        On Error Resume Next
        Exit Sub

Form_Load_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume Form_Load_Exit
        Resume
    End Sub

    ''' <summary>
    ''' Errors are ignored throughout, so an invalid size while the form is resized cannot raise an
    ''' error.
    ''' </summary>
    Private Sub frmPRSCheck_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim rgAdjust As Single
        Dim iCol As Short

        On Error Resume Next


        ' Holds the grid width before the resize, for use in computing how much it changes.
        rgAdjust = VB6.PixelsToTwipsX(Me.vsfPRSCheck.Width)

        ' The grid width follows the form width minus 360 twips, and its height follows the form
        ' height minus 2670 twips.
        Me.vsfPRSCheck.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 360)
        Me.vsfPRSCheck.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 2670)

        ' The change in width is shared equally among the columns. For example, if the grid grows
        ' from 9000 to 9400 twips with 4 columns, each column gains 100 twips. If it shrinks, each
        ' column loses the same share.
        rgAdjust = (VB6.PixelsToTwipsX(Me.vsfPRSCheck.Width) - rgAdjust) / Me.vsfPRSCheck.Cols

        For iCol = 0 To Me.vsfPRSCheck.Cols - 1
            Me.vsfPRSCheck.set_ColWidth(iCol, Me.vsfPRSCheck.get_ColWidth(iCol) + rgAdjust)
        Next iCol

        'Space out the command button properly
        Me.cmdPRSCheck.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.cmdPRSCheck.Width) - 660)
        ' Cancel and OK share the Check button's left edge, so they sit in one column near the
        ' right edge.
        Me.cmdCancel.Left = Me.cmdPRSCheck.Left
        Me.cmdOK.Left = Me.cmdPRSCheck.Left

    End Sub

    Private Sub frmPRSCheck_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
    End Sub

    ''' <summary>
    ''' Opening the Print menu runs the print action at once.
    ''' </summary>
    Sub mnuFilePrint_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePrint.Popup
        Call mnuFilePrint_Click(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds tblPRSCheck from the grid and then asks the reporter to print it. Any failure is
    ''' logged and the cleanup still runs.
    ''' </summary>
    Sub mnuFilePrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFilePrint.Click
        Dim rsPRSCheck As DAO.Recordset
        Dim dbPRSCheck As DAO.Database
        Dim iError As Integer = 0
        Dim objReporter As NET_RpsTLB.IReports
        Dim oCallBack As frmCallBack
        Dim i As Short
        Dim iOffset As Short
        Dim vReturn As Object
        ' The buffer holds exactly 50 characters, so longer cell text is cut off, and RTrim is
        ' needed before comparing with the previous row.
        Dim szText As New VB6.FixedLengthString(50)
        On Error GoTo Print_Error
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim rc As Integer
        rc = modDbObj.OpenSecureDB("tblPRSCheck", dbPRSCheck, False)
        If rc Then
            Err.Raise(rc)
        End If

        ' Empties the table so that it holds only the current grid.
        rc = modDbObj.gDbObj.ExecuteDbWise(dbPRSCheck, 1, "", "DELETE * FROM tblPRSCheck", iError, 0)
        If rc Then
            Err.Raise(-2147218903)
        End If

        rc = modDbObj.gDbObj.CreateDynaWise(dbPRSCheck, rsPRSCheck, "tblPRSCheck", DAO.RecordsetTypeEnum.dbOpenDynaset, "tblPRSCheck", 0)
        If rc Then
            Err.Raise(-2147218902)
        End If

        iOffset = 0
        ' Starts at row 1 so that header row 0 is not copied. Each new record's ID is the grid row
        ' number plus the count of extra blank records added so far.
        For i = 1 To Me.vsfPRSCheck.Rows - 1
            rc = modDbObj.gDbObj.AddNewDsWise(rsPRSCheck, 2, "")
            If rc Then
                Err.Raise(rc)
            End If

            If iOffset > 0 Then
                rsPRSCheck.Fields("ID").Value = CStr(i + iOffset)
            Else
                rsPRSCheck.Fields("ID").Value = CStr(i)
            End If

            szText.Value = Me.vsfPRSCheck.get_TextMatrix(i, eColID.colPAGE)

            ' A Page value equal to the one in the row above is stored as empty, matching the
            ' merged look of the grid. For row 1, the row above is the header row.
            If (RTrim(szText.Value) = Me.vsfPRSCheck.get_TextMatrix(i - 1, eColID.colPAGE)) Then
                rsPRSCheck.Fields("Page").Value = ""
            Else
                rsPRSCheck.Fields("Page").Value = szText.Value
            End If

            szText.Value = Me.vsfPRSCheck.get_TextMatrix(i, eColID.colPARAMETER)

            If (RTrim(szText.Value) = Me.vsfPRSCheck.get_TextMatrix(i - 1, eColID.colPARAMETER)) Then
                rsPRSCheck.Fields("Parameter").Value = ""
            Else
                rsPRSCheck.Fields("Parameter").Value = szText.Value
            End If

            szText.Value = Me.vsfPRSCheck.get_TextMatrix(i, eColID.colITEM)
            rsPRSCheck.Fields("Item").Value = szText.Value

            szText.Value = Me.vsfPRSCheck.get_TextMatrix(i, eColID.colENTRY)
            rsPRSCheck.Fields("Entry").Value = szText.Value

            ' A row with empty Item and Entry, such as a separator row from BeginCheck, is saved
            ' and then followed by one extra all-blank record. For example, if row 3 is blank,
            ' rows 1 to 3 get IDs 1, 2 and 3, the extra record gets ID 4, and row 4 gets ID 5.
            If (Me.vsfPRSCheck.get_TextMatrix(i, eColID.colITEM) = "") And _
                    (Me.vsfPRSCheck.get_TextMatrix(i, eColID.colENTRY) = "") Then

                rc = modDbObj.gDbObj.UpdateDsWise(rsPRSCheck, 2, "")
                If rc Then
                    Err.Raise(-2147218901)
                End If

                rc = modDbObj.gDbObj.AddNewDsWise(rsPRSCheck, 2, "")
                If rc Then
                    Err.Raise(rc)
                End If

                iOffset = iOffset + 1

                rsPRSCheck.Fields("ID").Value = CStr(i + iOffset)
                rsPRSCheck.Fields("Page").Value = ""
                rsPRSCheck.Fields("Parameter").Value = ""
                rsPRSCheck.Fields("Item").Value = ""
                rsPRSCheck.Fields("Entry").Value = ""

                rc = modDbObj.gDbObj.UpdateDsWise(rsPRSCheck, 2, "")
                If rc Then
                    Err.Raise(-2147218901)
                End If
            Else
                rc = modDbObj.gDbObj.UpdateDsWise(rsPRSCheck, 2, "")
                If rc Then
                    Err.Raise(-2147218901)
                End If
            End If

        Next i

        System.Windows.Forms.Application.DoEvents()
        Sleep(1000)

        ' The recordset and database are closed before the reporter starts.
        rsPRSCheck.Close()
        dbPRSCheck.Close()

        set_top_most(Me, False)
        oCallBack = New frmCallBack
        ' Creates the report object by its COM class name and passes it this panel's GUID and a
        ' callback form.
        objReporter = CreateObject("RPSReport.clsReporter")
        objReporter.PanelGUID = Me.m_szPanelGUID
        objReporter.CallBack(oCallBack)
        vReturn = objReporter.StartPRSCheckReport(lblPanelName.Text)
        ' Any nonzero return from the reporter is raised as a fixed error code.
        If vReturn <> 0S Then
            Err.Raise(-2147218002)
        End If

Print_Exit:
        ' The objects are closed again here in case an error skipped the earlier close. Errors
        ' from objects that are already closed or were never opened are ignored.
        On Error Resume Next

        rsPRSCheck.Close()
        dbPRSCheck.Close()

        rsPRSCheck = Nothing
        dbPRSCheck = Nothing
        objReporter = Nothing
        oCallBack = Nothing

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

Print_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "mnuFilePrint_Click()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume Print_Exit
        Resume
    End Sub

    ''' <summary>
    ''' Reads the form caption and each control's text from GetMultiString. Any error in this method
    ''' is ignored.
    ''' </summary>
    Private Sub VBLM_SetProperties()

        On Error Resume Next
        Me.Text = GetMultiString(637)
        Me.cmdCancel.Text = GetMultiString(659)
        Me.cmdOK.Text = GetMultiString(129)
        Me.cmdPRSCheck.Text = GetMultiString(660)
        Me.Label2.Text = GetMultiString(661)
        Me.Label1.Text = GetMultiString(112)
        Me.mnuFile.Text = GetMultiString(133)
        Me.mnuFilePrint.Text = GetMultiString(134)
        On Error GoTo 0

    End Sub

    Private Sub frmPRSCheck_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error GoTo Form_Unload_Error

        ' A close is intercepted only while a run is in progress and has not been cancelled. The
        ' user gets the Cancel prompt, and the form stays open even after a Yes, so the window
        ' must be closed again.
        If Not (m_bInterrupted Or Me.cmdPRSCheck.Enabled) Then
            cmdCancel_Click(cmdCancel, New System.EventArgs())
            e.Cancel = True
        End If

Form_Unload_Exit:
        On Error Resume Next

        Exit Sub

Form_Unload_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume Form_Unload_Exit
        Resume
    End Sub

#Region "Upgrade Support"
	Private Shared m_vb6FormDefInstance As frmPRSCheck
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Returns a single shared instance of the form. A new form is created on first use or after
	''' the previous one has been disposed.
	''' </summary>
	Public Shared Property DefInstance() As frmPRSCheck
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' This flag is True only while the constructor for the shared instance is running.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmPRSCheck
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			' Replaces the shared instance. Setting it to Nothing makes the next read create a new
			' form.
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
End Class
