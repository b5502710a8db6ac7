Imports System.IO
Imports System.Reflection
Imports NET_ViperLegacy
Imports Xunit

''' <summary>
''' Editing in the panel window's grid (first page: 1 Installer code, 2 Entry delay, 3 Exit delay,
''' 4 Entry chime, 5 Keypad language, 6 Firmware) and leaving it by Save, OK, Cancel or the close box.
''' </summary>
Public Class EditTests
    Public Sub New()
        Start()
    End Sub

    ''' <summary>
    ''' Opens a new panel as a new operator of the given level, runs the body, then checks that the
    ''' window has closed and the panel's lock is free.
    ''' </summary>
    Private Shared Sub WithPanel(ByVal iLevel As Short, ByVal body As Action(Of frmPanelView, clsPanel))
        Dim pnl As clsPanel = NewPanel("Edit " & Now.Ticks)
        Dim frm As frmPanelView = Nothing
        Assert.Equal(0, New clsPanelView().Open(NewOperator("editor" & Now.Ticks, iLevel).szGUID, pnl.szGUID, frm))
        frm.Show()
        Application.DoEvents()
        Try
            body(frm, pnl)
        Finally
            If Not frm.IsDisposed Then frm.cmdCancel.PerformClick()
            gOperator.LockRecord(False)
        End Try
        Assert.True(frm.IsDisposed)
        Dim other As New clsPanel With {.szGUID = pnl.szGUID}
        other.Load()
        Assert.Equal(0, other.LockRecord(True, gOperator, , False))
        other.LockRecord(False)
    End Sub

    ''' <summary>Puts the grid's cursor on a row of the page and raises a grid event there, as the mouse or a key does.</summary>
    Private Shared Sub OnCell(ByVal frm As frmPanelView, ByVal iRow As Integer, ByVal sEvent As String, ByVal e As EventArgs)
        frm.vsfGrid.Row = iRow
        frm.vsfGrid.Col = 1
        GetType(Control).GetMethod(sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.vsfGrid, {e})
    End Sub

    ''' <summary>Runs the action, answering each value editor it opens with sValue; returns the texts they opened with.</summary>
    Private Shared Function Editing(ByVal sValue As String, ByVal action As Action) As String()
        Dim opened As New List(Of String)
        WhileShowing("frmEdit", Sub(f)
                                    opened.Add(f.Controls(0).Text)
                                    f.Controls(0).Text = sValue
                                    f.DialogResult = DialogResult.OK
                                End Sub, action)
        Return opened.ToArray()
    End Function

    Private Shared Function Stored(ByVal pnl As clsPanel) As String
        Return File.ReadAllText(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat"))
    End Function

    <Fact>
    Public Sub SaveWritesTheDataFilePanelRowAndActivityAndTheCloseBoxSavesToo()
        WithPanel(10, Sub(frm, pnl)
                          Assert.Equal(CStr(pnl.dLastModified), frm.lblLastModified.Text)
                          Assert.Equal({"30"}, Editing("45", Sub() OnCell(frm, 2, "OnDoubleClick", EventArgs.Empty)))
                          Assert.Equal("45", frm.vsfGrid.TextMatrix(2, 1))
                          Assert.True(frm.cmdSave.Enabled)
                          frm.cmdSave.PerformClick()
                          Assert.False(frm.cmdSave.Enabled)
                          Assert.Contains("1,0,2=45", Stored(pnl))
                          Dim saved As New clsPanel With {.szGUID = pnl.szGUID}
                          saved.Load()
                          Assert.InRange(Now - saved.dLastModified, TimeSpan.Zero, TimeSpan.FromMinutes(1))
                          Assert.Equal(CStr(saved.dLastModified), frm.lblLastModified.Text)
                          Dim db As DAO.Database
                          Dim rs As DAO.Recordset
                          Assert.Equal(0, OpenSecureDB("Activity", db))
                          Assert.Equal(0, gDbObj.CreateDynaWise(db, rs, "Activity", 2, "Activity", 0))
                          rs.FindFirst("[ID] = " & eActivityTypesID.atidACCT_CHANGE & " AND [PanelName] = '" & pnl.sName & "'")
                          Assert.False(rs.NoMatch)
                          db.Close()

                          ' A typed key starts the editor with it; the close box saves as OK does.
                          Assert.Equal({"9"}, Editing("90", Sub() OnCell(frm, 3, "OnKeyPress", New KeyPressEventArgs("9"c))))
                          frm.Close()
                          Assert.Contains("1,0,3=90", Stored(pnl))
                      End Sub)
    End Sub

    <Theory>
    <InlineData(True, "1,0,2=45")>
    <InlineData(False, "1,0,2=30")>
    Public Sub OkSavesUnsavedChangesAndCancelDiscardsThem(ByVal bOK As Boolean, ByVal sStored As String)
        WithPanel(10, Sub(frm, pnl)
                          Editing("45", Sub() OnCell(frm, 2, "OnDoubleClick", EventArgs.Empty))
                          Assert.True(frm.cmdSave.Enabled)
                          Call If(bOK, frm.cmdOK, frm.cmdCancel).PerformClick()
                          Assert.Contains(sStored, Stored(pnl))
                      End Sub)
    End Sub

    <Fact>
    Public Sub NoEditorOpensOnAReadOnlyParameterOrBelowItsEditLevel()
        WithPanel(5, Sub(frm, pnl)
                         Assert.Empty(Editing("1", Sub()
                                                       OnCell(frm, 6, "OnDoubleClick", EventArgs.Empty)
                                                       OnCell(frm, 1, "OnDoubleClick", EventArgs.Empty)
                                                   End Sub))
                         Assert.Equal("4112", frm.vsfGrid.TextMatrix(1, 1))
                         Assert.False(frm.cmdSave.Enabled)
                     End Sub)
    End Sub
End Class
