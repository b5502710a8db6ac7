Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module modImport
    '---------------------------------------------------------------------------------------
    ' nModule      : modImport
    ' Descrip      : This will house functions required to import data into ACCESS from
    '              : RAM (or from a viper 2000 import file).
    '              : NOTE: These functions ASSUME the user of this module knows what he is
    '                    :  doing.  ie, DO NOT USE THESE UNLESS YOU HAVE EXAMINED THEIR
    '                    :  FUNCTIONALITY IN DETAIL.
    '---------------------------------------------------------------------------------------
    Dim TOC() As tTOCEntry
    Dim TOCIndex As Collection

    ' A TOC Entry holds a key and the offset of its data in the file.
    Private Structure tTOCEntry
        ' This is a string TYPE
        <VBFixedString(255), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=255)> Public Key As String
        ' Offset of this entry in File
        Public Offset As Integer
    End Structure


    Dim FileDescriptor As tFileStruct
    ''' <summary>
    ''' Read first, from the start of the file: the item count and the 1-based position of the TOC,
    ''' each a 4-byte Integer.
    ''' </summary>
    Private Structure tFileStruct
        Public ItemCount As Integer
        Public TOCOffset As Integer
    End Structure

    ''' <summary>
    ''' Only one data file is tracked, so opening another closes the current one first.
    ''' </summary>
    Dim miFileNum As Short
    Private mbDataFileOpened As Boolean

    Private Enum eFileAccessTypes
        eFileRead
        eFileWrite
    End Enum

    Private Const mcDATA_FILE_EXT As String = "dat"

    ' File Related routines.
    '=========================================================================
    Private Function OpenDataFile(ByRef FileName As String, ByRef lAccess As eFileAccessTypes) As Integer
        '---------------------------------------------------------------------------------------
        ' nProcedure  : OpenDataFile
        ' Descrip     : Prepares for, and then Opens a data file.
        ' Inputs      : FileName - Name of the file to Open
        '             : lAccess - eFileAccessTypes.eFileRead or eFileWrite
        '             :
        ' Outputs     : Populates a Collection called 'TOCIndex' which is used for
        '             : subsequent access to the file
        ' Returns     : Error Number
        '

        Dim lErr As Integer
        Dim lLineNo As Integer

        On Error GoTo ProcError

        OpenDataFile = 0

        ' Close it, if open.
        If mbDataFileOpened Then CloseDataFile()

        Dim vErrData As Object
        lErr = CleanPath(FileName)
        If lErr Then Err.Raise(lErr)
        miFileNum = FreeFile()
        Dim iItem As Short
        Dim clsTOC As clsTOCEntry
        If lAccess = eFileAccessTypes.eFileRead Then
            FileOpen(miFileNum, FileName, OpenMode.Binary, OpenAccess.Read)

            ' Get file Descriptor and Header.
            FileGet(miFileNum, FileDescriptor)

            ' The TOC must lie within the file and its entries must fit in what remains.
            If FileDescriptor.ItemCount < 0 Or FileDescriptor.TOCOffset < 1 Or FileDescriptor.TOCOffset > LOF(miFileNum) + 1 Then Err.Raise(321)
            If FileDescriptor.ItemCount > LOF(miFileNum) - FileDescriptor.TOCOffset + 1 Then Err.Raise(321)

            ' Get File TOC.
            Seek(miFileNum, FileDescriptor.TOCOffset)

            ' Each TOC entry is read as 255 characters of key, fixed by VBFixedString, followed by
            ' a 4-byte offset. ReDim gives elements 0 to ItemCount and FileGet fills all of them
            ' from the TOC position. Only elements 1 onward are indexed.
            ReDim TOC(FileDescriptor.ItemCount)
            FileGet(miFileNum, TOC)

            TOCIndex = New Collection

            ' Add '.Key' and '.Offset' to the Collection.
            For iItem = 1 To UBound(TOC)
                clsTOC = New clsTOCEntry
                clsTOC.Key = Trim(TOC(iItem).Key)
                clsTOC.Offset = TOC(iItem).Offset
                ' ItemNo equals the entry's position in TOCIndex because entries are added in file
                ' order. Elsewhere TOCIndex.Item is called with this Short, which selects by
                ' position, while a String argument selects by key.
                clsTOC.ItemNo = iItem
                ' The trimmed key is the Collection key, so lookups ignore case. A key that
                ' appears twice in the file raises an error, and the open returns that error
                ' number.
                TOCIndex.Add(Item:=clsTOC, Key:=clsTOC.Key)
            Next iItem
        Else
            ' WRITE MODE!
            FileOpen(miFileNum, FileName, OpenMode.Binary, OpenAccess.Write)
            ' Write mode starts with an empty index and reads nothing from the file.
            TOCIndex = New Collection
            ' We'll do the rest of the cleanup in close().
        End If

        mbDataFileOpened = True
ProcExit:
        On Error Resume Next


        clsTOC = Nothing

        Exit Function


ProcError:
        lLineNo = Erl()
        lErr = Err.Number
        ' The error number is returned instead of raised, and the message and log are already done
        ' here, so callers must test the result.
        OpenDataFile = lErr
        gErrObj.Add(CStr(lErr), , , , Today, TimeOfDay, , vErrData, "OpenDataFile()", , , , , gWarningLevel)
        gErrObj.AddlText = "FileName=" & FileName & " | " & "LineNo=" & lLineNo
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    ' Reads an entire item out and places the data in szItem
    Private Function ReadItemString(ByVal ItemNumber As Short, ByRef szItem As String) As Integer

        On Error GoTo ProcError

        Dim vErrData As Object

        Dim lLen As Integer

        szItem = ""
        If mbDataFileOpened Then
            ' A file that is not open yields an empty string and a return of 0, not an error.
            lLen = lDataLength(ItemNumber)
            ' A negative or oversized length stops the read with error 321 before a buffer of that
            ' size is allocated.
            If lLen < 0 Or lLen > LOF(miFileNum) Then Err.Raise(321)
            ' FileGet into a String reads as many characters as the string already holds, so the
            ' buffer is sized to the item length first. An item of length 0 reads nothing.
            szItem = New String(" "c, lLen)
            Seek(miFileNum, CLng(TOCIndex.Item(ItemNumber).Offset))
            FileGet(miFileNum, szItem)
        End If
        ReadItemString = 0
ProcExit:
        On Error Resume Next

        Exit Function


ProcError:
        ReadItemString = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ReadItemString()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function
    Private Function lDataLength(ByVal ItemNo As Short) As Integer
        '=========================================================================
        On Error GoTo ProcError

        Dim vErrData As Object

        ' Best way to get the length seems to be an assumption.
        If ItemNo < TOCIndex.Count Then
            ' An item's length is the gap to the next item's offset, so items must be stored in
            ' TOC order. Example: offsets 100 and 160 give 60 bytes.
            lDataLength = TOCIndex.Item(ItemNo + 1).Offset - TOCIndex.Item(ItemNo).Offset
        Else
            lDataLength = -1
        End If
        ' The last item, and any item whose next offset is lower, is measured up to the start of
        ' the TOC instead.
        If lDataLength < 0 Then
            lDataLength = FileDescriptor.TOCOffset - TOCIndex.Item(ItemNo).Offset
        End If

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        lDataLength = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "lDataLength()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function
    '=========================================================================
    Public Function Parameter(ByRef szRecord As String, ByRef szParam As String, ByRef Delimeter As String) As String
        '   szParam - the parameter to find (E.G 'F2')
        '   Delimeter - the delimeter.
        '   Returns a string
        '   For these functions, assume that the szParam MUST EXIST. If it does not,
        '   the function will return "ERROR".

        On Error GoTo ProcError

        Dim vErrData As Object

        ' Returns the text between the first "=" after szParam and the next Delimeter. Example:
        ' with record "F1=abc;F2=x" and ";", "F1" gives "abc", and "F2" gives "x" because no
        ' delimiter follows it. "ERROR" means szParam or "=" was not found.
        Parameter = "ERROR"
        ' Positions are Short, so a record longer than 32767 characters overflows, and the error
        ' number is returned as the value.
        Dim iPos1 As Short
        Dim iPos2 As Short
        Dim iPos3 As Short

        iPos1 = InStr(szRecord, szParam)

        If iPos1 Then
            ' The "=" search starts at the match, so the first "=" after the name is used even if
            ' other text lies between them.
            iPos2 = InStr(iPos1, szRecord, "=")
            If iPos2 Then
                ' Because if the value is empty and not within quotes, the end of the
                ' string could be (Delimeter + Last Value) depending on formatting,
                ' we'll just avoid the 'last value' and just look for the delimeter
                ' after the equals sign.
                iPos3 = InStr(iPos2, szRecord, Delimeter)
                ' Note - either no value at all, or just one character remaining
                ' in the string.
                If iPos3 = 0 Then
                    Parameter = Mid(szRecord, iPos2 + 1)
                Else
                    Parameter = Mid(szRecord, iPos2 + 1, iPos3 - iPos2 - 1)
                End If
            End If
        End If


ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        Parameter = Err.Number.ToString
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "Parameter()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    ''' <summary>
    ''' Every non-empty DLE-separated field of "System_Notes" is appended to one shared row with
    ''' NoteTypeID 3. That row is created on first use with header text 402.
    ''' </summary>
    Private Function ImportSystemNote(ByRef rsPN As DAO.Recordset, ByRef pbar As System.Windows.Forms.ProgressBar) As Integer
        '---------------------------------------------------------------------------------------
        ' nProcedure  : ImportSystemNote
        ' Descrip     : Reads through the "System_Notes" item, adding notes to the
        '             : system note of the notes table.
        ' Inputs      :
        ' Outputs     :
        ' Returns     : error
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim szString As Object
        Dim sItem As String
        Dim wMax As Short
        Dim wCount As Short
        Dim sLastNoteData As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer

        ImportSystemNote = 0

        ' The Field separator is DLE (16).
        '-------------------------------------------------------------  DO THE SPLIT

        lErr = ReadItemString(TOCIndex.Item("System_Notes").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        wMax = FieldCount(sItem, Chr(16))

        For wCount = 0 To wMax - 1
            szString = Trim(fieldx(sItem, wCount + 1, Chr(16)))
            If szString <> "" Then
                sLastNoteData = szString
                iPos1 = 1
                iPos2 = InStr(iPos1, sLastNoteData, vbLf)
                ' Each bare LF becomes CRLF; an LF after a CR is left as it is. The search resumes
                ' one character past the old LF, where an inserted CRLF puts its LF, which then
                ' follows a CR. Example: "a" LF "b" becomes "a" CR LF "b", and the next search
                ' starts at 3.
                Do While iPos2
                    If iPos2 > 1 Then
                        If Mid(sLastNoteData, iPos2 - 1, 1) <> vbCr Then sLastNoteData = Left(sLastNoteData, iPos2 - 1) & vbCrLf & Right(sLastNoteData, Len(sLastNoteData) - iPos2)
                    Else
                        sLastNoteData = vbCrLf & Right(sLastNoteData, Len(sLastNoteData) - iPos2)
                    End If
                    iPos1 = iPos2 + 1
                    iPos2 = InStr(iPos1, sLastNoteData, vbLf)
                Loop

                ' The lookup runs for every note, so the row added for the first note is found and
                ' extended by the later ones.
                rsPN.FindFirst("NoteTypeID = 3")
                If rsPN.NoMatch Then
                    lErr = gDbObj.AddNewDsWise(rsPN, 2, "")
                    If lErr Then Err.Raise(lErr)
                    rsPN.Fields("NoteTypeID").Value = 3
                    rsPN.Fields("NoteHeader").Value = GetMultiString(402)
                Else
                    lErr = gDbObj.EditDsWise(rsPN, 2, "")
                    If lErr Then Err.Raise(lErr)
                End If
                ' A Null memo takes the note as it is, so the first note gets no separator line.
                If IsDBNull(rsPN.Fields("Memo").Value) Then
                    rsPN.Fields("Memo").Value = "" & sLastNoteData
                Else
                    rsPN.Fields("Memo").Value = rsPN.Fields("Memo").Value & vbCrLf & "-------------" & vbCrLf & sLastNoteData
                End If

                lErr = gDbObj.UpdateDsWise(rsPN, 2, "")
                ' Any update failure is reported under this module's fixed code instead of the one
                ' UpdateDsWise returned.
                If lErr Then Err.Raise(-2147218901)
            End If
        Next wCount
        ' The bar is filled in one step at the end, not note by note.
        pbar.Value = pbar.Maximum

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        lErr = Err.Number
        ImportSystemNote = lErr
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportSystemNote()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    ''' <summary>
    ''' Builds one panel row from the named items of the open file, writes its PIF data file, loads
    ''' it into PIF and copies names for the panel family. On return PIF, lPanelTypeID and
    ''' szNewPanelGUID describe the new panel.
    ''' </summary>
    Private Function ImportRAM3(ByRef rsPanel As DAO.Recordset, ByRef PIF As NET_RpsTLB.IPifDef, ByRef pbar As System.Windows.Forms.ProgressBar, ByRef lPanelTypeID As Integer, ByRef szNewPanelGUID As String, ByRef db As DAO.Database) As Integer
        '---------------------------------------------------------------------------------------
        ' nProcedure  : ImportRAM3
        ' Descrip     : De-frizzes a PANEL 'record' from the file.
        ' Inputs      :
        ' Outputs     :
        ' Returns     : error
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim iPanels As Object
        Dim iSkips As Object
        Dim iImports As Object
        Dim rsPT As DAO.Recordset

        Dim szPanelName As String
        Dim szPanelCityName As String
        Dim szString As String
        Dim lLenLimit As Short

        Dim szLastPanelData As String

        Dim szPIFFileName As String
        Dim ProductID As String
        Dim lAction As eFileActions
        Dim sPanelDesignation As String
        Dim sRxNumber As String
        ImportRAM3 = 0

        lErr = ReadItemString(TOCIndex.Item("ProductID").ItemNo, ProductID)
        If lErr Then Err.Raise(lErr)

        ' Val turns the stored product text into a number, so only digits reach the SQL string.
        ' Text with no leading number gives 0.
        lErr = gDbObj.CreateDynaWise(db, rsPT, "SELECT * FROM [PanelTypes] WHERE [ProductID] = " & CStr(Val(ProductID)) & " ORDER BY Name", DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelTypes", DAO.RecordsetOptionEnum.dbReadOnly)
        If lErr Then Err.Raise(-2147218902)
        ' DAO counts dynaset rows only as far as they have been visited, so the cursor moves to
        ' the end before RecordCount is read. An empty result has no last row to move to.
        If Not rsPT.EOF Then rsPT.MoveLast()
        If rsPT.RecordCount = 0 Then
            iImports += 1
            Err.Raise(-2147220293)
        End If

        ' Errors while reading the title are ignored. The import goes on with whatever name was
        ' read, possibly empty, and the duplicate check below still runs.
        On Error Resume Next
        lErr = ReadItemString(TOCIndex.Item("Account Title").ItemNo, szPanelName)
        If lErr Then Err.Raise(lErr)
        On Error GoTo ProcError
        lErr = ChkForDuplicatePnlNames(szPanelName)
        ' A duplicate name opens the rename dialog. The name typed there replaces szPanelName,
        ' because it is passed by reference.
        If lErr = -2147218200 Then ' Duplicate Panel name found.
            lAction = GetNewPanelName(szPanelName, "U")
            If lAction = eFileActions.FILE_CANCEL Then Err.Raise(-2147220301)
            If lAction = eFileActions.FILE_SKIP Then
                iSkips += 1
                ' The skip code is not reported by the error handler, so a skipped panel returns
                ' that code without a message box.
                Err.Raise(-2147220295)
            End If
        ElseIf lErr Then
            Err.Raise(-2147220304)
        End If

        sPanelDesignation = szPanelName

        ' A new row is started here; the values below fill it, and UpdateDsWise commits it.
        lErr = gDbObj.AddNewDsWise(rsPanel, 2, "")
        If lErr Then Err.Raise(lErr)
        '---------------------------------------------------------PanelType
        'The panelType is specified in the RAM file.
        lErr = ReadItemString(TOCIndex.Item("PanelType").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        ' Single quotes are doubled so that text from the file cannot end the criteria string. The
        ' first panel type whose Name contains that text is taken; with none, the type is invalid.
        rsPT.FindFirst("InStr([Name], '" & Replace(szLastPanelData, "'", "''") & "') > 0")
        If rsPT.NoMatch Then Err.Raise(-2147220293)
        rsPanel.Fields("PanelType").Value = rsPT.Fields("PanelTypeID").Value
        rsPanel.Fields("Name").Value = sPanelDesignation
        '--------------------------------------------------------GetMasterRx#
        lErr = ReadItemString(TOCIndex.Item("MasterRx#").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        sRxNumber = szLastPanelData

        '------------------------------------------------------Get a Guid for the panel
        lErr = GetGUID(szNewPanelGUID)
        If lErr Then Err.Raise(lErr)
        rsPanel.Fields("GUID").Value = szNewPanelGUID

        '----------------------------------------------------------------Get address.
        lErr = ReadItemString(TOCIndex.Item("Street Name").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        ' Every text field uses the same pattern. Mid copies at most the field's Size characters
        ' into a 255-space buffer, and Trim drops the padding. Example: with an Address size of
        ' 50, an 80-character street keeps its first 50 characters and a 10-character street keeps
        ' 10.
        lLenLimit = rsPanel.Fields("Address").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        rsPanel.Fields("Address").Value = szString
        '-----------------------------------------------------------------Get City Name
        lErr = ReadItemString(TOCIndex.Item("City Name").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        lLenLimit = rsPanel.Fields("City").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        ' The address is built as the street, a line break, then city, state and zip separated by
        ' spaces. An empty state or zip adds no space, but the line break is always added.
        rsPanel.Fields("Address").Value = rsPanel.Fields("Address").Value & vbCrLf
        If szString <> "" Then
            rsPanel.Fields("Address").Value = rsPanel.Fields("Address").Value & szString
        End If

        '----------------------------------------------------------------Get State.
        lErr = ReadItemString(TOCIndex.Item("State").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        lLenLimit = rsPanel.Fields("State").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        If szString <> "" Then
            rsPanel.Fields("Address").Value = rsPanel.Fields("Address").Value & " " & szString
        End If

        '----------------------------------------------------------------Get Zip.
        lErr = ReadItemString(TOCIndex.Item("Zip").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        lLenLimit = rsPanel.Fields("ZipCode").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        If szString <> "" Then
            rsPanel.Fields("Address").Value = rsPanel.Fields("Address").Value & " " & szString
        End If

        '---------------------------------------------------------------Get Contact.
        lErr = ReadItemString(TOCIndex.Item("Contact Name").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        lLenLimit = rsPanel.Fields("Contact").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        rsPanel.Fields("Contact").Value = szString

        '-----------------------------------------------------------Get Phone#
        lErr = ReadItemString(TOCIndex.Item("Premises Phone").ItemNo, szLastPanelData)
        If lErr Then Err.Raise(lErr)
        lLenLimit = rsPanel.Fields("DataPhone").Size
        szString = New String(" "c, 255)
        Mid(szString, 1, lLenLimit) = szLastPanelData
        szString = Trim(szString)
        rsPanel.Fields("Dataphone").Value = szString


        rsPanel.Fields("CreateDate").Value = Now
        rsPanel.Fields("LastModified").Value = Now
        rsPanel.Fields("Alias").Value = "None"
        rsPanel.Fields("TempPasscode").Value = ",,"
        rsPanel.Fields("Template").Value = 0
        rsPanel.Fields("RomRevision").Value = 0

        rsPanel.Fields("Locked").Value = -1   ' Ensures it does not get uploaded.
        rsPanel.Fields("ModemID").Value = 0
        rsPanel.Fields("Active").Value = True


        ' PIF stuff.
        '--------------------------------------------------------------------------INFO
        pbar.Value = 9
        lErr = ObtainUniqueFileName(gPIFDataDir, mcDATA_FILE_EXT, szPIFFileName)
        If lErr Then Err.Raise(lErr)
        lErr = ImportPIFRAM3(szPIFFileName)
        If lErr Then Err.Raise(-2147220304)
        rsPanel.Fields("PifDataFile").Value = szPIFFileName
        rsPanel.Fields("Category").Value = "U"
        ' The PIF class is created by name from PanelTypes.PifDefinition, so each panel type uses
        ' its own definition class.
        PIF = CreateObject(CStr(rsPT.Fields("PifDefinition").Value))
        PIF.LoadPIF(gPIFDataDir & "\" & szPIFFileName)
        pbar.Value = 13

        lPanelTypeID = rsPT.Fields("PanelTypeID").Value
        ' Panel type IDs outside these groups get no names copied, but the panel row is still
        ' saved and the PIF is still written back.
        Select Case lPanelTypeID
            Case ePanelType.pnl9412, ePanelType.pnl9112, ePanelType.pnl7412, ePanelType.pnl7212, ePanelType.pnl5800, ePanelType.pnl5900
                ' MRX Series (incl. RP-1200)
                If szPanelCityName = "" Then
                    rsPanel.Fields("Description").Value = GetMultiString(395)
                End If

                ' The first 8 PART Zones must be ported to 16 zones, ignored otherwise.
                Import9412(PIF)

            Case ePanelType.pnl9112B1, ePanelType.pnl7212B1
                ' RAM 3 Only (B-1 and B-2)
                If szPanelCityName = "" Then
                    szPanelName = GetMultiString(396)
                    szPanelName = ReplaceVariable(szPanelName, "MRX", sRxNumber)
                    rsPanel.Fields("Description").Value = szPanelName
                End If


                ' The first 8 PART Zones must be ported to 16 zones, ignored otherwise.
                ImportB1(PIF)
            Case ePanelType.pnl8112G2, ePanelType.pnl8112E1, ePanelType.pnl8112E, ePanelType.pnl8112G, ePanelType.pnl8112G1, ePanelType.pnl8112A
                ' ADVANCED Series (8112, GCM, X-20, X-50, FSC, ACM)
                If szPanelCityName = "" Then
                    szPanelName = GetMultiString(396)
                    szPanelName = ReplaceVariable(szPanelName, "MRX", sRxNumber)
                    rsPanel.Fields("Description").Value = szPanelName
                End If


                Import8112(PIF, lPanelTypeID)
            Case ePanelType.pnl2212, ePanelType.pnl2112, ePanelType.pnl2012
                ' Mk IV  (Part; Point, ADP)
                If szPanelCityName = "" Then
                    szPanelName = GetMultiString(396)
                    szPanelName = ReplaceVariable(szPanelName, "MRX", sRxNumber)
                    rsPanel.Fields("Description").Value = szPanelName
                End If

                ' Mk IV  P1, GCM, X-20, X-50, FSC, ACM
                Import2000(PIF, lPanelTypeID)
        End Select

        ' The row is committed before the PIF is saved, so a failed save leaves the row in place,
        ' referring to the file as first written.
        lErr = gDbObj.UpdateDsWise(rsPanel, 2, "")
        If lErr Then Err.Raise(-2147218901)

        '----------------------------------------
        PIF.SavePIF(gPIFDataDir & "\" & szPIFFileName)

        iPanels += 1

ProcExit:
        On Error Resume Next


        rsPT.Close()
        rsPT = Nothing

        Exit Function


ProcError:
        lErr = Err.Number
        ImportRAM3 = lErr
        Select Case lErr
            ' The skip code ends here silently and is still returned to the caller.
            Case -2147220295
                ' This is actually just a 'spoof' error.  It's not a broken error so
                ' we don't handle it.
            Case Else
                gErrObj.Add(CStr(lErr), , , , Today, TimeOfDay, , vErrData, "ImportRam3()", , , , , gWarningLevel)
                gErrObj.AddlText = ""
                gErrObj.MsgBox_Renamed()
                gErrObj.LogError()
        End Select


        Resume ProcExit
    End Function

    ''' <summary>
    ''' Copies name and note texts into the loaded PIF for the advanced family. Errors are logged
    ''' and cleared here and are not returned, so the caller carries on with whatever was set.
    ''' </summary>
    Private Sub Import8112(ByRef PIF As NET_RpsTLB.IPifDef, ByVal lPanelType As Integer)
        '---------------------------------------------------------------------------------------
        ' nProcedure  : Import8112
        ' Descrip     : This will get and set data values in the PIF
        ' Inputs      :
        ' Outputs     :
        ' Returns     :
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim wCount As Short
        Dim lWmax As Short
        Dim szString As Object

        Dim sItem As String

        lErr = ReadItemString(TOCIndex.Item("User_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))

        ' --------------------------------------------------------------------- User Names
        Select Case lPanelType
            ' Type 9 copies every field, starting at index 1.
            Case ePanelType.pnl8112G2  ' PowerSeries
                For wCount = 0 To lWmax - 1
                    szString = fieldx(sItem, wCount + 1, Chr(16))
                    PIF.SetParam(10, wCount + 1, 1, szString)
                Next wCount

            Case ePanelType.pnl8112E1, ePanelType.pnl8112E, ePanelType.pnl8112G, ePanelType.pnl8112G1, ePanelType.pnl8112A ' Advanced
                wCount = 0
                ' Fourteen names are always written, whatever the field count. Names 1 to 8 go to
                ' indexes 1 to 8, and names 9 to 14 go to indexes 65 to 70 (wCount + 57, so 8
                ' gives 65).
                Do
                    szString = fieldx(sItem, wCount + 1, Chr(16))
                    If wCount <= 7 Then
                        PIF.SetParam(10, wCount + 1, 1, szString)
                    Else
                        PIF.SetParam(10, wCount + 57, 1, szString)
                    End If
                    wCount += 1
                Loop Until wCount > 13
        End Select


        '-------------------------------------------------------------------- User Notes.
        lErr = ReadItemString(TOCIndex.Item("User_Notes").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        ' User and zone notes are split on ";", while names and account notes use DLE (16). Each
        ' item keeps the separator it was written with.
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            PIF.SetParam(10, wCount + 1, 2, szString)
        Next wCount

        '-------------------------------------------------------------------- Zone Notes.
        lErr = ReadItemString(TOCIndex.Item("Zone_Notes").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            ' Zone and account note indexes start at 0, while user indexes start at 1.
            PIF.SetParam(11, wCount, 1, szString)
        Next wCount

        '-------------------------------------------------------------------- (Acct) Notes.
        ' Acct notes are NOT user notes.
        lErr = ReadItemString(TOCIndex.Item("Notes").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(12, wCount, 1, szString)
        Next wCount
        '-------------------------------------------------------------------- (Card Users)


        If lPanelType = ePanelType.pnl8112A Then
            ' Card Users.
            lErr = ReadItemString(TOCIndex.Item("Card_Users").ItemNo, sItem)
            If lErr Then Err.Raise(lErr)
            lWmax = FieldCount(sItem, Chr(16))
            For wCount = 0 To lWmax - 1
                szString = fieldx(sItem, wCount + 1, Chr(16))
                PIF.SetParam(16, wCount + 1, 1, szString)
            Next wCount

            '-------------------------------------------------------------------- Level Desc.
            lErr = ReadItemString(TOCIndex.Item("Level_Desc").ItemNo, sItem)
            If lErr Then Err.Raise(lErr)
            lWmax = FieldCount(sItem, Chr(16))
            For wCount = 0 To lWmax - 1
                szString = fieldx(sItem, wCount + 1, Chr(16))
                PIF.SetParam(17, wCount, 1, szString)
            Next wCount

            '-------------------------------------------------------------------- Door Desc.
            lErr = ReadItemString(TOCIndex.Item("Door_Desc").ItemNo, sItem)
            If lErr Then Err.Raise(lErr)
            lWmax = FieldCount(sItem, Chr(16))
            For wCount = 0 To lWmax - 1
                szString = fieldx(sItem, wCount + 1, Chr(16))
                PIF.SetParam(18, wCount, 1, szString)
            Next wCount
        End If

ProcExit:
        On Error Resume Next


        Exit Sub

ProcError:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "Import8112()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume ProcExit
    End Sub

    ''' <summary>
    ''' Names for types 1 to 6, with fields separated by ";". Errors are logged and cleared, not
    ''' returned.
    ''' </summary>
    Private Sub Import9412(ByRef PIF As NET_RpsTLB.IPifDef)

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim sItem As String
        Dim wCount As Short
        Dim lWmax As Short
        Dim szString As Object

        '------------------------------------------------------------------ Area Names.


        lErr = ReadItemString(TOCIndex.Item("Area_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            ' Area names use column 1 of parameter 30 and door names use column 3, so both lists
            ' share the same index.
            PIF.SetParam(30, wCount, 1, szString)
        Next wCount


        '-------------------------------------------------------PART Index Names.


        ' ACCOUNT ZONE-ONLY
        lErr = ReadItemString(TOCIndex.Item("PtIndex_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            ' PART index names start at index 1, and the other lists start at 0.
            PIF.SetParam(33, wCount + 1, 1, szString)
        Next wCount

        '------------------------------------------------------------- Printer Names.

        lErr = ReadItemString(TOCIndex.Item("PrinterNames").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        ' Printer indexes begin at 8, so field 1 goes to index 8 and field 2 to index 9.
        For wCount = 8 To lWmax + 7
            szString = fieldx(sItem, wCount - 7, ";")
            PIF.SetParam(31, wCount, 1, szString)
        Next wCount

        '------------------------------------------------------------- Sked. Names.
        lErr = ReadItemString(TOCIndex.Item("Sked_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            PIF.SetParam(32, wCount, 1, szString)
        Next wCount

        '-------------------------------------------------------------Door Names.

        lErr = ReadItemString(TOCIndex.Item("Door_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, ";")
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, ";")
            PIF.SetParam(30, wCount, 3, szString)
        Next wCount

ProcExit:
        On Error Resume Next


        Exit Sub

ProcError:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "Import9412()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume ProcExit
    End Sub

    ''' <summary>
    ''' Names for types 17 and 18, with fields separated by DLE (16) and written to different
    ''' parameter numbers than in Import9412. Errors are logged and cleared, not returned.
    ''' </summary>
    Private Sub ImportB1(ByRef PIF As NET_RpsTLB.IPifDef)

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim sItem As String
        Dim wCount As Short
        Dim lWmax As Short
        Dim szString As Object

        '------------------------------------------------------------------ Area Names.
        lErr = ReadItemString(TOCIndex.Item("Area_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(17, wCount, 1, szString)
        Next wCount

        '-------------------------------------------------------PART Index Names.
        lErr = ReadItemString(TOCIndex.Item("PtIndex_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(19, wCount + 1, 1, szString)
        Next wCount

        '------------------------------------------------------------- Printer Names.
        lErr = ReadItemString(TOCIndex.Item("Printer_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        ' Indexes begin at 8, and each index takes the field one past it, so fields 9 onward are
        ' copied and fields 1 to 8 are not read.
        For wCount = 8 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(18, wCount, 1, szString)
        Next wCount

        '------------------------------------------------------------- Sked. Names.
        lErr = ReadItemString(TOCIndex.Item("Sked_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(24, wCount, 1, szString)
        Next wCount

        '------------------------------------------------------------- User Names.
        lErr = ReadItemString(TOCIndex.Item("User_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(27, wCount, 1, szString)
        Next wCount

        '------------------------------------------------------------- Relay Names.
        lErr = ReadItemString(TOCIndex.Item("Relay_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        lWmax = FieldCount(sItem, Chr(16))
        For wCount = 0 To lWmax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            PIF.SetParam(25, wCount, 1, szString)
        Next wCount
ProcExit:
        On Error Resume Next


        Exit Sub

ProcError:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportB1()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume ProcExit
    End Sub
    ' ############# UNSUPPORTED PANELS GO HERE.  ################

    '=========================================================================
    Private Function ImportRefOnly(ByRef rsPN As DAO.Recordset, ByRef PIF As NET_RpsTLB.IPifDef, ByRef pbar As System.Windows.Forms.ProgressBar, ByVal lPanelType As Integer, ByVal szPanelGUID As String) As Integer
        '---------------------------------------------------------------------------------------
        ' nProcedure  : ImportRefOnly
        ' Descrip     : This will read the data files, and attempt to put the data into
        '             : this access data file.
        ' Inputs      :
        ' Outputs     :
        ' Returns     :
        '

        Dim lErr As Integer

        ' Turns zone and point texts into type 1 notes and account texts into type 2 notes for
        ' szPanelGUID, and sets the matching PIF texts. Every note is added as a new row.
        On Error GoTo ProcError

        Dim vErrData As Object
        Dim szString As Object
        Dim sNoteText As String
        Dim lZone As Short
        Dim lZoneIdx As Short
        Dim sItem As String
        Dim wMax As Short
        Dim wCount As Short

        ' We are only concerned with zones if the panel is a PowerSeries.
        Dim bIsPowerSeries As Boolean
        ' Types 9, 14 and 15 are capped at 144 zone texts; 11, 12 and 16 are capped at 8.
        bIsPowerSeries = (lPanelType = ePanelType.pnl8112G2) Or (lPanelType = ePanelType.pnl8112G1) Or (lPanelType = ePanelType.pnl8112G)

        Select Case lPanelType
            ' Reference Only PANEL TYPES go here ( ADVANCED )
            Case ePanelType.pnl8112G2, ePanelType.pnl8112E1, ePanelType.pnl8112E, ePanelType.pnl8112G, ePanelType.pnl8112G1, ePanelType.pnl8112A
                ' A missing item does not abort. Read errors are ignored here, and the loop runs
                ' over whatever was read.
                On Error Resume Next
                lErr = ReadItemString(TOCIndex.Item("Zone_Notes").ItemNo, sItem)
                If lErr Then Err.Raise(lErr)
                ' Notes delimeted by 0x10
                wMax = FieldCount(sItem, Chr(16))
                On Error GoTo ProcError

                If bIsPowerSeries Then  ' 8112
                    If wMax > 144 Then wMax = 144
                Else
                    If wMax > 8 Then wMax = 8
                End If

                For wCount = 0 To wMax - 1
                    szString = fieldx(sItem, wCount + 1, Chr(16))
                    If szString <> "" Then
                        If bIsPowerSeries Then
                            ' There are 18 texts per zone. Index 0 of a group is the zone's own
                            ' header, and 1 to 17 are its sub-entries. Example: wCount 18 gives
                            ' zone 2's header, wCount 19 gives label "200" and wCount 20 gives
                            ' "201". 144 is 8 zones of 18.
                            lZone = wCount \ 18 + 1
                            lZoneIdx = wCount Mod 18
                            If lZoneIdx = 0 Then
                                sNoteText = GetMultiString(397)
                                sNoteText = ReplaceVariable(sNoteText, "ZONE", lZone)
                            Else
                                sNoteText = GetMultiString(398)
                                sNoteText = ReplaceVariable(sNoteText, "ZONE", lZone & VB6.Format(lZoneIdx - 1, "00"))
                            End If
                        Else
                            lZone = wCount + 1
                            sNoteText = GetMultiString(398)
                            sNoteText = ReplaceVariable(sNoteText, "ZONE", lZone)
                        End If

                        ' The full text goes to the notes table; only the PIF copy is shortened
                        ' below.
                        AddNote(rsPN, szPanelGUID, eNoteTypeID.ntidZONE_PT_NOTES, sNoteText, szString)
                        ' If More than 64 characters, shorten it in the item to prevent paramstring errors.
                        If Len(szString) > 64 Then
                            ' 61 characters plus "..." makes exactly 64.
                            szString = Mid(szString, 1, 61) & "..."
                        End If


                        PIF.SetParam(11, wCount, 1, szString)
                    End If
                Next wCount

            Case ePanelType.pnl9112B1, ePanelType.pnl7212B1
                On Error Resume Next
                lErr = ReadItemString(TOCIndex.Item("Point_Notes").ItemNo, sItem)
                If lErr Then Err.Raise(lErr)
                ' Notes delimeted by 0x10
                wMax = FieldCount(sItem, Chr(16))

                If lPanelType = ePanelType.pnl9112B1 Then   ' B1 can have 136
                    If wMax > 136 Then wMax = 136
                Else    ' B2 can have 48
                    If wMax > 48 Then wMax = 48
                End If
                On Error GoTo ProcError
                ' These loops are 1-based, so field wCount goes to PIF index wCount - 1, and the
                ' note number shown is wCount.
                For wCount = 1 To wMax
                    szString = fieldx(sItem, wCount, Chr(16))
                    If szString <> "" Then
                        sNoteText = GetMultiString(399)
                        sNoteText = ReplaceVariable(sNoteText, "NOTE", wCount)
                        AddNote(rsPN, szPanelGUID, eNoteTypeID.ntidZONE_PT_NOTES, sNoteText, szString)

                        ' Always record data as point type = close.
                        PIF.SetParam(35, wCount - 1, 1, 1)
                    End If
                Next wCount
            Case ePanelType.pnl2212, ePanelType.pnl2112, ePanelType.pnl2012
                On Error Resume Next
                lErr = ReadItemString(TOCIndex.Item("Point_Notes").ItemNo, sItem)
                If lErr Then Err.Raise(lErr)
                wMax = FieldCount(sItem, Chr(16))
                ' Mk IV P Part only supports up to 24.   ADP advanced only supports 8, convention is 6.
                If lPanelType = ePanelType.pnl2212 Then
                    If wMax > 24 Then wMax = 24
                ElseIf lPanelType = ePanelType.pnl2112 Then
                    If wMax > 8 Then wMax = 8
                Else
                    If wMax > 6 Then wMax = 6
                End If
                On Error GoTo ProcError

                For wCount = 1 To wMax
                    szString = fieldx(sItem, wCount, Chr(16))

                    If szString <> "" Then
                        sNoteText = GetMultiString(400)
                        sNoteText = ReplaceVariable(sNoteText, "POINT", wCount)
                        AddNote(rsPN, szPanelGUID, eNoteTypeID.ntidZONE_PT_NOTES, sNoteText, szString)
                        If Len(szString) > 64 Then szString = Mid(szString, 1, 61) & "..."
                        ' Type 22 keeps point texts in parameter 17, and the other types keep them
                        ' in 25.
                        If lPanelType = ePanelType.pnl2112 Then
                            PIF.SetParam(17, wCount - 1, 1, szString)
                        Else
                            PIF.SetParam(25, wCount - 1, 1, szString)
                        End If
                    End If
                Next wCount
        End Select
        '-------------------------------------------------------------------- Acct Notes.
        ' Acct notes are NOT user notes.
        On Error Resume Next
        lErr = ReadItemString(TOCIndex.Item("Acct_Notes").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)
        wMax = FieldCount(sItem, Chr(16))
        On Error GoTo ProcError

        ' Empty account texts are skipped. Each non-empty one becomes its own type 2 note with
        ' header text 401.
        For wCount = 0 To wMax - 1
            szString = fieldx(sItem, wCount + 1, Chr(16))
            If szString <> "" Then
                AddNote(rsPN, szPanelGUID, eNoteTypeID.ntidACCOUNT_NOTES, GetMultiString(401), szString)
            End If
        Next wCount
        ' The PIF is saved to the file it was loaded from, through its Datfile property.
        PIF.SavePIF(PIF.Datfile)
        ImportRefOnly = 0

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        ImportRefOnly = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportRefOnly()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function


    '---------------------------------------------------------------------------------------
    ' nFunction   : ImportCurrent
    ' Descrip     : This function imports the data file into the target database.
    '             : I assume that the ImportFile call follows OpenDB() and OpenDataFile().
    ' Inputs      :
    ' Outputs     :
    ' Returns     :
    '
    Private Function ImportCurrent(ByRef rsPanel As DAO.Recordset, ByRef rsPA As DAO.Recordset, ByRef rsPN As DAO.Recordset, ByRef pbar As System.Windows.Forms.ProgressBar, Optional ByRef DoTemplates As Boolean = False, Optional ByRef db As DAO.Database = Nothing) As Integer

        '---------------------------------------------------------------------------------------
        ' nProcedure  : ImportCurrent
        ' Descrip     : This will scan each record in the data file.  It will use data from
        '             : the PNL record to reference the PIF records, PanelNoteRecords and
        '             : User-Code acct. records.  It will translate and import the data.
        ' Inputs      :
        ' Outputs     :
        ' Returns     :
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        ' lcValid maps the old panel identifier to the new panel GUID. The other two collections
        ' hold the TOC positions of account and note items, which are processed after all panels
        ' exist.
        Dim lcValid As New Collection
        Dim lcAccountItems As New Collection
        Dim lcNoteItems As New Collection

        Dim sData As String
        Dim sPanelKey As String
        Dim sItemKey As String
        Dim lDataIdx As Short
        Dim iKey As Short
        Dim sItem As String
        Dim szNewPanelGUID As String

        ' First determine 'categories' of data to be imported:
        '   PANELS          - panel records, imported right away.
        '   PANEL-ACCOUNT   - account data belonging to an imported panel.
        '   PANEL-NOTES     - notes belonging to an imported panel.
        '---------------------------------------------------------------------------------
        For iKey = 1 To TOCIndex.Count
            ' Extract the key from the TOCIndex.
            sPanelKey = fieldx(TOCIndex.Item(iKey).Key, 1, ";")
            ' Keys have the form "DATABASE;<category>;<old panel id>". Only the "DATABASE" prefix
            ' is handled, and other keys are passed over without moving the bar.
            Select Case sPanelKey
                Case "DATABASE"
                    ' Extract the next level down.
                    sItemKey = fieldx(TOCIndex.Item(iKey).Key, 2, ";")

                    Select Case sItemKey
                        Case "PANELS"   ' PANEL !!!
                            sData = fieldx(TOCIndex.Item(iKey).Key, 3, ";")
                            ' Panels are stored as soon as they are met, so their new GUIDs are
                            ' known before any account or note item is read, whatever order the
                            ' TOC has.
                            lErr = ImportPanel(rsPanel, iKey, sData, szNewPanelGUID, DoTemplates, db)
                            If lErr Then Err.Raise(lErr)
                            ' An empty GUID means the panel was skipped or not imported; its
                            ' account and note items then find no entry below and are dropped. A
                            ' second panel with the same old identifier raises a duplicate-key
                            ' error and ends the import.
                            If szNewPanelGUID <> "" Then lcValid.Add(szNewPanelGUID, sData)
                            ' Setting Value above Maximum throws, so each step is guarded, and the
                            ' bar stops at full instead of failing.
                            If pbar.Value + 1 <= pbar.Maximum Then
                                pbar.Value = pbar.Value + 1
                            End If
                            ' DoEvents lets the form repaint between items during a long import.
                            System.Windows.Forms.Application.DoEvents()

                        Case "PANEL-ACCOUNT"
                            lcAccountItems.Add(iKey)
                        Case "PANEL-NOTES"  ' Notes.
                            lcNoteItems.Add(iKey)
                        Case Else
                            ' Process of elimination.
                            If pbar.Value + 1 <= pbar.Maximum Then
                                pbar.Value = pbar.Value + 1
                            End If
                            System.Windows.Forms.Application.DoEvents()
                    End Select
            End Select
        Next iKey

        '---------------------------------------------------------------------------------
        ' Note that at this point, only the panels have been imported, the rest of the
        ' data has only been identified.
        '

        Dim lPanelIDIdx As Short

        ' Process the account data next.  It is only imported for panels that were imported.
        For lPanelIDIdx = 1 To lcAccountItems.Count
            lDataIdx = lcAccountItems.Item(lPanelIDIdx)
            ' With ";" as the import delimiter, the old panel identifier is the first field of the
            ' account item. Otherwise it is the third part of the TOC key.
            If IMPORT_FIELD_DELIMITER = ";" Then
                lErr = ReadItemString(lDataIdx, sItem)
                If lErr Then Err.Raise(lErr)
                sData = fieldx(sItem, 1, IMPORT_FIELD_DELIMITER)
            Else
                sData = fieldx(TOCIndex.Item(lDataIdx).Key, 3, ";")
            End If

            On Error Resume Next
            ' Looking up a missing key raises an error. Under Resume Next that error number stands
            ' for "panel not imported", and the item is passed over.
            szNewPanelGUID = lcValid.Item(sData)
            lErr = Err.Number
            On Error GoTo ProcError
            If lErr = 0 Then
                lErr = StuffRecord(rsPA, lDataIdx, szNewPanelGUID)
                If lErr Then Err.Raise(lErr)
            End If

            If pbar.Value + 1 <= pbar.Maximum Then
                pbar.Value = pbar.Value + 1
            End If
            System.Windows.Forms.Application.DoEvents()
        Next lPanelIDIdx

        '--------------------------------------------------
        ' Process the notes section.
        For lPanelIDIdx = 1 To lcNoteItems.Count
            lDataIdx = lcNoteItems.Item(lPanelIDIdx)
            sData = fieldx(TOCIndex.Item(lDataIdx).Key, 3, ";")
            ' The 'ValidCollection' is keyed by the old panel identifier.
            On Error Resume Next
            szNewPanelGUID = lcValid.Item(sData)
            lErr = Err.Number
            On Error GoTo ProcError
            If lErr = 0 Then
                lErr = ImportNotes(rsPN, lDataIdx, szNewPanelGUID)
                ' Any note import failure is reported under one fixed code.
                If lErr Then Err.Raise(-2147220303)
            End If
            If pbar.Value + 1 <= pbar.Maximum Then
                pbar.Value = pbar.Value + 1
            End If
            System.Windows.Forms.Application.DoEvents()
        Next lPanelIDIdx
        ImportCurrent = 0

ProcExit:
        On Error Resume Next
        ' Exit gracefully.
        lcValid = Nothing
        lcAccountItems = Nothing
        lcNoteItems = Nothing

        Exit Function


ProcError:
        ImportCurrent = Err.Number

        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportCurrent()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    Private Function CloseDataFile() As Integer
        '---------------------------------------------------------------------------------------
        ' nProcedure  : CloseDataFile
        ' Descrip     : This will close the data file.
        ' Inputs      :
        ' Outputs     :
        ' Returns     : Error
        '
        On Error GoTo ProcError

        Dim vErrData As Object

        CloseDataFile = 0

        FileClose(miFileNum)

        ' The flag is cleared only after a successful close; a failed close leaves it set.
        mbDataFileOpened = False

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        CloseDataFile = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "CloseDataFile()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    Private Function GetNewPanelName(ByRef sDupPanelName As String, ByVal Category As String, Optional ByRef bAllowDuplicate As Boolean = False) As eFileActions
        '---------------------------------------------------------------------------------------
        ' nFunction   : GetNewPanelName
        ' Descrip     : This will pop the custom input form to prompt for a viable
        '             : file name
        ' Inputs      : sDupPanelName, the suggested (currently duplicated) name of the file.
        '             : Category, category, determines whether or not to check for duplicate
        '             : template names or panel names.
        '             : bAllowDuplicate determines if we will allow duplicate panel names.
        ' Outputs     : sDupPanelName (vetted)
        ' Returns     : Action - as per eFileActions type.
        '
        On Error GoTo ProcError

        Dim vErrData As Object
        Dim lAction As Object
        Dim lForm As frmCustInput
        Dim bDuplicate As Boolean
        Dim lErr As Integer


        GetNewPanelName = eFileActions.FILE_NOACTION

        If lAction = eFileActions.FILE_SKIPALL Then
            GetNewPanelName = eFileActions.FILE_SKIP
            GoTo ProcExit
        End If
        ' The dialog repeats until a non-empty name is given that is not flagged as a duplicate.
        ' Cancel and skip leave at once.
        Do
            bDuplicate = False
            lForm = New frmCustInput
            lAction = lForm.GetFileName(sDupPanelName, Category)
            ' Skip-all is reduced to skip, so callers see only skip, cancel, overwrite or a new
            ' name.
            If lAction = eFileActions.FILE_SKIPALL Then lAction = eFileActions.FILE_SKIP

            If lAction = eFileActions.FILE_CANCEL Or lAction = eFileActions.FILE_SKIP Then Exit Do
            If sDupPanelName <> "" Then
                ' Overwrite accepts the typed name without a duplicate check.
                If Not lAction = eFileActions.FILE_OVERWRITE Then
                    If Not bAllowDuplicate Then
                        If Category = "U" Then
                            lErr = ChkForDuplicatePnlNames(sDupPanelName)
                        Else
                            lErr = ChkForDuplicateTempNames(sDupPanelName)
                        End If
                        '------------------------------------------------------lErr is non-zero for a duplicate
                        bDuplicate = (lErr <> 0)
                    End If
                End If
            End If
        Loop Until (Len(sDupPanelName) > 0 And Not bDuplicate)
        GetNewPanelName = lAction


ProcExit:
        On Error Resume Next
        lForm.Close()
        lForm = Nothing

        Exit Function


ProcError:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "GetNewPanelName()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    ''' <summary>
    ''' Writes the single "PIF" item to gPIFDataDir plus FileName, preceded by the two-byte Short
    ''' iPIFHeader unless the product ID is one of those listed. An existing file is never replaced;
    ''' 58 is returned instead.
    ''' </summary>
    Private Function ImportPIFRAM3(ByRef FileName As String) As Integer
        '---------------------------------------------------------------------------------------
        ' nFunction   : ImportPIFRam3
        ' Descrip     : BRUTE import of a PIF file.  This ASSUMES that there is ONE PIF
        '             : item in the data file.
        '
        ' Inputs      : FileName: name of the PIF data file in the PIF data directory.
        '             :
        ' Outputs     :
        ' Returns     : 0 or error (58 if the file already exists)
        '
        '=========================================================================

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim sPIFFullName As String
        Dim iFileNum As Short
        Dim ProductID As String
        Dim iPIFHeader As Short
        Dim baData() As Byte

        sPIFFullName = gPIFDataDir & "\" & FileName
        ' Only write the file if it does not exist yet.
        If Dir(sPIFFullName) = "" Then
            lErr = ReadItemBA(TOCIndex.Item("PIF").ItemNo, baData)
            If lErr Then Err.Raise(lErr)
            lErr = ReadItemString(TOCIndex.Item("ProductID").ItemNo, ProductID)
            If lErr Then Err.Raise(lErr)
            iFileNum = FreeFile()
            FileOpen(iFileNum, sPIFFullName, OpenMode.Binary, OpenAccess.Write)
            '-------------------------------------------------------------------
            ' These panels are exceptions to the rule and get no leading header.
            If Not Val(ProductID) = 112 And Not Val(ProductID) = 145 And Not Val(ProductID) = 147 And Not Val(ProductID) = 22 And Not Val(ProductID) = 21 And Not Val(ProductID) = 20 Then
                FilePut(iFileNum, iPIFHeader)
            End If
            FilePut(iFileNum, baData)
            FileClose(iFileNum)
        Else
            ' The file already exists.
            Err.Raise(58)
        End If
        ImportPIFRAM3 = 0

ProcExit:
        On Error Resume Next
        If iFileNum Then FileClose(iFileNum)

        Exit Function


ProcError:
        ImportPIFRAM3 = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportPIFRam3()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    ''' <summary>
    ''' Names for types 21 to 23. User names go to parameter 22 for types 21 and 23, and to 14 for
    ''' type 22. Point names are copied only for type 22. Errors are logged and cleared, not
    ''' returned.
    ''' </summary>
    Private Sub Import2000(ByRef PIF As NET_RpsTLB.IPifDef, ByVal lPanelType As Integer)
        '
        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim sItem As String
        Dim wCount As Short
        Dim wMax As Short
        Dim vData As Object

        '------------------------------------------------------------------ Users

        lErr = ReadItemString(TOCIndex.Item("User_Names").ItemNo, sItem)
        If lErr Then Err.Raise(lErr)


        wMax = FieldCount(sItem, Chr(16))

        Select Case lPanelType
            Case ePanelType.pnl2212, ePanelType.pnl2012     ' P - Part only has 32 names.
                For wCount = 0 To wMax - 1
                    vData = fieldx(sItem, wCount + 1, Chr(16))
                    PIF.SetParam(22, wCount, 1, vData)
                Next wCount
            Case ePanelType.pnl2112 ' ADP
                For wCount = 0 To wMax - 1
                    vData = fieldx(sItem, wCount + 1, Chr(16))
                    PIF.SetParam(14, wCount, 1, vData)
                Next wCount
        End Select
        If lPanelType = ePanelType.pnl2112 Then
            '--------------------------------------------------------------------- Point Names
            lErr = ReadItemString(TOCIndex.Item("Point_Text").ItemNo, sItem)
            If lErr Then Err.Raise(lErr)
            wMax = FieldCount(sItem, Chr(16))
            For wCount = 0 To wMax - 1
                vData = fieldx(sItem, wCount + 1, Chr(16))
                PIF.SetParam(13, wCount, 1, vData)
            Next wCount
        End If
ProcExit:
        On Error Resume Next


        Exit Sub

ProcError:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "Import2000()", , , , , 10)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume ProcExit
    End Sub
    '=========================================================================
    Private Function AddNote(ByRef rs As DAO.Recordset, ByVal PanelGUID As String, ByVal NoteID As Short, ByVal Header As String, ByVal Memo As Object) As Integer
        '-------------------------------------------------------------------------------------
        ' nFunction   : AddNote
        ' Descrip     : This will add a Note of type NoteID to the open recordset rs.
        '             : It will set the fields, append the row, and update the recordset.
        '             : Determining WHAT line in the recordset is current is up to the
        '             : caller.  An error is returned if something went wrong.
        ' nPrecondition:
        '
        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim iPos1 As Integer
        Dim iPos2 As Integer
        Dim szMemo As String

        AddNote = 0

        ' Bare LFs become CRLFs, as in ImportSystemNote. Memo is converted to String first, so it
        ' must hold text or a value that converts.
        szMemo = Memo
        iPos1 = 1
        iPos2 = InStr(iPos1, szMemo, vbLf)
        Do While iPos2
            If iPos2 > 1 Then
                If Mid(szMemo, iPos2 - 1, 1) <> vbCr Then szMemo = Left(szMemo, iPos2 - 1) & vbCrLf & Right(szMemo, Len(szMemo) - iPos2)
            Else
                szMemo = vbCrLf & Right(szMemo, Len(szMemo) - iPos2)
            End If
            iPos1 = iPos2 + 1
            iPos2 = InStr(iPos1, szMemo, vbLf)
        Loop

        ' Every call adds a new row and never changes an existing note.
        lErr = gDbObj.AddNewDsWise(rs, 2, "")
        If lErr Then Err.Raise(lErr)

        rs.Fields("PanelGUID").Value = PanelGUID
        rs.Fields("NoteTypeID").Value = NoteID
        rs.Fields("NoteHeader").Value = "" & Header
        rs.Fields("Memo").Value = "" & szMemo
        lErr = gDbObj.UpdateDsWise(rs, 2, "")
        If lErr Then Err.Raise(-2147218901)

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        AddNote = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "AddNote()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function


    '=========================================================================
    Private Function ImportPanel(ByRef rs As DAO.Recordset, ByVal iItemNo As Short, ByVal szOldPanelGUID As String, ByRef szNewPanelGUID As String, Optional ByRef DoTemplates As Boolean = False, Optional ByRef db As DAO.Database = Nothing) As Integer

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim iPanels As Object
        Dim iSkips As Object
        Dim iImports As Object
        Dim sTempPIFPanelDefDataName As String
        Dim sItem As String
        Dim szCategory As String

        szNewPanelGUID = ""

        lErr = ReadItemString(iItemNo, sItem)
        If lErr Then Err.Raise(lErr)

        ' Field 23 of the panel item holds the category. In the test below And binds tighter than
        ' Or, so "U" panels always import and "T" panels only when DoTemplates is set. Other
        ' categories are passed over and return 0 with an empty GUID.
        szCategory = fieldx(sItem, 23, IMPORT_FIELD_DELIMITER)
        ' Only IMPORT if it is a User or template, and only templates if the user
        ' desires it.
        If szCategory = "U" Or szCategory = "T" And DoTemplates Then

            ' The PIF file is written first so that its new name can be stored in the panel row.
            lErr = ImportPIF(szOldPanelGUID, sTempPIFPanelDefDataName)
            If lErr Then Err.Raise(-2147220304)

            lErr = StuffRecord(rs, iItemNo, szNewPanelGUID, szCategory, sTempPIFPanelDefDataName, db, eStuffRecordTypes.esrPANEL)
            ' If the row was not stored, the PIF file just written is deleted, so no file is left
            ' without a panel.
            If lErr Then
                On Error Resume Next
                Kill(gPIFDataDir & "\" & sTempPIFPanelDefDataName)
                On Error GoTo ProcError
            End If
            Select Case lErr
                ' Cancel is turned into a different code, which ImportCurrent raises, ending the
                ' whole import. Skip and the invalid-type code return 0, so the scan goes on with
                ' the next item.
                Case -2147220301
                    Err.Raise(-2147220296)
                Case -2147220295
                    iSkips += 1
                Case -2147220293
                    iImports += 1
                Case 0
                    iPanels += 1

                Case Else
                    Err.Raise(-2147220304)
            End Select

        End If
        ImportPanel = 0


ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        ImportPanel = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportPanel()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function

    '=========================================================================
    Private Function StuffRecord(ByRef rs As DAO.Recordset, ByVal iTOCIndex As Short, Optional ByRef szNewPanelGUID As String = "", Optional ByRef szCategory As String = "", Optional ByRef szNewPIFFileName As String = "", Optional ByRef db As DAO.Database = Nothing, Optional ByRef RecordType As eStuffRecordTypes = eStuffRecordTypes.esrNOTSPECIFIC) As Integer
        '---------------------------------------------------------------------------------------
        ' nFunction   : StuffRecord
        ' Descrip     : This routine will de-frizzle a record and populate it into a db.
        '             : Lots of args so we can stuff any kind of record.
        '             : It will only check for duplicate panel names.
        ' Inputs      : rs, recordset, iTOCIndex, the TOC index of the ENTITY being created
        '             : modified
        '             : (optional) sz..., args that may or may not be needed for constructing
        '             : of your particular table.
        ' Outputs     :
        ' Returns     :
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim sItem As String
        Dim iPnlTypeID As Integer
        Dim szNewField As String
        Dim szTemp As String
        Dim lLenLimit As Short
        Dim vInfo As Object
        Dim i As Short
        Dim sNameField As String
        Dim lAction As eFileActions
        ' Extract a PANEL Record
        lAction = eFileActions.FILE_NOACTION

        lErr = ReadItemString(iTOCIndex, sItem)


        If lErr Then Err.Raise(lErr)
        If RecordType = eStuffRecordTypes.esrPANEL Then


            '   We'll trust that no one has pulled anything inside the .DAT file
            '   It'll blow up if the datafile is compromised.
            iPnlTypeID = fieldx(sItem, 2, IMPORT_FIELD_DELIMITER)

            ' Field 2 of a panel item is its panel type ID. It is checked against PanelTypes in db
            ' before any row is added.
            lErr = IsValidPanelTypeID((iPnlTypeID), db)

            ' Nothing compares as 0 for an Integer, so any non-zero result, including a lookup
            ' error, marks the type as invalid.
            If lErr <> Nothing Then
                Err.Raise(-2147220293)
            End If

            '----------------------------------------------------------- STEP

            For i = 0 To rs.Fields.Count - 1
                ' The name is taken from the item field at the same position as the "Name" column,
                ' following the same column-order rule as the copy loop.
                If rs.Fields(i).Name = "Name" Then
                    sNameField = fieldx(sItem, i + 1, IMPORT_FIELD_DELIMITER)
                    Exit For
                End If
            Next i
            ' Check here.
            If szCategory = "U" Then
                lErr = ChkForDuplicatePnlNames(sNameField)
            ElseIf szCategory = "T" Then
                lErr = ChkForDuplicateTempNames(sNameField)
            End If
            ' Either duplicate code opens the rename dialog. For "U" duplicates are allowed there,
            ' so only template names are checked again.
            If lErr = -2147218200 Or lErr = -2147218199 Then

                lAction = GetNewPanelName(sNameField, szCategory, szCategory = "U")
                If lAction = eFileActions.FILE_CANCEL Then
                    Err.Raise(-2147220301)
                ElseIf lAction = eFileActions.FILE_SKIP Then
                    Err.Raise(-2147220295)
                End If
            ElseIf lErr <> 0 Then
                Err.Raise(-2147220304)
            End If
        End If     ' PANEL


        '-------------------------------------------------------- STEP
        '-----------------------------Add a new record
        lErr = gDbObj.AddNewDsWise(rs, 2, "")
        If lErr Then Err.Raise(lErr)
        ' Table field i is filled from item field i + 1, so the column order of the target table
        ' must match the field order written into the data file. Adding, removing or reordering a
        ' column shifts every later value.
        For i = 0 To rs.Fields.Count - 1
            If RecordType = eStuffRecordTypes.esrPANEL Then
                Select Case rs.Fields(i).Name
                    Case "Name"
                        szNewField = sNameField
                    Case "Locked"
                        szNewField = CStr(-1)
                    Case "GUID"
                        ' A fresh GUID is made when the GUID column is reached and handed back
                        ' through szNewPanelGUID. The caller records it against the old
                        ' identifier.
                        lErr = GetGUID(szNewPanelGUID)
                        If lErr Then Err.Raise(lErr)
                        szNewField = szNewPanelGUID
                    Case "PanelID"
                        szNewField = CStr(-1)
                    Case "PIFDataFile"
                        szNewField = szNewPIFFileName
                    Case "UnattendedStatus"
                        ' Element 8 of the array from RequestInfo for this panel type chooses
                        ' automatic or disabled. If the lookup fails, the status is disabled.
                        lErr = RequestInfo(iPnlTypeID, vInfo)
                        If (lErr <> 0) OrElse Not vInfo(8) Then
                            szNewField = CStr(eUnattendedStatusSpecial.USS_DISABLED)
                        Else
                            szNewField = CStr(eUnattendedStatusSpecial.USS_AUTOMATIC)
                        End If
                    Case Else
                        ' Panel type specific case goes here.  Get it from
                        ' the imported panel data.
                        szNewField = fieldx(sItem, i + 1, IMPORT_FIELD_DELIMITER)
                End Select
            Else   'IF NOT PANEL
                Select Case rs.Fields(i).Name
                    Case "PanelID"
                        szNewField = CStr(-1)
                    ' Non-panel rows are attached to the new panel through the GUID passed in, and
                    ' PanelID is set to -1 as it is for panels.
                    Case "PanelGUID"
                        szNewField = szNewPanelGUID
                    Case Else
                        szNewField = fieldx(sItem, i + 1, IMPORT_FIELD_DELIMITER)
                End Select
            End If

            If szNewField <> GetMultiString(383) Then    ' (<Default Unassigned>)
                ' numbers must be cast to their type.

                Select Case rs.Fields(i).Type
                    Case DAO.DataTypeEnum.dbDate
                        ' An empty date becomes Null instead of being assigned as empty text.
                        If szNewField = "" Then
                            rs.Fields(i).Value = DBNull.Value
                        Else
                            rs.Fields(i).Value = szNewField
                        End If
                    Case DAO.DataTypeEnum.dbByte
                        rs.Fields(i).Value = CByte(szNewField)
                    Case DAO.DataTypeEnum.dbBoolean
                        rs.Fields(i).Value = CBool(szNewField)
                    Case DAO.DataTypeEnum.dbLong
                        ' Text that is not numeric leaves Long and Integer columns as they were
                        ' after AddNew.
                        If IsNumeric(szNewField) Then rs.Fields(i).Value = CInt(szNewField)
                    Case DAO.DataTypeEnum.dbInteger
                        If IsNumeric(szNewField) Then rs.Fields(i).Value = CShort(szNewField)
                    Case Else
                        rs.Fields(i).Value = szNewField
                End Select
            End If
        Next i

        lErr = gDbObj.UpdateDsWise(rs, 2, "")
        If lErr Then Err.Raise(-2147218901)
        StuffRecord = 0


ProcExit:
        On Error Resume Next

        Exit Function

ProcError:
        lErr = Err.Number
        StuffRecord = lErr
        Select Case Err.Number
            Case 32755
                ' User cancelled, quit everything now.
            Case 3421
                Select Case rs.Fields(i).Type
                    Case DAO.DataTypeEnum.dbDate
                        szNewField = Now
                    Case DAO.DataTypeEnum.dbByte
                        szNewField = CStr(0)
                    Case DAO.DataTypeEnum.dbBoolean
                        szNewField = CStr(True)
                    Case DAO.DataTypeEnum.dbLong
                        If IsNumeric(szNewField) Then
                            szNewField = CStr(CInt(szNewField))
                        Else
                            szNewField = CStr(0)
                        End If
                    Case DAO.DataTypeEnum.dbInteger
                        If IsNumeric(szNewField) Then
                            szNewField = CStr(CShort(szNewField))
                        Else
                            szNewField = CStr(0)
                        End If
                    Case Else
                        If IsNumeric(szNewField) Then
                            szNewField = CStr(CInt(szNewField))
                        Else
                            szNewField = CStr(0)
                        End If
                End Select
                ' Resume runs the failed assignment again with a replacement value. That value is
                ' Now for a date, 0 for a byte, True for a boolean, and for the other types the
                ' whole-number form of the text, or 0 if it is not numeric.
                Resume
            Case 9
                Resume
            Case 3163
                ' For error 3163 the value is cut to the field's declared size and the same
                ' assignment is retried, so overlong text is shortened instead of stopping the
                ' record.
                lLenLimit = rs.Fields(i).Size

                szTemp = Mid(szNewField, 1, lLenLimit)
                szNewField = Trim(szTemp)
                Resume
            Case Else
                ' Other errors are logged here and returned as the function result.
                gErrObj.Add(Str(lErr), , , , Today, TimeOfDay, , vErrData, "StuffRecord()", , , , , gWarningLevel)
                gErrObj.AddlText = ""
                gErrObj.MsgBox_Renamed()
                gErrObj.LogError()
        End Select
        Resume ProcExit
    End Function

    '---------------------------------------------------------------------------------------
    ' nFunction   : Import Notes
    ' Descrip     : This will break up the data item into notes, and stick them in the
    '             : table.
    ' Inputs      :
    ' Outputs     :
    ' Returns     :
    '
    Private Function ImportNotes(ByRef rs As DAO.Recordset, ByVal iTOCIndex As Short, ByVal szPanelGUID As String) As Integer

        Dim sItem As String
        Dim lErr As Integer


        On Error GoTo ProcError

        Dim vErrData As Object
        Dim wNoteTypeID As Short
        Dim szNoteData As String
        Dim lMax As Short
        Dim i As Short
        Dim vHeader As Object
        ImportNotes = 0

        lErr = ReadItemString(iTOCIndex, sItem)
        If lErr Then Err.Raise(lErr)
        lMax = FieldCount(sItem, Chr(16))
        ' Fields come in threes: note type, header, memo. Example: the first pass reads fields 1
        ' to 3 and the next reads fields 4 to 6.
        For i = 0 To lMax - 1 Step 3
            ' A type that is not numeric stops this item with an error.
            wNoteTypeID = CShort(fieldx(sItem, i + 1, Chr(16)))
            szNoteData = fieldx(sItem, i + 3, Chr(16))
            ' A type 1 note with an empty memo is not stored; empty notes of other types are.
            If wNoteTypeID = eNoteTypeID.ntidZONE_PT_NOTES And szNoteData = "" Then GoTo NextNote
            lErr = gDbObj.AddNewDsWise(rs, 2, "")
            If lErr Then Err.Raise(lErr)
            rs.Fields("PanelGUID").Value = szPanelGUID
            rs.Fields("NoteTypeID").Value = wNoteTypeID
            vHeader = fieldx(sItem, i + 2, Chr(16))
            rs.Fields("NoteHeader").Value = CStr(vHeader)
            rs.Fields("Memo").Value = szNoteData
            lErr = gDbObj.UpdateDsWise(rs, 2, "")
            If lErr Then Err.Raise(-2147218901)
NextNote:
        Next i


ProcExit:
        On Error Resume Next

        Exit Function


ProcError:
        ImportNotes = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportNotes()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        Resume ProcExit
    End Function
    '=========================================================================
    Private Function ReadItemBA(ByVal ItemNumber As Short, ByRef ba() As Byte) As Integer

        On Error GoTo ProcError

        Dim vErrData As Object

        Dim lLen As Integer

        If mbDataFileOpened Then
            lLen = lDataLength(ItemNumber)
            If lLen < 0 Or lLen > LOF(miFileNum) Then Err.Raise(321)
            ReDim ba(lLen - 1)
            Seek(miFileNum, CLng(TOCIndex.Item(ItemNumber).Offset))
            FileGet(miFileNum, ba)
        End If
        ReadItemBA = 0

ProcExit:
        On Error Resume Next


        Exit Function


ProcError:
        ReadItemBA = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ReadItemBA()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        Resume ProcExit
    End Function
    '=========================================================================
    Private Function ImportPIF(ByVal szPanelGUID As String, ByRef FileName As String) As Integer
        '---------------------------------------------------------------------------------------
        ' nFunction   : Import PIF
        ' Descrip     : BRUTE import of the PIF data file.
        '             : This ASSUMES that there is ONE PIF data item per panel.
        '
        ' Inputs      : szPanelGUID: the old panel identifier, used to find the PIF data.
        '             :
        ' Outputs     : FileName: the unique name of the new PIF data file.
        ' Returns     : 0 or error (58 if the file already exists)
        '=========================================================================

        Dim lErr As Integer

        On Error GoTo ProcError


        Dim vErrData As Object
        Dim szPIFFullName As String
        Dim iFileNum As Short
        Dim baData() As Byte

        Dim clsTOC As clsTOCEntry
        ' A panel's PIF data is stored under "DATABASE;PIFDATA;" plus the old panel identifier. A
        ' missing entry raises an error before any file is created.
        clsTOC = TOCIndex.Item("DATABASE;PIFDATA;" & szPanelGUID)

        ' A unique name in gPIFDataDir is chosen. The Dir check below still refuses to overwrite a
        ' file and returns 58.
        lErr = ObtainUniqueFileName(gPIFDataDir, mcDATA_FILE_EXT, FileName)
        If lErr Then Err.Raise(lErr)

        szPIFFullName = gPIFDataDir & "\" & FileName
        ' Only write the file if it does not exist yet.
        If Dir(szPIFFullName) = "" Then
            lErr = ReadItemBA(clsTOC.ItemNo, baData)
            If lErr Then Err.Raise(lErr)
            iFileNum = FreeFile()
            FileOpen(iFileNum, szPIFFullName, OpenMode.Binary, OpenAccess.Write)
            FilePut(iFileNum, baData)
            FileClose(iFileNum)
        Else
            ' The file already exists.
            Err.Raise(58)
        End If
        ImportPIF = 0

ProcExit:
        ' From here errors are ignored. The file is closed again so that an error raised while it
        ' was open does not leave it open.
        On Error Resume Next
        '
        ' Clean up code
        '
        If iFileNum Then FileClose(iFileNum)
        clsTOC = Nothing

        Exit Function


ProcError:
        ImportPIF = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "ImportPIF()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()


        Resume ProcExit
    End Function
    '=========================================================================
    ' Database related API's go here.
    '=========================================================================
    Public Function IsValidPanelTypeID(ByVal PanelType As Integer, ByRef db As DAO.Database) As Integer
        '---------------------------------------------------------------------------------------
        ' nFunction   : IsValidPanelTypeID
        ' Descrip     : This tests the viability of a panel type
        ' Inputs      : PanelType, panel type to test for.
        '             : db, the database to look in.
        ' Outputs     :
        ' Returns     : 0 if the panel type exists, else non-zero
        '

        Dim lErr As Integer

        On Error GoTo ProcError

        Dim vErrData As Object
        Dim rs As DAO.Recordset
        lErr = gDbObj.CreateDynaWise(db, rs, "SELECT PanelTypeID FROM [PanelTypes] WHERE [PanelTypeID] = " & CStr(PanelType), DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelTypes", DAO.RecordsetOptionEnum.dbReadOnly)
        If lErr Then Err.Raise(-2147218902)
        ' An empty result gives -1, and a query failure returns the error number, so any non-zero
        ' result counts as invalid.
        If rs.EOF Then
            ' Return a non-zero value.
            IsValidPanelTypeID = -1
        Else
            IsValidPanelTypeID = 0
        End If


ProcExit:
        On Error Resume Next
        rs.Close()
        rs = Nothing

        Exit Function


ProcError:
        IsValidPanelTypeID = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , vErrData, "IsValidPanelTypeID()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        Resume ProcExit
    End Function
    '=========================================================================
    Public Function ImportRemainingData(ByVal szDSFFile As String, ByVal lPanelTypeID As Integer, ByVal szPifDatFile As String, ByVal szPifDefinition As String, ByRef szNewDescrip As String, ByVal szGUID As String) As Integer

        ' Imports names and notes for an existing panel identified by szGUID. It loads the panel's
        ' PIF, copies the texts for its type, stores account numbers and adds notes. Errors are
        ' returned without being shown or logged here.
        Dim lErr As Object

        Dim PIF As NET_RpsTLB.IPifDef

        Dim sName As String
        Dim sPanelDesignator As Object
        Dim vData As Object
        Dim db As DAO.Database

        Dim rs As DAO.Recordset

        Dim pbar As System.Windows.Forms.ProgressBar

        On Error GoTo ProcError
        ' Open DSF
        lErr = OpenDataFile(szDSFFile, eFileAccessTypes.eFileRead)
        If lErr <> 0 Then Err.Raise(lErr)

        ' Create the PIF object
        PIF = CreateObject(szPifDefinition)
        ' If the file already exists ImportPIFRAM3 returns 58, and the existing file is loaded
        ' below unchanged.
        ImportPIFRAM3(szPifDatFile)

        lErr = PIF.LoadPIF(gPIFDataDir & "\" & szPifDatFile)
        If lErr <> 0 Then Err.Raise(lErr)

        ' The master receiver number, where the file holds one, names the panel in a new
        ' description.
        On Error Resume Next
        lErr = ReadItemString(TOCIndex.Item("MasterRx#").ItemNo, sPanelDesignator)
        On Error GoTo ProcError

        Select Case lPanelTypeID
            ' Import Part 1 - Basic Definition.
            Case ePanelType.pnl9412, ePanelType.pnl9112, ePanelType.pnl7412, ePanelType.pnl7212, ePanelType.pnl5800, ePanelType.pnl5900         ' MRX Series (incl. RP-1200)
                If szNewDescrip = "" Then
                    szNewDescrip = GetMultiString(395)
                End If
                ' The first 8 PART Zones must be ported to 16 zones, ignored otherwise.
                Import9412(PIF)

            Case ePanelType.pnl9112B1, ePanelType.pnl7212B1
                ' RAM 3 Only (B-1 and B-2)
                If szNewDescrip = "" Then
                    sName = GetMultiString(396)
                    sName = ReplaceVariable(sName, "MRX", sPanelDesignator)
                    szNewDescrip = sName
                End If


                ' The first 8 PART Zones must be ported to 16 zones, ignored otherwise.
                ImportB1(PIF)
            Case ePanelType.pnl8112G2, ePanelType.pnl8112E1, ePanelType.pnl8112E, ePanelType.pnl8112G, ePanelType.pnl8112G1, ePanelType.pnl8112A
                ' ADVANCED Series (8112, GCM, X-20, X-50, FSC, ACM)
                If szNewDescrip = "" Then
                    sName = GetMultiString(396)
                    sName = ReplaceVariable(sName, "MRX", sPanelDesignator)
                    szNewDescrip = sName
                End If


                Import8112(PIF, lPanelTypeID)
            Case ePanelType.pnl2212, ePanelType.pnl2112, ePanelType.pnl2012
                ' Mk IV  (Part; Point, ADP)
                If szNewDescrip = "" Then
                    sName = GetMultiString(396)
                    sName = ReplaceVariable(sName, "MRX", sPanelDesignator)
                    szNewDescrip = sName
                End If

                ' Mk IV  P1, GCM, X-20, X-50, FSC, ACM
                Import2000(PIF, lPanelTypeID)
        End Select

        ' PIF processed.  Save it.
        PIF.SavePIF(gPIFDataDir & "\" & szPifDatFile)


        Dim clsAN As Object

        clsAN = New clsAcctNumbers
        If Not PIF Is Nothing Then
            ' Parameter 100 holds the account numbers that are stored for szGUID.
            lErr = PIF.GetParam(100, 0, 1, vData)
            If lErr <> 0 Then
                Err.Raise(lErr)
            Else
                ' Store the account numbers in the table.
                lErr = clsAN.UpdateAcctNumberDatabase(szGUID, vData)
                If lErr <> 0 Then Err.Raise(lErr)

                ' Notes go through a separate database opened by OpenSecureDB for the PanelNotes
                ' table.
                lErr = OpenSecureDB("PanelNotes", db, False)
                If lErr <> 0 Then Err.Raise(lErr)

                ' Construct a recordset of panel notes.
                lErr = gDbObj.CreateDynaWise(db, rs, "PanelNotes", DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelNotes", 0)
                If lErr <> 0 Then Err.Raise(-2147218902)
                lErr = ImportRefOnly(rs, PIF, pbar, lPanelTypeID, szGUID)
                If lErr <> 0 Then Err.Raise(-2147220303)

            End If
        Else
            Err.Raise(-2147220304)
        End If


ProcExit:
        On Error Resume Next
        CloseDataFile()
        rs.Close()
        db.Close()

        Exit Function


ProcError:
        ImportRemainingData = Err.Number

        Resume ProcExit

    End Function
End Module
