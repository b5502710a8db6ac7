Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports NET_ViperLegacy
Imports Xunit

''' <summary>Check and Compare, started from the panel window's toolbar.</summary>
Public Class CheckCompareTests
    ''' <summary>
    ''' Start runs before every test, because xUnit builds a new instance of this class for each
    ''' Fact.
    ''' </summary>
    Public Sub New()
        Start()
    End Sub

    ''' <summary>Opens the panel, clicks the toolbar button, closes the panel; returns the messages shown.</summary>
    Private Shared Function RunTool(ByVal pnl As clsPanel, ByVal sTag As String) As List(Of String)
        ' Now.Ticks keeps each operator name unique. Level 15 is the lowest level at which the
        ' shared authority button is added to the toolbar.
        Dim op As clsOperator = NewOperator("cc" & Now.Ticks, 15)
        Dim frm As frmPanelView = Nothing
        ' A nonzero result from Open fails the test before any form is shown or clicked.
        Assert.Equal(0, New clsPanelView().Open(op.szGUID, pnl.szGUID, frm))
        frm.Show()
        ' Pending window messages are processed here, so the form has finished loading before the
        ' toolbar is clicked.
        Application.DoEvents()
        Try
            ' After the tool's dialogs close, the panel window must be enabled again.
            RunTool = Answering(Sub() ClickTool(frm, sTag))
            Assert.True(frm.Enabled)
        Finally
            ' The Finally block closes the panel and calls LockRecord(False) even when an
            ' assertion above fails, so the next test does not start with this panel still open.
            frm.cmdCancel.PerformClick()
            gOperator.LockRecord(False)
        End Try
    End Function

    ''' <summary>Text of the report window that printing opened, which is then closed.</summary>
    Private Shared Function TakeReport() As String
        ' SingleOrDefault gives Nothing when no report window is open and throws when more than
        ' one is open.
        Dim cb As frmCallBack = Application.OpenForms.OfType(Of frmCallBack)().SingleOrDefault()
        If cb Is Nothing Then Return Nothing
        TakeReport = cb.txtReport.Text
        cb.Close()
    End Function

    ''' <summary>Picks the panel in the panel chooser once it opens.</summary>
    Private Shared Sub ChooseWhenShown(ByVal other As clsPanel)
        ' Row 0 is skipped and column 2 is matched against the panel name. If several rows match,
        ' the last one stays selected. If none match, Open is still clicked with the selection
        ' unchanged.
        WhenShown(Of frmSelectPanel)(Sub(dlg)
                                         For r = 1 To dlg.vsfPanels.Rows - 1
                                             If dlg.vsfPanels.TextMatrix(r, 2) = other.sName Then dlg.vsfPanels.RowSel = r
                                         Next
                                         dlg.cmdOpen.PerformClick()
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Clicks cmdStart; while its work runs, the dialog is activated again (as after the cancel
    ''' question). Returns whether Cancel could still be clicked then.
    ''' </summary>
    Private Shared Function CancelableWhileRunning(ByVal dlg As Form, ByVal cmdStart As Button, ByVal cmdCancel As Button) As Boolean
        ' BeginInvoke queues this on the dialog's message loop. If nothing pumps messages while
        ' cmdStart's work runs, the queued call runs only after the Return, and the result is
        ' False. A True result therefore shows that the call ran during the work.
        Dim bCancelable As Boolean
        dlg.BeginInvoke(Sub()
                            ' OnActivated is protected, so it is called through reflection.
                            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {EventArgs.Empty})
                            bCancelable = cmdCancel.Enabled
                        End Sub)
        cmdStart.PerformClick()
        Return bCancelable
    End Function

    ''' <summary>
    ''' Each data row becomes its cells joined by "|", and row 0 is left out. A blank four-column
    ''' row becomes "|||".
    ''' </summary>
    Private Shared Function Grid(ByVal g As AxVSFlex8U.AxVSFlexGrid) As List(Of String)
        Grid = New List(Of String)
        For r = 1 To g.Rows - 1
            Grid.Add(String.Join("|", Enumerable.Range(0, g.Cols).Select(Function(c) g.TextMatrix(r, c))))
        Next
    End Function

    <Fact>
    Public Sub CheckListsTheBlankEntriesAndPrintsThem()
        Dim pnl As clsPanel = NewPanel("Check " & Now.Ticks)
        Dim rows As List(Of String) = Nothing
        Dim bCancelable As Boolean
        ' The handler is registered before RunTool because the Check dialog opens during the
        ' toolbar click.
        WhenShown(Of frmPRSCheck)(Sub(dlg)
                                      bCancelable = CancelableWhileRunning(dlg, dlg.cmdPRSCheck, dlg.cmdCancel)
                                      rows = Grid(dlg.vsfPRSCheck)
                                      dlg.mnuFilePrint.PerformClick()
                                      dlg.cmdOK.PerformClick()
                                  End Sub)
        Assert.Equal({"The check is complete."}, RunTool(pnl, "BtnCheck"))
        Assert.True(bCancelable)
        Assert.Equal({"Parameter 2|Index 0|Item 27|1", "Parameter 2|Index 0|Item 28|2", "|||", "Parameter 10|Index 4|Item 1|1"}, rows)

        Dim db As DAO.Database
        ' The table name only labels the error log. The file opened is always RPS.db in
        ' gPIFDataDir.
        Assert.Equal(0, OpenSecureDB("tblPRSCheck", db))
        Dim rs As DAO.Recordset = db.OpenRecordset("SELECT * FROM tblPRSCheck ORDER BY ID")
        Dim table As New List(Of String)
        Do While Not rs.EOF
            table.Add(rs.Fields("ID").Value & "|" & RTrim(rs.Fields("Page").Value) & "|" & RTrim(rs.Fields("Item").Value))
            rs.MoveNext()
        Loop
        db.Close()
        ' The table holds five rows, while the grid above shows four lines.
        Assert.Equal({"1|Parameter 2|Item 27", "2||Item 28", "3||", "4||", "5|Parameter 10|Item 1"}, table)

        Dim report As String = TakeReport()
        Assert.Contains("PRS Check: " & pnl.sName, report)
        Assert.Contains("Parameter 10  Index 4    Item 1", report)
    End Sub

    <Fact>
    Public Sub CheckPrintFailsWhenTheReportCannotReadTheDatabase()
        Dim pnl As clsPanel = NewPanel("Check " & Now.Ticks)
        ' This is the Setup key that holds PIFDataDir. Pointing it at a missing folder between the
        ' check and the print makes only the print fail. The path is restored before OK is
        ' clicked.
        Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\RPS\Setup")
        Dim shown As List(Of String) = Nothing
        WhenShown(Of frmPRSCheck)(Sub(dlg)
                                      dlg.cmdPRSCheck.PerformClick()
                                      oKey.SetValue("PIFDataDir", Path.Combine(Root, "gone"))
                                      shown = Answering(Sub() dlg.mnuFilePrint.PerformClick())
                                      oKey.SetValue("PIFDataDir", Path.Combine(Root, "Database"))
                                      dlg.cmdOK.PerformClick()
                                  End Sub)
        RunTool(pnl, "BtnCheck")
        ' Assert.Single also fails when more than one message was shown.
        Assert.Contains("-2147218002", Assert.Single(shown))
        Assert.Null(TakeReport())
    End Sub

    <Fact>
    Public Sub CompareWithAnotherPanelShowsTheDifferingValuesAndPrintsThem()
        Dim pnl As clsPanel = NewPanel("Source " & Now.Ticks)
        Dim other As clsPanel = NewPanel("Target " & Now.Ticks)
        Dim sDat As String = Path.Combine(gPIFDataDir, other.szGUID & ".dat")
        ' Exactly one value is changed in the target panel. If the text is absent, Replace leaves
        ' the file as it was, no difference is found and the row assertion fails.
        File.WriteAllText(sDat, File.ReadAllText(sDat).Replace("10,1,1=Front door", "10,1,1=Main door"))
        Dim rows As List(Of String) = Nothing
        Dim bCancelable As Boolean
        ' The chooser handler must be waiting before RunTool, because clicking Compare opens the
        ' chooser first.
        ChooseWhenShown(other)
        WhenShown(Of frmCompare)(Sub(dlg)
                                     bCancelable = CancelableWhileRunning(dlg, dlg.cmdCompare, dlg.cmdCancel)
                                     rows = Grid(dlg.vsfCompare)
                                     dlg.mnuFilePrint.PerformClick()
                                     dlg.cmdOK.PerformClick()
                                 End Sub)
        Assert.Equal({"The compare is complete."}, RunTool(pnl, "BtnCompare"))
        Assert.Equal({"ZONES|Name|Zone 1|Front door|Main door"}, rows)
        Assert.True(bCancelable)
        Dim report As String = TakeReport()
        Assert.Contains(pnl.sName, report)
        Assert.Contains("Front door", report)
        Assert.Contains("Main door", report)
    End Sub

    <Fact>
    Public Sub CompareRefusesAPanelWhoseDataCannotBeRead()
        Dim pnl As clsPanel = NewPanel("Source " & Now.Ticks)
        Dim other As clsPanel = NewPanel("Broken " & Now.Ticks)
        File.WriteAllText(Path.Combine(gPIFDataDir, other.szGUID & ".dat"), "not,a,value=1")
        ChooseWhenShown(other)
        Dim shown As List(Of String) = RunTool(pnl, "BtnCompare")
        Assert.Contains("-2147218150", Assert.Single(shown))
        ' After the refusal, no compare window may remain open.
        Assert.Empty(Application.OpenForms.OfType(Of frmCompare)())
    End Sub

    <Fact>
    Public Sub PanelChooserOpensEmptyWhenNoPanelHasTheType()
        Dim iRows As Integer = -1
        Dim tmr As Timer = WhenShown(Of frmSelectPanel)(Sub(dlg)
                                                            iRows = dlg.vsfPanels.Rows
                                                            dlg.cmdCancel.PerformClick()
                                                        End Sub)
        Dim rc As Integer
        ' No panel has type 999. Answering must collect no message.
        Assert.Empty(Answering(Sub() rc = New frmSelectPanel().GetPanelGUID(999, "", "", "")))
        tmr.Stop()
        ' Cancel in the chooser gives 2. One row means the grid holds only its header row.
        Assert.Equal(2, rc)
        Assert.Equal(1, iRows)
    End Sub
End Class
