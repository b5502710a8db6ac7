Imports System.IO
Imports System.Reflection
Imports NET_ViperLegacy
Imports Xunit

''' <summary>Find / Replace, the panel history and the authority levels, from the panel window.</summary>
Public Class DialogTests
    ''' <summary>
    ''' Used to reach the panel window's private vsfGrid_KeyUpEvent handler.
    ''' </summary>
    Private Const PRIVATE_MEMBER As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public Sub New()
        Start()
    End Sub

    Private Shared Function OpenPanel(ByVal iLevel As Short, ByRef pnl As clsPanel) As frmPanelView
        ' Each call makes a new operator at iLevel and a new panel, and passes the panel back
        ' through pnl.
        Dim op As clsOperator = NewOperator("dialogs" & Now.Ticks, iLevel)
        Dim frm As frmPanelView = Nothing
        pnl = NewPanel("Dialogs " & Now.Ticks)
        Assert.Equal(0, New clsPanelView().Open(op.szGUID, pnl.szGUID, frm))
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Private Shared Sub ClosePanel(ByVal frm As frmPanelView)
        frm.cmdCancel.PerformClick()
        gOperator.LockRecord(False)
    End Sub

    ''' <summary>
    ''' Runs start (a click in the panel window); once a dialog of type T shows, work drives it. A
    ''' failure inside work closes the dialog and is raised after start has returned.
    ''' </summary>
    Private Shared Sub Driving(Of T As Form)(ByVal start As Action, ByVal work As Action(Of T))
        Dim failure As Exception = Nothing
        ' work runs from the timer that WhenShown returns, while start is still running. Stopping
        ' the timer once start returns keeps it from driving a later dialog of type T. DoEvents
        ' lets a dialog closed by a failure finish closing before the failure is rethrown.
        Dim tmr As Timer = WhenShown(Of T)(Sub(f)
                                               Try
                                                   work(f)
                                               Catch ex As Exception
                                                   failure = ex
                                                   f.Close()
                                               End Try
                                           End Sub)
        start()
        tmr.Stop()
        Application.DoEvents()
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Fact>
    Public Sub FindMovesToTheMatchAndReplaceWritesThePif()
        Dim pnl As clsPanel = Nothing
        Dim frm As frmPanelView = OpenPanel(15, pnl)
        Try
            Dim sPage As String = ""
            Dim iRow, iCol As Integer
            ' "front" must move the grid to ZONES, row 1 column 1, and Replace must write "Back
            ' door" into PIF parameter (10,1,1). The only message expected is string 300, from the
            ' case-sensitive find that matches nothing.
            Dim shown As List(Of String) = Answering(Sub() Driving(Of frmReplace)(Sub() ClickTool(frm, "BtnFind"), Sub(d)
                d.txtFind.Text = "front"
                d.cmdFind.PerformClick()
                sPage = gPPCurrent.Text
                iRow = frm.vsfGrid.Row
                iCol = frm.vsfGrid.Col
                d.txtReplace.Text = "Back door"
                d.cmdReplace.PerformClick()
                ' Both zones now read "Back door": with Match Case neither matches.
                d.chkMatchCase.Checked = True
                d.txtFind.Text = "back DOOR"
                d.cmdFind.PerformClick()
                d.cmdCancel.PerformClick()
            End Sub))
            Assert.Equal("ZONES", sPage)
            Assert.Equal(1, iRow)
            Assert.Equal(1, iCol)
            Assert.Equal("Back door", frm.vsfGrid.TextMatrix(1, 1))
            Dim v As Object = Nothing
            frm.PEG.PIF.GetParam(10, 1, 1, v)
            Assert.Equal("Back door", CStr(v))
            Assert.True(frm.cmdSave.Enabled)
            Assert.Equal({GetMultiString(300)}, shown)
        Finally
            ClosePanel(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ReplaceIsRefusedWhenThePanelIsNotEditable()
        Dim pnl As clsPanel = Nothing
        Dim frm As frmPanelView = OpenPanel(15, pnl)
        Try
            frm.bPanelEditable = False
            Dim sFound As String = ""
            Dim bReplace As Boolean = True
            ' Find still works on a panel that cannot be edited, landing on "Windows", but both
            ' the replace box and the Replace button must be disabled.
            Driving(Of frmReplace)(Sub() ClickTool(frm, "BtnFind"), Sub(d)
                d.txtFind.Text = "windows"
                d.cmdFind.PerformClick()
                sFound = frm.vsfGrid.TextMatrix(frm.vsfGrid.Row, frm.vsfGrid.Col)
                bReplace = d.cmdReplace.Enabled Or d.txtReplace.Enabled
                d.cmdCancel.PerformClick()
            End Sub)
            Assert.Equal("Windows", sFound)
            Assert.False(bReplace)
            Assert.False(frm.cmdSave.Enabled)
        Finally
            ClosePanel(frm)
        End Try
    End Sub

    <Fact>
    Public Sub HistoryListsThatPanelsGroupedEventsInOrder()
        Dim pnl As clsPanel = Nothing
        Dim frm As frmPanelView = OpenPanel(15, pnl)
        Try
            Dim db As DAO.Database = Nothing
            Assert.Equal(0, OpenSecureDB("History", db))
            ' Four rows go to this panel and one to another. Only this panel's rows may show,
            ' ALARM then RESTORE then TEST, and NOTSHOWN must not appear.
            For Each sRow As String In {"'RESTORE', '2024-03-01 10:10:00', '2024-03-01 10:15:00'", "'NOTSHOWN', '2024-03-01 10:00:00', '2024-03-01 10:01:00'",
                                        "'TEST', '', '2024-03-01 10:20:00'", "'ALARM', '2024-03-01 10:00:00', '2024-03-01 10:05:00'"}
                ' sRow.Split(","c)(0) is the quoted EventID, for example 'RESTORE', which is
                ' stored again as EventName.
                db.Execute("INSERT INTO History (GUID, PanelGUID, PanelName, EventID, EventDate, CreateDate, EventName) VALUES ('{" & System.Guid.NewGuid().ToString() & "}', '" & pnl.szGUID & "', 'P', " & sRow & ", " & sRow.Split(","c)(0) & ")")
            Next
            db.Execute("INSERT INTO History (PanelGUID, EventID, CreateDate) VALUES ('{other}', 'OPEN', '2024-03-01 10:00:00')")
            db.Close()
            Dim events As New List(Of String)
            Answering(Sub() Driving(Of frmUnitHistory)(Sub() ClickTool(frm, "BtnViewHistory"), Sub(d)
                For r = 1 To d.faUnitHistory.Rows - 1
                    ' Column 5 is the event and column 2 its time, shown without year or seconds.
                    ' TEST's time column must be empty.
                    events.Add(d.faUnitHistory.TextMatrix(r, 5) & d.faUnitHistory.TextMatrix(r, 2))
                Next
                d.cmdDone.PerformClick()
            End Sub))
            Dim sFormat As String = New DateConversions.CDate().GetDateTimeFormatWithoutYearAndSec()
            Assert.Equal({"ALARM" & Format(CDate("2024-03-01 10:00:00"), sFormat), "RESTORE" & Format(CDate("2024-03-01 10:10:00"), sFormat), "TEST"}, events)
            ' Shown again, the form lists the rows once.
            Dim iRows As Integer
            For Each i In {1, 2}
                Driving(Of frmUnitHistory)(Sub() frmUnitHistory.DefInstance.Display(pnl.szGUID, "P"), Sub(d)
                    iRows = d.faUnitHistory.Rows
                    d.cmdDone.PerformClick()
                End Sub)
            Next
            ' 4 rows means a header plus the 3 events, even after the second Display. A repeated
            ' showing must not add the rows again.
            Assert.Equal(4, iRows)
        Finally
            ClosePanel(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AuthorityLevelsChangeTheParameterAndAcceptKeepsThem()
        ' The definition file is read first and written back in the Finally, because pressing
        ' BtnSecurity writes the new levels into it.
        Dim sPeg As String = Path.Combine(Root, "PegDefs", "9412.peg")
        Dim sOld As String = File.ReadAllText(sPeg)
        Dim pnl As clsPanel = Nothing
        Dim frm As frmPanelView = OpenPanel(15, pnl)
        Try
            Dim sTitle As String = ""
            Dim iView, iEdit As Integer
            ' keyCode 116 is F5. The private handler is invoked directly, as a key-up on the grid
            ' would.
            Dim F5 As Action = Sub() GetType(frmPanelView).GetMethod("vsfGrid_KeyUpEvent", PRIVATE_MEMBER).Invoke(frm, {frm.vsfGrid, New AxVSFlex8U._IVSFlexGridEvents_KeyUpEvent With {.keyCode = 116}})
            Dim shown As List(Of String) = Answering(Sub() Driving(Of frmAuthorityLevels)(F5, Sub(d)
                sTitle = d.txtTitle.Text
                iView = d.cboViewLevel.SelectedIndex + 1
                iEdit = d.cboEditLevel.SelectedIndex + 1
                ' Levels are the index plus one. The first OK asks for view 14 with edit 12, which
                ' must give one message naming (14). The second OK, with edit 15, is accepted.
                d.cboViewLevel.SelectedIndex = 13
                d.cboEditLevel.SelectedIndex = 11
                d.cmdOk.PerformClick()
                d.cboEditLevel.SelectedIndex = 14
                d.cmdOk.PerformClick()
            End Sub))
            Assert.Equal("Installer code", sTitle)
            Assert.Equal(5, iView)
            Assert.Equal(10, iEdit)
            Assert.Contains("(14)", Assert.Single(shown))
            Dim prm As PEGDLL.clsPEGParameter = gPPCurrent.PEGParameters.Item(1)
            Assert.Equal(14S, prm.ViewLevel)
            Assert.Equal(15S, prm.EditLevel)
            ' Cancel must leave the accepted levels as they were.
            Driving(Of frmAuthorityLevels)(F5, Sub(d) d.cmdCancel.PerformClick())
            Assert.Equal(14S, prm.ViewLevel)

            Dim btn As ToolStripItem = frm.ToolBarDOTNET.Items.Cast(Of ToolStripItem).Single(Function(i) CStr(i.Tag) = "BtnSecurity")
            Assert.Equal(GetMultiString(645), btn.Text)
            ' Clicking BtnSecurity must write view 14 and edit 15 into the parameter's PARAM line
            ' and change the button's text from string 645 to string 158.
            ClickTool(frm, "BtnSecurity")
            Assert.Contains("PARAM|Installer code|1|0|1|DS_TEXT|14|15|", File.ReadAllText(sPeg))
            Assert.Equal(GetMultiString(158), btn.Text)
        Finally
            ClosePanel(frm)
            File.WriteAllText(sPeg, sOld)
        End Try
    End Sub
End Class
