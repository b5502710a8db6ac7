Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

''' <summary>
''' Tests saving, loading, locking and deleting panels, both between two objects in this process and
''' against a second program.
''' </summary>
Public Class PanelTests
    Public Sub New()
        Start()
    End Sub

    <Fact>
    Public Sub PanelIsSavedAndLoadedByItsLockAndRefusedToASecondOperator()
        Dim alice As clsOperator = NewOperator("alice" & Now.Ticks, 5)
        Dim bob As clsOperator = NewOperator("bob" & Now.Ticks, 5)
        Dim saved As clsPanel = NewPanel("Shop " & Now.Ticks)
        ' The saved name now exists, so the duplicate check returns nonzero; after Delete it
        ' returns 0 again.
        Assert.Equal(-2147218200, ChkForDuplicatePnlNames(saved.sName))

        ' Two objects with the same GUID act as two sessions. Both load before any lock is taken,
        ' and both loads succeed.
        Dim mine As New clsPanel With {.szGUID = saved.szGUID}
        Dim theirs As New clsPanel With {.szGUID = saved.szGUID}
        Assert.Equal(0, mine.Load())
        Assert.Equal(0, theirs.Load())
        ' The lock is taken inside Try so that Finally releases it even when an assertion fails.
        ' Otherwise bob's later lock and other tests would find the panel held.
        Try
            Assert.Equal(0, mine.LockRecord(True, alice))
            Assert.Equal(saved.sName, mine.sName)
            Assert.Equal(1, mine.lPanelTypeID)
            ' The PEG file is the 9412.peg that Start copied into PegDefs.
            Assert.EndsWith("9412.peg", mine.PEGFileName)
            Assert.Contains("PanelName=EXAMPLE PANEL", File.ReadAllText(mine.PIFDataFileName))

            ' With these two extra arguments the refusal returns without going through Answering,
            ' so no message box blocks the call. The call below, without them, shows exactly one
            ' box naming the holder.
            Assert.Equal(-2147218148, theirs.LockRecord(True, bob, 60000, False))
            Dim rc As Integer
            Dim shown As List(Of String) = Answering(Sub() rc = theirs.LockRecord(True, bob))
            Assert.Equal(-2147218148, rc)
            Assert.Contains(alice.szUserName, Assert.Single(shown))
        Finally
            mine.LockRecord(False)
        End Try
        ' Once alice's lock is released, the same object that was refused can take the lock.
        Assert.Equal(0, theirs.LockRecord(True, bob))
        theirs.LockRecord(False)

        Assert.Equal(0, saved.Delete())
        Assert.Equal(0, ChkForDuplicatePnlNames(saved.sName))
    End Sub

    ''' <summary>
    ''' The example host, run as a second program, holds a panel and a seat (UserLocks is 2): a
    ''' panel lock and a seat asked for here are refused, and the host's lock files are kept.
    ''' </summary>
    <Fact>
    Public Sub LocksHeldByAnotherProgramAreRefusedAndKept()
        Dim holder As clsOperator = NewOperator("holder" & Now.Ticks, 15)
        Dim pnl As clsPanel = NewPanel("Held " & Now.Ticks)
        ' The panel lock file is "<GUID>~.tmp" in gLockDir. The loop below waits until the host
        ' has written to it.
        Dim sLock As String = gLockDir & "\" & pnl.szGUID & "~.tmp"
        Dim sHost As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "host", "bin", "Release", "net48", "RAMVMain.exe")
        ' The host runs under mono with the holder's GUID and the panel's GUID as arguments; its
        ' path climbs from the test output folder to the host's Release build.
        Dim host As Process = Process.Start(New ProcessStartInfo("mono", """" & sHost & """ " & holder.szGUID & " " & pnl.szGUID) With {.UseShellExecute = False})
        Try
            ' The host writes its operator's GUID into the lock file once it holds it.
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' Polls every 200 ms for at most a minute, and fails early if the host exits before
            ' locking.
            Do Until File.Exists(sLock) AndAlso New FileInfo(sLock).Length > 0
                Assert.True(sw.Elapsed < TimeSpan.FromMinutes(1) And Not host.HasExited, "the host did not lock the panel")
                Threading.Thread.Sleep(200)
            Loop
            Dim mine As New clsPanel With {.szGUID = pnl.szGUID}
            mine.Load()
            Dim rc As Integer
            Dim shown As List(Of String) = Answering(Sub() rc = mine.LockRecord(True, NewOperator("late" & Now.Ticks, 5)))
            Assert.Equal(-2147218148, rc)
            Assert.Contains("in use by " & holder.szUserName, Assert.Single(shown))

            Dim seat As clsOperator = NewOperator("seat" & Now.Ticks, 5)
            ' UserLocks is 2 and the host holds one seat, so one seat remains. This request gets
            ' it, and the next operator is refused.
            Assert.Equal(0, seat.LockRecord(True))
            Assert.Equal(-2147218148, NewOperator("over" & Now.Ticks, 5).LockRecord(True))
            seat.LockRecord(False)
            ' Refusals here leave the host's lock files in place: both the panel's .tmp and the
            ' host operator's "<user>@<computer>~.usr".
            Assert.True(File.Exists(sLock))
            Assert.True(File.Exists(gLockDir & "\" & holder.szUserName & "@" & LCase(gComputerName) & "~.usr"))
        Finally
            ' The host is killed in Finally so that it never outlives the test, even when an
            ' assertion fails.
            host.Kill()
            host.WaitForExit()
        End Try
    End Sub
End Class
