Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

''' <summary>
''' Tests opening the panel window: page browsing, the column-width save, pivoting, and the lock
''' being released on close and on failure.
''' </summary>
Public Class PanelViewTests
    Public Sub New()
        Start()
    End Sub

    <Fact>
    Public Sub OpenShowsThePanelAndBrowsesItsPages()
        Dim op As clsOperator = NewOperator("viewer" & Now.Ticks, 15)
        Dim pnl As clsPanel = NewPanel("View " & Now.Ticks)
        Dim frm As frmPanelView = Nothing
        ' Open fills frm by reference and returns 0 on success. The window is not shown until
        ' Show.
        Assert.Equal(0, New clsPanelView().Open(op.szGUID, pnl.szGUID, frm))
        frm.Show()
        ' DoEvents lets the form handle its pending load and paint messages before the test reads
        ' its controls.
        Application.DoEvents()
        Try
            Assert.Contains(pnl.sName, frm.lblPanel.Text)
            Assert.Equal("EXAMPLE PANEL", frm.TreeView1.Nodes(0).Text)
            Assert.Contains("ZONES", frm.listSpeedIndex.Items.Cast(Of Object).Select(Function(o) CStr(o)))
            ' gPPCurrent holds the current page; the first page's title is kept for the Back
            ' check.
            Dim firstPage As String = gPPCurrent.Text
            Assert.Equal("4112", frm.vsfGrid.TextMatrix(1, 1))

            frm.listSpeedIndex.SelectedItem = "ZONES"
            Application.DoEvents()
            Assert.Equal("ZONES", gPPCurrent.Text)
            Assert.Equal("Front door", frm.vsfGrid.TextMatrix(1, 1))
            frm.vsfGrid.ColWidth(1) = 2100
            ' Setting ColWidth does not raise the user-resize event, so the handler is invoked
            ' through reflection for column 1. Its effect is checked later in the PEG file.
            GetType(frmPanelView).GetMethod("vsfGrid_AfterUserResize", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm.vsfGrid, New AxVSFlex8U._IVSFlexGridEvents_AfterUserResizeEvent With {.col = 1}})

            ' ClickTool runs the toolbar handler for the button tagged BtnBack, then for
            ' BtnForward, so history goes back to the first page and forward to ZONES.
            ClickTool(frm, "BtnBack")
            Assert.Equal(firstPage, gPPCurrent.Text)
            ClickTool(frm, "BtnForward")
            Assert.Equal("ZONES", gPPCurrent.Text)

            ' Pivoting swaps rows and columns, so the cell at (2,1) moves to (1,2).
            Dim sCell As String = frm.vsfGrid.TextMatrix(2, 1)
            Assert.False(frm.chkPivot.Checked)
            frm.chkPivot.CheckState = CheckState.Checked
            Application.DoEvents()
            Assert.Equal(sCell, frm.vsfGrid.TextMatrix(1, 2))
        Finally
            ' Cancel closes and disposes the window; gOperator's own lock is released separately.
            frm.cmdCancel.PerformClick()
            gOperator.LockRecord(False)
        End Try
        Assert.True(frm.IsDisposed)
        ' The ZONES page line in the PEG file now ends with the widths 2400 and 2100, so the
        ' resized width was saved.
        Assert.Contains("PAGE|4|root|ZONES|Zone names, types and options|1004|0|2400,2100,", File.ReadAllText(Path.Combine(Root, "PegDefs", "9412.peg")))
        Dim other As New clsPanel With {.szGUID = pnl.szGUID}
        other.Load()
        ' op can lock the panel again, which shows the window released its lock on close.
        Assert.Equal(0, other.LockRecord(True, op))
        other.LockRecord(False)
    End Sub

    <Fact>
    Public Sub OpenRefusesAPanelThatAnotherOperatorHolds()
        Dim holder As clsOperator = NewOperator("holder" & Now.Ticks, 5)
        Dim op As clsOperator = NewOperator("late" & Now.Ticks, 5)
        Dim pnl As clsPanel = NewPanel("Held " & Now.Ticks)
        Dim held As New clsPanel With {.szGUID = pnl.szGUID}
        held.Load()
        Assert.Equal(0, held.LockRecord(True, holder))
        Try
            Dim rc As Integer
            Dim frm As frmPanelView = Nothing
            Dim shown As List(Of String) = Answering(Sub() rc = New clsPanelView().Open(op.szGUID, pnl.szGUID, frm))
            ' Open is refused with the same code LockRecord gives, shows one message naming the
            ' holder, and leaves frm as Nothing.
            Assert.Equal(-2147218148, rc)
            Assert.Contains(holder.szUserName, Assert.Single(shown))
            Assert.Null(frm)
        Finally
            held.LockRecord(False)
        End Try
    End Sub

    <Fact>
    Public Sub OpenFailsWithoutThePanelsPegFileAndReleasesTheLock()
        Dim op As clsOperator = NewOperator("nopeg" & Now.Ticks, 15)
        Dim pnl As clsPanel = NewPanel("No PEG " & Now.Ticks)
        Dim sPeg As String = Path.Combine(Root, "PegDefs", "9412.peg")
        ' The PEG file is moved aside and restored in Finally, because Start copies it only once
        ' per run.
        File.Move(sPeg, sPeg & ".off")
        Try
            Dim rc As Integer
            Dim frm As frmPanelView = Nothing
            ' Answering closes every error box Open shows; their number is not checked.
            Answering(Sub() rc = New clsPanelView().Open(op.szGUID, pnl.szGUID, frm))
            Assert.NotEqual(0, rc)
        Finally
            File.Move(sPeg & ".off", sPeg)
        End Try
        Dim other As New clsPanel With {.szGUID = pnl.szGUID}
        other.Load()
        ' The lock can be taken again, so the failed Open did not leave the panel held.
        Assert.Equal(0, other.LockRecord(True, op))
        other.LockRecord(False)
    End Sub
End Class
