Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

Public Class DataTests
    ''' <summary>
    ''' xUnit builds a new instance per test, so Start runs before every test in the class.
    ''' </summary>
    Public Sub New()
        Start()
    End Sub

    Private Shared Sub Execute(ByVal sSQL As String)
        Dim db As DAO.Database
        ' Runs each statement against the Activity database.
        Assert.Equal(0, OpenSecureDB("Activity", db))
        db.Execute(sSQL)
    End Sub

    <Fact>
    Public Sub OperatorIsSavedLoadedAndLockedUpToUserLocks()
        ' All three operators have level 5. The third lock attempt is where the limit shows.
        Dim a As clsOperator = NewOperator("alice", 5)
        Dim b As clsOperator = NewOperator("bob", 5)
        Dim c As clsOperator = NewOperator("carol", 5)
        Assert.Equal("alice", a.szUserName)
        Assert.Equal(5S, a.iAuthorityLevel)
        ' A recordset the caller hands in stays open for the caller.
        Dim db As DAO.Database
        Assert.Equal(0, OpenSecureDB("Operator", db))
        Dim rs As DAO.Recordset = db.OpenRecordset("Operator")
        ' Load and Save must both return 0 when given the caller's open recordset.
        Assert.Equal(0, New clsOperator With {.szGUID = a.szGUID}.Load(rs))
        Assert.Equal(0, a.Save(rs))
        rs.MoveFirst()
        db.Close()
        Try
            Assert.Equal(0, a.LockRecord(True))
            Assert.Equal(0, b.LockRecord(True))
            ' With a and b holding locks, c is refused with this code. The Finally frees a and b
            ' even when an assert fails, and only then does c's lock succeed.
            Assert.Equal(-2147218148, c.LockRecord(True))
        Finally
            a.LockRecord(False)
            b.LockRecord(False)
        End Try
        Assert.Equal(0, c.LockRecord(True))
        c.LockRecord(False)
    End Sub

    <Fact>
    Public Sub LotteryCounterGivesUniqueDataFileNames()
        Dim first, second As Integer
        Assert.Equal(0, New clsLottery().GetNextCounter(clsLottery.CounterNames.FID, first))
        Assert.Equal(0, New clsLottery().GetNextCounter(clsLottery.CounterNames.FID, second))
        ' Two calls on separate clsLottery objects must give consecutive numbers, so the counter
        ' is kept outside the object.
        Assert.Equal(first + 1, second)
        Dim sName As String
        ' If second is 41, the file 00000042.dat is made here. ObtainUniqueFileName must then skip
        ' that name and return 00000043.dat.
        File.WriteAllText(Path.Combine(gPIFDataDir, Format(second + 1, "00000000") & ".dat"), "")
        Assert.Equal(0, ObtainUniqueFileName(gPIFDataDir, "dat", sName))
        Assert.Equal(Format(second + 2, "00000000") & ".dat", sName)
    End Sub

    <Fact>
    Public Sub ActivityLogKeepsTheNewestEntriesUpToItsSize()
        Execute("DELETE * FROM Activity")
        ' The log cap is set to 3 and four entries are written. The oldest, "entry 1", must be
        ' dropped. The Finally restores the cap to 5000.
        Execute("UPDATE tblActivityLogSize SET MaxEntries = 3")
        Try
            For i As Integer = 1 To 4
                WriteToActivity(eActivityTypesID.atidLOGIN, "tester", "entry " & i)
                ' The sleep of over a second gives each entry its own CreateDate, so ordering by
                ' CreateDate is well defined.
                Threading.Thread.Sleep(1100)
            Next
            Dim db As DAO.Database
            Dim rs As DAO.Recordset
            Assert.Equal(0, OpenSecureDB("Activity", db))
            Assert.Equal(0, gDbObj.CreateDynaWise(db, rs, "SELECT * FROM Activity ORDER BY CreateDate", 2, "Activity", 0))
            Dim details As New List(Of String)
            Do Until rs.EOF
                details.Add(rs.Fields("Details").Value)
                rs.MoveNext()
            Loop
            Assert.Equal({"entry 2", "entry 3", "entry 4"}, details.ToArray())
        Finally
            Execute("UPDATE tblActivityLogSize SET MaxEntries = 5000")
        End Try
    End Sub

    <Fact>
    Public Sub TableDefinitionsSurviveSaveAndLoad()
        Dim sFile As String = Path.Combine(Root, "tables.ini")
        ' A new list is saved with "D:\Data\Viper" and then loaded into another list. After
        ' loading, the drive and the folder must come back as separate fields.
        Assert.Equal(0, New clsDList().Save(sFile, "D:\Data\Viper", "RPS"))
        Dim list As New clsDList
        Assert.Equal(0, list.Load(sFile, "RPS"))
        Assert.Equal(38, list.Count)
        Dim first As clsDTable = list.Item(1)
        Assert.Equal("D", first.DBDRV)
        Assert.Equal("\Data\Viper", first.DBDIR)
        Assert.Equal(first.DBTABLE, list.GetTableAlias(CShort(first.DID)))
    End Sub

    <Fact>
    Public Sub DongleCheckRefusesWithoutAKey()
        Dim rc As Integer
        ' rc must carry the refusal code, and exactly one message must be shown.
        Dim shown As List(Of String) = Answering(Sub() rc = ValidateDongle())
        Assert.Equal(-2147218702, rc)
        Assert.Single(shown)
    End Sub

    <Fact>
    Public Sub ArtifactVersionIsCheckedAgainstTheDatabase()
        Dim sFile As String = Path.Combine(gPIFDataDir, "Artifact.dat")
        Try
            ' Artifact.dat holds tab-separated fields. Versions 6.2.0 and 2.0.0 pass, 7.0.0 and
            ' 3.0.0 fail, and a missing file fails as well.
            File.WriteAllText(sFile, "1" & vbTab & "6.2.0" & vbTab & "2.0.0" & vbLf)
            Assert.True(IsValidArtifact(eArtifactType.atSystemVersion, False))
            Assert.True(IsValidArtifact(eArtifactType.atToolkitVersion, False))
            File.WriteAllText(sFile, "1" & vbTab & "7.0.0" & vbTab & "3.0.0" & vbLf)
            Assert.False(IsValidArtifact(eArtifactType.atSystemVersion, False))
            Assert.False(IsValidArtifact(eArtifactType.atToolkitVersion, False))
            ' With True, a failed check shows one message.
            Dim shown As List(Of String) = Answering(Sub() IsValidArtifact(eArtifactType.atSystemVersion, True))
            Assert.Single(shown)
        Finally
            File.Delete(sFile)
        End Try
        Assert.False(IsValidArtifact(eArtifactType.atSystemVersion, False))
    End Sub
End Class
