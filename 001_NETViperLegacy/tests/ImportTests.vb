Imports System.IO
Imports NET_ViperLegacy
Imports Xunit

''' <summary>
''' Import of a data file (stubs/SampleData/Import.dsf: ProductID 1, area, index, schedule and door
''' names separated by ";", two account notes separated by DLE) into an existing panel.
''' </summary>
Public Class ImportTests
    Public Sub New()
        Start()
    End Sub

    ''' <summary>
    ''' Wraps ImportRemainingData for one panel, aiming the import at "&lt;GUID&gt;.dat", the file
    ''' NewPanel stored in gPIFDataDir. sDescrip is passed by reference, so the caller reads back
    ''' the description the import sets; the first test expects "MRX Series Panel".
    ''' </summary>
    Private Shared Function Import(ByVal pnl As clsPanel, ByVal sFile As String, ByRef sDescrip As String) As Integer
        Return ImportRemainingData(sFile, 1, pnl.szGUID & ".dat", "NET_RpsTLB.clsPifFile", sDescrip, pnl.szGUID)
    End Function

    ''' <summary>
    ''' Reads back every note stored for a panel. The DAO Recordset loads all rows of PanelNotes
    ''' into memory when it opens, and the loop keeps only this panel's rows. Each note is formatted
    ''' as "NoteTypeID NoteHeader: Memo" so a test can compare one string per note. A nonzero code
    ''' from OpenSecureDB or CreateDynaWise fails the test.
    ''' </summary>
    Private Shared Function Notes(ByVal sGUID As String) As List(Of String)
        Dim db As DAO.Database
        Dim rs As DAO.Recordset
        Notes = New List(Of String)
        Assert.Equal(0, OpenSecureDB("PanelNotes", db, True))
        Assert.Equal(0, gDbObj.CreateDynaWise(db, rs, "PanelNotes", 2, "PanelNotes", 4))
        Do Until rs.EOF
            If rs.Fields("PanelGUID").Value = sGUID Then Notes.Add(rs.Fields("NoteTypeID").Value & " " & rs.Fields("NoteHeader").Value & ": " & rs.Fields("Memo").Value)
            rs.MoveNext()
        Loop
        ' Closes the SQLite connection that the Database opened.
        db.Close()
    End Function

    <Fact>
    Public Sub NamesNotesAndAccountNumbersGoIntoTheExistingPanel()
        ' Now.Ticks keeps each panel name distinct, because all tests share one database for the
        ' whole run.
        Dim pnl As clsPanel = NewPanel("Import " & Now.Ticks)
        Dim sDescrip As String = ""
        ' Starts at -1 so that the check below passes only if the import really ran and returned
        ' 0.
        Dim rc As Integer = -1
        ' The panel's data file exists, so it is kept (error 58 is shown) and the names go into it.
        Dim shown As List(Of String) = Answering(Sub() rc = Import(pnl, Path.Combine(SampleData, "Import.dsf"), sDescrip))
        Assert.Equal(0, rc)
        ' Assert.Single also fails if the import showed more than one message box.
        Assert.Contains("Error 58", Assert.Single(shown))
        Assert.Equal("MRX Series Panel", sDescrip)

        ' ReadAllLines with Contains matches whole "key=value" lines, so a name with stray
        ' characters around it fails the check.
        Dim sData As String() = File.ReadAllLines(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat"))
        For Each s As String In {"PanelName=EXAMPLE PANEL", "30,0,1=North", "30,1,1=South", "33,1,1=Lobby", "33,2,1=Vault", "32,0,1=Weekdays", "30,0,3=Main", "30,1,3=Side"}
            Assert.Contains(s, sData)
        Next
        Dim sAcct As String = ""
        Assert.Equal(0, New clsAcctNumbers().FindAcctNumberDatabase(pnl.szGUID, sAcct))
        Assert.Equal("1234", sAcct)
        ' The second note keeps the CRLF inside its memo. Only the separator splits notes, and
        ' line breaks within a note survive the import.
        Assert.Equal({"2 Account Notes: Call owner first", "2 Account Notes: Key at desk" & vbCrLf & "Code 9"}, Notes(pnl.szGUID).ToArray())
    End Sub

    <Fact>
    Public Sub FileCutShortBeforeItsTableOfContentsChangesNothing()
        Dim pnl As clsPanel = NewPanel("Import " & Now.Ticks)
        Dim sBefore As String = File.ReadAllText(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat"))
        Dim sFile As String = Path.Combine(Root, "short.dsf")
        ' Keeps the first 100 bytes of the sample, which is short enough that the file ends before
        ' its table of contents.
        File.WriteAllBytes(sFile, File.ReadAllBytes(Path.Combine(SampleData, "Import.dsf")).Take(100).ToArray())
        Dim rc As Integer
        Dim shown As List(Of String) = Answering(Sub() rc = Import(pnl, sFile, ""))
        ' Code 321 comes with one message naming OpenDataFile. The panel's data file stays
        ' byte-for-byte as it was, and no notes are added, so the import fails before it writes
        ' anything.
        Assert.Equal(321, rc)
        Assert.Contains("OpenDataFile", Assert.Single(shown))
        Assert.Equal(sBefore, File.ReadAllText(Path.Combine(gPIFDataDir, pnl.szGUID & ".dat")))
        Assert.Empty(Notes(pnl.szGUID))
    End Sub

    <Fact>
    Public Sub NameClashDialogAsksAgainAfterCancelIsDeclinedAndReturnsTheNewName()
        Dim sName As String = "Shop"
        Dim action As eFileActions
        Dim label As String = ""
        Dim shown As List(Of String)
        ' The timer has to be armed before GetFileName, because that call blocks while the dialog
        ' is open. Its tick runs on the dialog's message loop, stops itself on the first visible
        ' frmCustInput, and then drives the form.
        WhenShown(Of frmCustInput)(Sub(f)
                                       label = f.lblGetNewPanelName.Text
                                       ' Cancel asks first; answered No, the dialog stays for a new name.
                                       shown = Answering(Sub() f.cmdCancel.PerformClick(), DialogResult.No)
                                       f.txtRevisedPnlName.Text = "Shop 2"
                                       f.cmdOK.PerformClick()
                                   End Sub)
        ' Returns only after cmdOK closes the dialog; sName is passed by reference and receives
        ' the revised name.
        action = New frmCustInput().GetFileName(sName, "U")
        Assert.Equal("A panel named Shop already exists. What would you like to do?", label)
        ' shown is set inside the tick handler, which has already run by the time GetFileName
        ' returns.
        Assert.Equal({"Cancel the import?" & vbCrLf & vbCrLf & "Panels not yet imported will be skipped."}, shown.ToArray())
        Assert.Equal(eFileActions.FILE_RENAME, action)
        Assert.Equal("Shop 2", sName)
    End Sub

    <Fact>
    Public Sub PanelWithoutADataFileGetsThePIFItemAsItIs()
        Dim pnl As clsPanel = NewPanel("Import " & Now.Ticks)
        Dim sDat As String = Path.Combine(gPIFDataDir, pnl.szGUID & ".dat")
        ' With its data file gone, the panel receives the PIF item from the import file as it is.
        File.Delete(sDat)
        ' The PIF item's closing line break (its last two bytes) becomes "00", so a byte read past
        ' the item would join the account number.
        Dim b As Byte() = File.ReadAllBytes(Path.Combine(SampleData, "Import.dsf"))
        b(56) = AscW("0") : b(57) = AscW("0")
        Dim sFile As String = Path.Combine(Root, "nobreak.dsf")
        File.WriteAllBytes(sFile, b)
        Assert.Equal(0, Import(pnl, sFile, ""))
        ' The check matches a whole line, so any extra characters read into the value make it
        ' fail.
        Assert.Contains("100,1,1=432100", File.ReadAllLines(sDat))
    End Sub
End Class
