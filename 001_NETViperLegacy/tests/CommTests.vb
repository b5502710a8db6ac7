Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

''' <summary>
''' Calls to a panel from the panel window. The panel at the other end of the line is the
''' communication stand-in's folder &lt;RPSPath&gt;\Panels\&lt;data number&gt;.
''' </summary>
Public Class CommTests
    ''' <summary>
    ''' A new CommTests instance is built for each test, so every test gets its own panel, device
    ''' folder and window.
    ''' </summary>
    Private ReadOnly pnl As clsPanel
    ''' <summary>
    ''' This folder plays the panel at the far end of the line. Its name is the data phone with the
    ''' dashes removed, which is also the digit string the modem dials in the ATDT line checked in
    ''' the first test.
    ''' </summary>
    Private ReadOnly sDevice As String
    ''' <summary>
    ''' Set only through the ByRef argument of clsPanelView.Open in OpenWindow. It stays Nothing
    ''' when a test never opens the window, which CloseWindow checks for.
    ''' </summary>
    Private frm As frmPanelView

    Public Sub New()
        Start()
        pnl = NewPanel("Comm " & Now.Ticks)
        ' Mod binds tighter than &, so the ticks are cut to 0..9999999 before concatenation, with
        ' no zero padding. For example, ticks ending in 0001234 give "555-1234" and the device
        ' folder "5551234".
        pnl.sDataPhone = "555-" & Now.Ticks Mod 10000000
        ' The panel is saved before its device folder is made, so the stored row already carries
        ' the phone that the window will dial.
        pnl.Save()
        sDevice = Path.Combine(Root, "Panels", Replace(pnl.sDataPhone, "-", ""))
        Directory.CreateDirectory(sDevice)
        ' The device starts from the sample data. Later tests rewrite its panel.dat to stand for
        ' changes made at the panel, and expect the three events in events.txt.
        File.Copy(Path.Combine(SampleData, "Example.dat"), DeviceFile("panel.dat"))
        File.Copy(Path.Combine(SampleData, "PanelEvents.txt"), DeviceFile("events.txt"))
    End Sub

    Private Function DeviceFile(ByVal sName As String) As String
        Return Path.Combine(sDevice, sName)
    End Function

    ''' <summary>
    ''' All modem traffic is written to this file. Tests read it back to check the AT commands, and
    ''' try to open it to see whether the port is held.
    ''' </summary>
    Private Shared ReadOnly Property Port As String
        Get
            Return Path.Combine(Root, "Panels", "COM2")
        End Get
    End Property

    Private Sub OpenWindow()
        ' Each window is opened by a new operator at level 15. Open must return 0 and hands the
        ' form back through frm. DoEvents lets the shown form process its pending messages before
        ' the first click.
        Assert.Equal(0, New clsPanelView().Open(NewOperator("comm" & Now.Ticks, 15).szGUID, pnl.szGUID, frm))
        frm.Show()
        Application.DoEvents()
    End Sub

    Private Sub CloseWindow()
        If frm Is Nothing Then Return
        ' Cancel is pressed rather than closing the form, so edits left unsaved by a failing test
        ' are thrown away.
        frm.cmdCancel.PerformClick()
        gOperator.LockRecord(False)
    End Sub

    ''' <summary>
    ''' The answer is handed to Answering, and the list it returns is what the tests count.
    ''' </summary>
    Private Function Click(ByVal sTag As String, Optional ByVal answer As DialogResult = DialogResult.OK) As List(Of String)
        Return Answering(Sub() ClickTool(frm, sTag), answer)
    End Function

    Private Function Tools() As String
        ' The tags are joined in toolbar order, so a test compares both which buttons are present
        ' and where they stand.
        Return String.Join(",", frm.ToolBarDOTNET.Items.Cast(Of ToolStripItem).Select(Function(i) CStr(i.Tag)))
    End Function

    Private Function Value() As String
        Dim v As Object = Nothing
        ' Parameter (1,0,2) is Entry delay, stored in the sample data as "1,0,2=30". GetParam
        ' fills v by reference.
        frm.PEG.PIF.GetParam(1, 0, 2, v)
        Return CStr(v)
    End Function

    Private Shared Sub Execute(ByVal sSQL As String)
        Dim db As DAO.Database = Nothing
        ' Opens the Panel database for the statement and closes it again.
        Assert.Equal(0, OpenSecureDB("Panel", db))
        db.Execute(sSQL)
        db.Close()
    End Sub

    Private Sub Reprogram(ByVal sFrom As String, ByVal sTo As String)
        ' A plain text replace on the device's panel.dat stands for a change made at the panel
        ' itself. If sFrom is not found, the file is rewritten unchanged.
        File.WriteAllText(DeviceFile("panel.dat"), File.ReadAllText(DeviceFile("panel.dat")).Replace(sFrom, sTo))
    End Sub

    <Fact>
    Public Sub SendThenReceiveRoundTripsThroughThePanel()
        OpenWindow()
        Try
            Assert.Empty(Click("BtnConnect"))
            Assert.Equal("BtnBack,BtnForward,BtnCheck,BtnCompare,BtnFind,BtnSecurity,BtnSend,BtnViewHistory,BtnGetHistory,BtnDiag,BtnStop,BtnAccountNotes", Tools())
            ' Connect must reset the modem, restore factory settings, then tone-dial the device's
            ' digits followed by "R".
            Assert.Contains("ATZ" & vbCr & "AT&F" & vbCr & "ATDT" & Replace(pnl.sDataPhone, "-", "") & "R" & vbCr, File.ReadAllText(Port))

            ' Entry delay is set to 45 in the window, and Send is answered Yes. The new value must
            ' then reach both the device and the stored data file.
            frm.PEG.PIF.SetParam(1, 0, 2, "45")
            Assert.Single(Click("BtnSend", DialogResult.Yes))
            Assert.Contains("1,0,2=45", File.ReadAllText(DeviceFile("panel.dat")))
            Assert.Contains("1,0,2=45", File.ReadAllText(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat")))
            Assert.Contains("BtnStop", Tools())

            ' The panel now holds 50 while the window holds 45. Send answered No leaves a
            ' frmPanelUpdate open to settle the difference.
            Reprogram("1,0,2=45", "1,0,2=50")
            Assert.Single(Click("BtnSend", DialogResult.No))
            Dim upd As frmPanelUpdate = Application.OpenForms.OfType(Of frmPanelUpdate).Single()
            WhenShown(Of frmCompare)(Sub(dlg)
                                         dlg.cmdCompare.PerformClick()
                                         dlg.cmdOK.PerformClick()
                                     End Sub)
            Assert.Single(Answering(Sub() upd.cmdCompare.PerformClick()))
            ' Once the compare dialog has closed, both the update form and the panel window must
            ' be usable again.
            Assert.True(upd.Enabled AndAlso frm.Enabled)
            ' Saving from the update form takes the panel's 50 into the window and the stored
            ' file. It also ends the call: BtnConnect returns to the toolbar, the call buttons go,
            ' and ATH is the last thing sent to the port.
            Assert.Empty(Answering(Sub() upd.cmdSave.PerformClick()))
            Assert.Equal("50", Value())
            Assert.Contains("1,0,2=50", File.ReadAllText(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat")))
            Assert.Equal("BtnBack,BtnForward,BtnCheck,BtnCompare,BtnFind,BtnSecurity,BtnConnect,BtnViewHistory,BtnAccountNotes", Tools())
            Assert.EndsWith("ATH" & vbCr, File.ReadAllText(Port))
        Finally
            CloseWindow()
        End Try
        ' Loaded fresh from the database after the window has closed. Both times must fall after
        ' midnight today, and the receive must not come before the send.
        Dim stored As New clsPanel With {.szGUID = pnl.szGUID}
        stored.Load()
        Assert.True(stored.dLastSend > Today AndAlso stored.dLastReceive >= stored.dLastSend)
    End Sub

    <Fact>
    Public Sub ConnectTakesInThePanelsOwnChangesThenGetsHistoryDiagnosesAndHangsUp()
        ' The device gets an "exchanged" file dated an hour back before its panel.dat changes 30
        ' to 35. Connect must take in the panel's 35.
        File.WriteAllText(DeviceFile("exchanged"), "")
        File.SetLastWriteTimeUtc(DeviceFile("exchanged"), Date.UtcNow.AddHours(-1))
        Reprogram("1,0,2=30", "1,0,2=35")
        OpenWindow()
        Try
            Assert.Empty(Click("BtnConnect"))
            Assert.Equal("35", Value())

            Assert.Equal("3 events from the panel were saved in the history.", Assert.Single(Click("BtnGetHistory")))
            Dim db As DAO.Database = Nothing, rs As DAO.Recordset = Nothing
            Assert.Equal(0, OpenSecureDB("History", db))
            ' Every History row is read and filtered by PanelGUID in the loop, because other tests
            ' add their own rows.
            Assert.Equal(0, gDbObj.CreateDynaWise(db, rs, "SELECT * FROM History", 2, "History", 0))
            Dim events As New List(Of String)
            Do Until rs.EOF
                If rs.Fields("PanelGUID").Value = pnl.szGUID Then events.Add(rs.Fields("EventID").Value & " " & rs.Fields("AccountNum").Value & " " & rs.Fields("Details").Value)
                rs.MoveNext()
            Loop
            db.Close()
            ' The three events must be stored in the order the panel gave them.
            Assert.Equal(New String() {"OPEN 1234 User 1", "CLOSE 1234 User 1", "ALARM 1234 Zone 3 Windows"}, events.ToArray())

            Dim diag As String = Assert.Single(Click("BtnDiag"))
            Assert.Contains("Panel: EXAMPLE PANEL (type 1)", diag)
            Assert.Contains("Events: 3, not read out: 0", diag)

            ' Stop hangs up: the Connect button comes back and ATH ends the port log.
            Assert.Empty(Click("BtnStop"))
            Assert.Contains("BtnConnect", Tools())
            Assert.EndsWith("ATH" & vbCr, File.ReadAllText(Port))
        Finally
            CloseWindow()
        End Try
    End Sub

    <Theory>
    <InlineData("", "Passcode=9999", "", "refused the passcode")>
    <InlineData("Datalock=1234", "", "", "data lock")>
    <InlineData("Key=00112233445566778899AABBCCDDEEFF", "", "", "encryption key")>
    <InlineData("Account=200,0042", "", "100,0001", "account 200,0042 is not this account's")>
    Public Sub ConnectFailsWhenThePanelRefusesTheCall(ByVal sSettings As String, ByVal sPasscode As String, ByVal sAccount As String, ByVal sReason As String)
        ' Each case sets up one refusal: device settings, a changed passcode in panel.dat, or a
        ' different account on the panel row. sReason must appear in the single message shown.
        File.WriteAllText(DeviceFile("device.txt"), sSettings)
        If sPasscode <> "" Then Reprogram("Passcode=4112", sPasscode)
        If sAccount <> "" Then Execute("UPDATE Panel SET AccountID = '" & sAccount & "' WHERE GUID = '" & pnl.szGUID & "'")
        ' Every case stores a data-lock row. The Finally empties tblDataLock so later tests start
        ' without it.
        Execute("INSERT INTO tblDataLock VALUES (7, 'Dealer', 1, '" & New RAMV.Encryption.CCrypt().EncryptString("5678") & "')")
        OpenWindow()
        Try
            Assert.Contains(sReason, Assert.Single(Click("BtnConnect")))
            Assert.Contains("BtnConnect", Tools())
            ' This open succeeds only if no other handle holds the port file for writing or denies
            ' write sharing. A refused call must therefore have let the port go.
            Using New FileStream(Port, FileMode.Append, FileAccess.Write, FileShare.Read)
            End Using
        Finally
            Execute("DELETE FROM tblDataLock")
            CloseWindow()
        End Try
    End Sub

    <Fact>
    Public Sub ReceivedDataThatIsMissingOrUnreadableLeavesThePanelsDataAlone()
        ' sWork is the window's data file in the temp folder. sStored is the panel's stored data
        ' file.
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "temp_vl.dat")
        Dim sStored As String = Path.Combine(gPIFDataDir, pnl.szGUID & ".dat")
        OpenWindow()
        Try
            Assert.Empty(Click("BtnConnect"))
            Assert.Single(Click("BtnSend", DialogResult.No))
            Dim upd As frmPanelUpdate = Application.OpenForms.OfType(Of frmPanelUpdate).Single()
            ' Received data that cannot be read as parameter lines must make Compare report
            ' something, while the update form stays open.
            File.WriteAllText(Path.Combine(Root, "tempdat.000"), "not,a,value=1")
            Assert.NotEmpty(Answering(Sub() upd.cmdCompare.PerformClick()))
            Assert.True(upd.Visible)

            ' Save and AutoSync without the received file: an error, and the stored data stays.
            File.Delete(Path.Combine(Root, "tempdat.000"))
            ' The 99 set in the window must not reach the stored file when Save and AutoSync run
            ' with no received file.
            frm.PEG.PIF.SetParam(1, 0, 2, "99")
            Assert.NotEmpty(Answering(Sub() upd.cmdSave.PerformClick()))
            Assert.NotEmpty(Answering(Sub() frm.AutoSyncComplete()))
            Assert.DoesNotContain("1,0,2=99", File.ReadAllText(sStored))
            ' The panel's own changes gone missing leave the window's data file in place.
            Assert.NotEmpty(Answering(Sub() frm.DSCommEvent(eIncrementalReceive, 0, "Unattended", Nothing)))
            Assert.True(File.Exists(sWork))
        Finally
            CloseWindow()
        End Try
    End Sub

    <Fact>
    Public Sub HostNamesAreRefusedWhereOnlyAnAddressMayBeGiven()
        ' 0 means accepted. With the second argument left out, a host name passes. With False a
        ' dotted-number address passes and a name is refused.
        Assert.Equal(0, IsValidHost("panel.example.com"))
        Assert.Equal(0, IsValidHost("10.1.2.3", False))
        Assert.NotEqual(0, IsValidHost("panel.site.example.com", False))
    End Sub

    <Fact>
    Public Sub TheUnattendedListenerGivesTheModemUpForACall()
        Try
            ' UnattendedMode set to "1" makes opening the window start the listener in
            ' gUnattended. The Finally sets it back to "0" and shuts any listener down, so no
            ' later test inherits it.
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Ixdalin\RPS\Setup", "UnattendedMode", "1")
            OpenWindow()
            Assert.NotNull(gUnattended)
            ' While the listener is up it holds the port, so opening the port file for writing
            ' throws IOException.
            Assert.Throws(Of IOException)(Sub() File.OpenWrite(Port).Close())
            ' Connect must give the modem up by clearing gUnattended, and Stop must start the
            ' listener again.
            Assert.Empty(Click("BtnConnect"))
            Assert.Null(gUnattended)
            Assert.Empty(Click("BtnStop"))
            Assert.NotNull(gUnattended)
        Finally
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Ixdalin\RPS\Setup", "UnattendedMode", "0")
            CloseWindow()
            If gUnattended IsNot Nothing Then gUnattended.CommShutdown()
            gUnattended = Nothing
        End Try
        ' The last commands sent must be auto-answer on the first ring (ATS0=1) followed by the
        ' hang-up from the shutdown.
        Assert.EndsWith("ATS0=1" & vbCr & "ATH" & vbCr, File.ReadAllText(Port))
    End Sub

    <Fact>
    Public Sub AccountNotesShowThePanelsAccountNotes()
        Execute("INSERT INTO PanelNotes VALUES ('" & pnl.szGUID & "', 2, 'Gate code', 'Call the owner first')")
        ' Two notes are stored for the panel, but only the "Gate code" note, stored with 2, must
        ' appear in the text.
        Execute("INSERT INTO PanelNotes VALUES ('" & pnl.szGUID & "', 1, 'Zone 1', 'Front door sticks')")
        OpenWindow()
        Dim notes As Form
        Try
            Assert.Empty(Click("BtnAccountNotes"))
            notes = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Account Notes - " & pnl.sName)
            Dim sText As String = notes.Controls(0).Text
            Assert.Contains("Gate code" & vbCrLf & "Call the owner first", sText)
            Assert.DoesNotContain("Front door", sText)
        Finally
            CloseWindow()
        End Try
        Assert.True(notes.IsDisposed)
    End Sub
End Class
