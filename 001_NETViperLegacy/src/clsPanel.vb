' Holds one panel record and keeps it in step with the Panel table and its related tables, and
' uses files in gLockDir so that only one operator edits a panel at a time. Load fills the fields
' from the Panel row, then from WorkList, TimeWindows, PanelTypes, PanelHelp and PanelNotes, and
' builds the lock and unlock file names from szGUID. Load must therefore run before LockRecord.
' LockRecord(True) takes the lock by holding the lock file open, and on success it calls Load
' again. Save inserts a new row or edits the existing one, and Delete removes it. Each public
' method returns 0 on success, or an error number after logging it through gErrObj.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports NET_RpsTLB
Imports RAMV.DatFileIntegration

Friend Class clsPanel

    Private Const mcMODULE_NAME As String = "clsPanel"

    ''' <summary>
    ''' Key of the Panel row, used by every query here and in both lock file names. Save replaces it
    ''' with a new value whenever it finds no matching row.
    ''' </summary>
    Public szGUID As String
    Public lPanelTypeID As Integer
    Public sName As String
    Public sDescription As String
    Public sAlias As String
    Public sAddress As String
    Public sCity As String
    Public sState As String
    Public sZipCode As String
    Public sContact As String
    ''' <summary>
    ''' Not kept on its own: Save overwrites it with "RemoteHost,RemotePort,TimeOut", and Load
    ''' splits it back into those three fields.
    ''' </summary>
    Public sTempPasscode As String
    Public sVoicePhone As String
    Public sDataPhone As String
    Public dCreateDate As Date
    Public dLastModified As Date
    Public lTemplate As Integer
    Public sRomRev As String
    Public dLastCommunication As Date
    Public dLastReceive As Date
    Public dLastSend As Date
    Public bActive As Boolean
    ''' <summary>
    ''' Save sets it for new records to a unique .dat file in gPIFDataDir. Load then replaces it
    ''' with the path that CreateTempDat returns for this GUID.
    ''' </summary>
    Public PIFDataFileName As String
    Public ModemID As Integer
    Public sCategory As String
    Public PDName As String
    Public CommDName As String
    ''' <summary>
    ''' Save expects a bare file name here, because it prefixes gPIFDataDir to it. After a Save of a
    ''' new record it holds the full path.
    ''' </summary>
    Public PIFDEFSourceFile As String
    Public HelpFileName As String
    Public PEGFileName As String
    Public sRemoteHost As String
    Public sRemotePort As String
    Public sTimeOut As String
    Public sAcctNotes As String
    Public sTwoFishKey As String
    ''' <summary>
    ''' Defaults to eTwoFish in the constructor. Load overwrites it only when the stored value is
    ''' not null.
    ''' </summary>
    Public EncryptionType As ICommSettings.eEncryptionTypes
    Public iEncryptionKeyID As Short
    Public UnattendedStatus As eUnattendedStatus
    ''' <summary>
    ''' Load leaves this empty unless the WorkList row refers to a TimeWindows row that still
    ''' exists.
    ''' </summary>
    Public szTimeWindowGUID As String
    ''' <summary>
    ''' Taken from the first WorkList row for this panel, or 0 when there is none.
    ''' </summary>
    Public lActionMask As Integer
    Public iZoneOffset As Short

    ''' <summary>
    ''' Sets the defaults that Load keeps when a column is null.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        On Error Resume Next

        EncryptionType = ICommSettings.eEncryptionTypes.eTwoFish
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Releases both lock handles and deletes both files. Errors are ignored so that a handle that
    ''' was never opened, or a file that is already gone, does not stop the cleanup.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next

        'Make sure all lock and unlock files are removed
        FileClose(mLockFN)
        FileClose(mUnlockFN)
        Kill(gLockDir & "\" & mLockFileName)
        Kill(gLockDir & "\" & mUnlockFileName)
    End Sub


    ''' <summary>
    ''' Set from the result of every LockRecord call. A release closes and deletes the lock file
    ''' only while this is True.
    ''' </summary>
    Private mLocked As Boolean
    ''' <summary>
    ''' File number that stays open for as long as this instance holds the lock. Another instance's
    ''' attempt to open the same file fails while it is open.
    ''' </summary>
    Private mLockFN As Short
    ''' <summary>
    ''' File number of the unlock file, which is created while this operator waits for another
    ''' operator's lock.
    ''' </summary>
    Private mUnlockFN As Short
    Private mLockFileName As String
    Private mUnlockFileName As String
    ''' <summary>
    ''' Lock files are named szGUID &amp; "~" &amp; extension. For example, a GUID "ABC" gives
    ''' "ABC~.tmp" for the lock and "ABC~.cnl" for the unlock file.
    ''' </summary>
    Private Const LOCK_EXT As String = ".tmp"
    Private Const UNLOCK_EXT As String = ".cnl"
    Public iDatalockID As Short
    Public iConnectionType As Short

    Public ReadOnly Property Locked() As Boolean
        Get
            Locked = mLocked
        End Get
    End Property

    Public ReadOnly Property LockFileName() As String
        Get
            LockFileName = mLockFileName
        End Get
    End Property

    Public ReadOnly Property UnlockFileName() As String
        Get
            UnlockFileName = mUnlockFileName
        End Get
    End Property

    ''' <summary>
    ''' With bLockState True, it tries to take the lock for Operator1 and returns 0 on success, a
    ''' fixed negative code when the lock is not obtained, or Err.Number on an error. With False, it
    ''' releases a held lock and returns 0. If Operator1 is Nothing, locking fails at once.
    ''' bAccountOverride False skips all prompts when the lock is taken. lUnlockMilliseconds sets
    ''' how long to wait for the other operator, in whole seconds.
    ''' </summary>
    Public Function LockRecord(ByVal bLockState As Boolean, Optional ByRef Operator1 As clsOperator = Nothing, Optional ByRef lUnlockMilliseconds As Integer = 60000, Optional ByRef bAccountOverride As Boolean = True) As Integer

        Dim lErrNum As Integer

        Dim frmTemp As frmProgress
        ' FileGet reads exactly 38 characters from the start of the lock or unlock file, where the
        ' owner's szGUID was written.
        Dim GUIDString As New VB6.FixedLengthString(38)
        Dim BoxTxt As String
        Dim sOpName As String
        Dim LockOp As clsOperator
        Dim BoxStyle As MsgBoxStyle
        Dim Response As Integer
        Dim ProgBar As ProgressBar

        Dim bResult As Boolean

        On Error GoTo ErrorHandler

        bResult = False

        ' One pass per attempt. Every branch leaves with Exit Do, except the wait timeout, which
        ' jumps to TryAgain and runs the whole sequence again, including CleanLockDirectory and
        ' the prompt.
        Do While True
            If bLockState = True Then

                'Make sure we clean up the lock files
                CleanLockDirectory()

                'Check operator parameter
                If Operator1 Is Nothing Then Exit Do

                'Try to create a lock file
                mLockFN = FreeFile()
                ' The open error is read from Err.Number instead of going to ErrorHandler, because
                ' failing to open the file is the normal sign that someone else holds it.
                On Error Resume Next
                ' The open handle is the lock itself. OpenLockFile makes any other lock-open of this
                ' file fail while mLockFN stays open, so the handle is left open on purpose. It is
                ' released only by LockRecord(False) or by the terminate cleanup.
                OpenLockFile(mLockFN, gLockDir & "\" & mLockFileName)

                lErrNum = Err.Number

                On Error GoTo ErrorHandler

                If lErrNum = 0 Then
                    'File is now in lock mode (and I'm the one that did it)
                    FilePut(mLockFN, Operator1.szGUID)
                    bResult = True
                    Exit Do

                ElseIf bAccountOverride = True Then
                    'Account was already locked: check who locked it
                    On Error Resume Next
                    ' Reopens the same path read-only and shared, with the file number whose lock
                    ' open just failed. This works while the owner still holds the file open. If
                    ' it fails, the pass exits with no lock and no message.
                    FileOpen(mLockFN, gLockDir & "\" & mLockFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    lErrNum = Err.Number
                    On Error GoTo ErrorHandler

                    If lErrNum = 0 Then
                        FileGet(mLockFN, GUIDString.Value)
                        FileClose(mLockFN)
                        LockOp = New clsOperator
                        LockOp.szGUID = GUIDString.Value
                        ' Loads the owning operator only to get its user name for the messages.
                        Call LockOp.Load()

                        'Get operator's username
                        sOpName = LockOp.szUserName
                        If sOpName = "" Then sOpName = GetMultiString(778)

                        ' Only operators with authority 15 or higher are offered to wait for the
                        ' lock. Lower levels only see who holds it.
                        If Operator1.iAuthorityLevel >= 15 Then
                            'Ask this operator if he wants to override (if he has the authority to do so)
                            If sCategory = "T" Then
                                BoxTxt = GetMultiString(779) & vbCrLf & vbCrLf & GetMultiString(780) & vbCrLf & GetMultiString(781) & vbCrLf & GetMultiString(782)
                                BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                BoxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question
                                Response = MsgBox(BoxTxt, BoxStyle, GetMultiString(783))
                            Else
                                BoxTxt = GetMultiString(784) & vbCrLf & vbCrLf & GetMultiString(780) & vbCrLf & GetMultiString(781) & vbCrLf & GetMultiString(785)
                                BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                BoxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question
                                Response = MsgBox(BoxTxt, BoxStyle, GetMultiString(786))
                            End If

                            'Return False if operator chooses not to override the lock.
                            If Not Response = MsgBoxResult.Cancel Then

                                'Here is the wait process....
                                'Notify the user that he is waiting for another operator to complete his work on this panel
                                '1. Create an unlock file.  This tells the other guy that this operator is waiting
                                mUnlockFN = FreeFile()
                                On Error Resume Next
                                OpenLockFile(mUnlockFN, gLockDir & "\" & mUnlockFileName)

                                lErrNum = Err.Number

                                On Error GoTo ErrorHandler
                                If lErrNum = 0 Then

                                    FilePut(mUnlockFN, Operator1.szGUID)
                                    ' The dialog answer is stored after the GUID, so the GUID
                                    ' stays at the start of the file, where the 38-character read
                                    ' expects it.
                                    FilePut(mUnlockFN, Response)

                                    '2. Notify the user
                                    frmTemp = New frmProgress
                                    ProgBar = frmTemp.ProgressBar1

                                    With ProgBar
                                        .Value = 0
                                        ' One bar step per second. The default of 60000 ms gives
                                        ' Maximum = 60000 \ 1000 = 60, and the integer division
                                        ' drops any part of a second.
                                        .Maximum = lUnlockMilliseconds \ 1000
                                    End With

                                    frmTemp.Text = GetMultiString(571)

                                    If sCategory = "T" Then
                                        frmTemp.ActivityCaption = GetMultiString(787)
                                    Else
                                        frmTemp.ActivityCaption = GetMultiString(788)
                                    End If

                                    frmTemp.Show()
                                    System.Windows.Forms.Application.DoEvents()

                                    ' New file number for the retry opens of the lock file. The
                                    ' one used for the shared read was closed above.
                                    mLockFN = FreeFile()

                                    Do Until bResult = True
                                        'Wait a while before checking to see if the lock file went away
                                        Sleep(1000)
                                        ' Traced with Maximum 60: the pass that starts at Value
                                        ' k-1 raises Value to k while k < 60. The 60th pass, which
                                        ' starts at 59, takes the timeout. That gives 60 sleeps
                                        ' and 59 open attempts. A Maximum of 0 or 1 times out
                                        ' after the first sleep.
                                        If ProgBar.Value + 1 < ProgBar.Maximum Then
                                            ProgBar.Value = ProgBar.Value + 1
                                            System.Windows.Forms.Application.DoEvents()
                                        Else
                                            frmTemp.Close()
                                            System.Windows.Forms.Application.DoEvents()
                                            If sCategory = "T" Then
                                                MsgBox(GetMultiString(789) & vbCrLf & GetMultiString(790) & vbCrLf & GetMultiString(791) & vbCrLf & GetMultiString(792), MsgBoxStyle.Information, GetMultiString(793))
                                            Else
                                                MsgBox(GetMultiString(794) & vbCrLf & GetMultiString(790) & vbCrLf & GetMultiString(791) & vbCrLf & GetMultiString(792), MsgBoxStyle.Information, GetMultiString(793))
                                            End If

                                            ' Closes the unlock handle so that the next pass can
                                            ' create the unlock file again, then restarts the
                                            ' whole lock attempt.
                                            CloseLockFile(mUnlockFN)

                                            'Try this again
                                            GoTo TryAgain

                                        End If

                                        On Error Resume Next
                                        ' Tries the real lock file again. It opens only after the
                                        ' owner has closed and released it.
                                        OpenLockFile(mLockFN, gLockDir & "\" & mLockFileName)

                                        lErrNum = Err.Number
                                        On Error GoTo ErrorHandler

                                        If lErrNum = 0 Then
                                            'File is now locked and I have it
                                            FilePut(mLockFN, Operator1.szGUID)
                                            bResult = True
                                            ' Fills the bar. The loop ends on bResult in any case.
                                            ProgBar.Value = ProgBar.Maximum
                                        End If
                                    Loop

                                    ' No longer waiting, so the unlock handle is closed. ExitProc
                                    ' deletes the file.
                                    CloseLockFile(mUnlockFN)

                                Else
                                    'Get user name of other operator (I don't have access to unlock the file
                                    On Error Resume Next
                                    ' Could not create the unlock file, so reads the waiting
                                    ' operator's GUID from it to say who is already waiting.
                                    FileOpen(mUnlockFN, gLockDir & "\" & mUnlockFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                                    lErrNum = Err.Number

                                    On Error GoTo ErrorHandler
                                    If lErrNum = 0 Then
                                        FileGet(mUnlockFN, GUIDString.Value)
                                        FileClose(mUnlockFN)

                                        LockOp = New clsOperator
                                        LockOp.szGUID = GUIDString.Value
                                        Call LockOp.Load()

                                        'Get username
                                        sOpName = LockOp.szUserName
                                        If sOpName = "" Then sOpName = GetMultiString(795)
                                    Else
                                        sOpName = GetMultiString(795)
                                    End If

                                    If sCategory = "T" Then
                                        BoxTxt = GetMultiString(796)
                                        BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                        MsgBox(BoxTxt & vbCrLf & GetMultiString(797), MsgBoxStyle.Information, GetMultiString(793))
                                    Else
                                        BoxTxt = GetMultiString(798)
                                        BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                        MsgBox(BoxTxt & vbCrLf & GetMultiString(799), MsgBoxStyle.Information, GetMultiString(793))
                                    End If

                                End If

                            End If
                        Else
                            'Inform this operator that the record is locked
                            If sCategory = "T" Then
                                ' Below the authority level, the operator only learns who holds
                                ' the lock, and the call fails.
                                BoxTxt = GetMultiString(779)
                                BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                MsgBox(BoxTxt & vbCrLf & GetMultiString(797), MsgBoxStyle.Information, GetMultiString(783))
                            Else
                                BoxTxt = GetMultiString(784)
                                BoxTxt = ReplaceVariable(BoxTxt, "OPERATOR", sOpName)
                                MsgBox(BoxTxt & vbCrLf & GetMultiString(799), MsgBoxStyle.Information, GetMultiString(786))
                            End If

                        End If

                        ' Only messages were shown on this path, so bResult stays False and the
                        ' call returns the failure code.
                        Exit Do
                    End If
                Else
                    'Nothing to handle if AccountOVerride is false
                    Exit Do

                End If
            Else
                ' Errors are ignored during release so that a missing lock file does not make the
                ' call fail.
                On Error Resume Next

                'Delete lock file and lock variable (only a held one: file number 0 closes every file)
                If mLocked Then CloseLockFile(mLockFN)
                If mLocked Then Kill(gLockDir & "\" & mLockFileName)
                On Error GoTo ErrorHandler

                Exit Do
            End If

TryAgain:

        Loop

        ' A failed lock attempt also clears mLocked, so a later release does not close or delete a
        ' file that this instance does not hold.
        mLocked = bResult

        If (bLockState = True And bResult = False) Then
            LockRecord = -2147218148
        ElseIf bResult = True Then
            ' After the lock is taken, fields are reloaded so that the editor sees the latest
            ' saved data. Load's own result is not checked.
            Call Load()
            LockRecord = 0
        Else
            LockRecord = 0
        End If
' Runs on every exit, including errors, with errors ignored. It closes the progress form if one
' was created, closes any unlock handle that has a file number, and tries to delete the unlock
' file.
ExitProc:
        On Error Resume Next
        frmTemp.Close()
        frmTemp = Nothing
        ProgBar = Nothing

        LockOp = Nothing
        If mUnlockFN Then CloseLockFile(mUnlockFN)
        Kill(gLockDir & "\" & mUnlockFileName)

        Exit Function


' Returns the raw error number to the caller and logs it with this module and method name.
ErrorHandler:
        LockRecord = Err.Number

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "LockRecord()", , , , , gWarningLevel)

            .AddlText = ""

            .LogError()
        End With

        Resume ExitProc

    End Function

    ''' <summary>
    ''' Deletes the Panel row whose GUID equals szGUID. It uses the caller's recordset if given, or
    ''' else opens the whole Panel table. With no matching row it deletes nothing and still returns
    ''' 0.
    ''' </summary>
    Public Function Delete(Optional ByRef rs As DAO.Recordset = Nothing) As Integer

        Dim db As DAO.Database
        Dim rsRef As DAO.Recordset 'temp recordset reference

        On Error GoTo ErrorHandler

        Dim i As Integer

        If rs Is Nothing Then
            'open and get a recordset
            i = OpenSecureDB("Panel", db)
            If i Then Err.Raise(i)

            i = gDbObj.CreateDynaWise(db, rsRef, "Panel", DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel")

            If i Then Err.Raise(-2147218902)
        Else
            rsRef = rs
        End If
        ' Single quotes are doubled so that the GUID cannot end the string literal early: O'B
        ' becomes O''B.
        rsRef.FindFirst("[GUID] = '" & Replace(Me.szGUID, "'", "''") & "'")
        If Not rsRef.NoMatch Then
            i = gDbObj.DeleteDsWise(rsRef, 0, "Delete")
            If i Then Err.Raise(i)
        End If

        Delete = 0

ExitProc:

        On Error Resume Next
        ' Also closes a recordset passed in by the caller. Closing a database that was never
        ' opened is silently ignored.
        rsRef.Close()
        db.Close()
        rsRef = Nothing
        db = Nothing

        Exit Function


ErrorHandler:
        Delete = Err.Number

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Delete()", , , , , gWarningLevel)

            .AddlText = ""

            .LogError()
        End With
        Resume ExitProc

    End Function

    ''' <summary>
    ''' Writes all fields to the Panel row that matches szGUID, and inserts a row when none matches.
    ''' The database is opened even when the caller passes a recordset.
    ''' </summary>
    Public Function Save(Optional ByRef rs As DAO.Recordset = Nothing) As Integer
        Dim rsRef As DAO.Recordset 'temp recordset reference
        Dim db As DAO.Database
        Dim sFileName As String
        Dim sTempSQL As String
        Dim bNew As Boolean
        Dim i As Integer
        Dim dNullDate As Date
        Dim TempDate As Date
        Dim AcctNums As clsAcctNumbers
        Dim saAccts(0) As String
        Dim bNoBlankAcct As Boolean

        On Error GoTo ErrorHandler

        i = OpenSecureDB("Panel", db)
        If i Then Err.Raise(i)
        sTempSQL = "SELECT * FROM Panel WHERE GUID = '" & Replace(Me.szGUID, "'", "''") & "'"
        If rs Is Nothing Then
            i = gDbObj.CreateDynaWise(db, rsRef, sTempSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel")
            If i Then Err.Raise(-2147218902)
        Else
            'recordset passed in
            rsRef = rs
        End If

        ' An empty recordset means a new record. Otherwise FindFirst decides, which also works
        ' when the caller's recordset holds many panels.
        If rsRef.EOF Then
            bNew = True
        Else
            rsRef.FindFirst("[GUID] = '" & Replace(Me.szGUID, "'", "''") & "'")
            bNew = rsRef.NoMatch
        End If
        If bNew Then
            ' A new record always gets a fresh GUID, so any szGUID the caller set is replaced.
            i = GetGUID(szGUID)
            If i Then Err.Raise(i)

            'Make up a PIFDataFileName
            i = ObtainUniqueFileName(gPIFDataDir, "dat", sFileName)
            If i Then Err.Raise(i)
            PIFDataFileName = gPIFDataDir & "\" & sFileName

            'copy source pifdef to a PIFDataFileName if needed
            PIFDEFSourceFile = gPIFDataDir & "\" & PIFDEFSourceFile
            ' A definition file that is missing stops the save with a fixed error code before any
            ' database row is written.
            If Dir(PIFDEFSourceFile) = "" Then Err.Raise(-2147218188)

            FileCopy(PIFDEFSourceFile, PIFDataFileName)

            'Call on the clsAcctNumbers class
            AcctNums = New clsAcctNumbers
            ' For these panel types saAccts(0) is left unset instead of "0000".
            bNoBlankAcct = lPanelTypeID = PanelTypeEnum.CMC1 Or lPanelTypeID = PanelTypeEnum.ACR100E Or lPanelTypeID = PanelTypeEnum.ACR100IP Or lPanelTypeID = PanelTypeEnum.ACR50Plus Or lPanelTypeID = PanelTypeEnum.ACR50Total Or lPanelTypeID = PanelTypeEnum.SLT3_USC211

            ' For every other panel type, the new panel starts with the single account number
            ' "0000".
            If Not bNoBlankAcct Then
                'Create a blank account number array
                saAccts(0) = "0000"
            End If
            'To avoid picking up acct. numbers on cloned records
            i = AcctNums.UpdateAcctNumberDatabase(szGUID, saAccts, Nothing)
            If i Then Err.Raise(i)

            i = gDbObj.AddNewDsWise(rsRef, 2, "")
            If i Then Err.Raise(i)

        Else
            i = gDbObj.EditDsWise(rsRef, 2, "")
            If i Then Err.Raise(i)

        End If

        'store panel parameters into it
        sTempPasscode = Me.sRemoteHost & "," & Me.sRemotePort & "," & Me.sTimeOut

        rsRef.Fields("GUID").Value = szGUID
        rsRef.Fields("PanelType").Value = lPanelTypeID
        rsRef.Fields("Name").Value = sName
        ' Appending "" turns a Nothing string into an empty one, so the column gets text instead
        ' of null.
        rsRef.Fields("Description").Value = sDescription & ""
        rsRef.Fields("Alias").Value = sAlias & ""
        rsRef.Fields("address").Value = sAddress & ""
        rsRef.Fields("City").Value = sCity & ""
        rsRef.Fields("State").Value = sState & ""
        rsRef.Fields("ZipCode").Value = sZipCode & ""
        rsRef.Fields("Contact").Value = sContact & ""
        rsRef.Fields("TempPassCode").Value = sTempPasscode & ""
        rsRef.Fields("VoicePhone").Value = sVoicePhone & ""
        rsRef.Fields("DataPhone").Value = sDataPhone & ""
        rsRef.Fields("Template").Value = lTemplate
        rsRef.Fields("RomRevision").Value = sRomRev & ""
        ' Always stored as True, whatever bActive holds.
        rsRef.Fields("Active").Value = True
        rsRef.Fields("ModemID").Value = ModemID
        rsRef.Fields("Category").Value = sCategory & ""
        rsRef.Fields("CreateDate").Value = dCreateDate
        ' A date still at its default value is skipped, so an edit keeps the stored column value.
        ' The TryParse round trip falls back to the default date when the text form does not parse
        ' back.
        If dLastModified <> dNullDate Then
            If Date.TryParse(dLastModified.ToString, TempDate) Then
                rsRef.Fields("LastModified").Value = TempDate
            Else
                rsRef.Fields("LastModified").Value = dNullDate
            End If
        End If
        If dLastCommunication <> dNullDate Then
            If Date.TryParse(dLastCommunication.ToString, TempDate) Then
                rsRef.Fields("LastCommunication").Value = TempDate
            Else
                rsRef.Fields("LastCommunication").Value = dNullDate
            End If
        End If
        If dLastReceive <> dNullDate Then
            If Date.TryParse(dLastReceive.ToString, TempDate) Then
                rsRef.Fields("LastReceive").Value = TempDate
            Else
                rsRef.Fields("LastReceive").Value = dNullDate
            End If
        End If
        If dLastSend <> dNullDate Then
            If Date.TryParse(dLastSend.ToString, TempDate) Then
                rsRef.Fields("LastSend").Value = TempDate
            Else
                rsRef.Fields("LastSend").Value = dNullDate
            End If
        End If
        rsRef.Fields("TwoFishKey").Value = sTwoFishKey & ""
        rsRef.Fields("EncryptionType").Value = EncryptionType
        rsRef.Fields("UnattendedStatus").Value = UnattendedStatus
        rsRef.Fields("ZoneOffset").Value = iZoneOffset
        rsRef.Fields("EncryptionKeyID").Value = iEncryptionKeyID
        rsRef.Fields("DatalockID").Value = iDatalockID
        rsRef.Fields("ConnectionType").Value = iConnectionType

        ' Any failure of the update is reported with one fixed code, not with the helper's own
        ' code.
        i = gDbObj.UpdateDsWise(rsRef, 2, "")
        If i Then Err.Raise(-2147218901)

        ' Closes the recordset here, even one passed in by the caller. ExitProc closes it again
        ' with errors ignored.
        rsRef.Close()

        'All done if we get here
        Save = 0

ExitProc:

        On Error Resume Next
        rsRef.Close()
        db.Close()
        rsRef = Nothing
        db = Nothing
        AcctNums = Nothing
        Exit Function


ErrorHandler:
        Save = Err.Number

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Save()", , , , , gWarningLevel)

            .AddlText = ""

            .LogError()
        End With

        Resume ExitProc

    End Function

    ''' <summary>
    ''' Fills the fields from the Panel row for szGUID, then fills the related fields from other
    ''' tables. It opens its own read-only query, or uses a recordset passed in.
    ''' </summary>
    Public Function Load(Optional ByRef rs As DAO.Recordset = Nothing) As Integer
        Dim db As DAO.Database
        Dim rsRef As DAO.Recordset 'temp recordset reference
        Dim rsTW As DAO.Recordset

        On Error GoTo ErrorHandler

        Dim sSQL As String
        Dim sTempSQL As String
        Dim i As Integer

        'Get panel table with record corresponding to szGuid
        i = OpenSecureDB("Panel", db)
        If i Then Err.Raise(i)

        If rs Is Nothing Then
            i = gDbObj.CreateDynaWise(db, rsRef, "SELECT * FROM Panel Where GUID = '" & Replace(Me.szGUID, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel", DAO.RecordsetOptionEnum.dbReadOnly)
            If i Then Err.Raise(-2147218902)
        Else
            rsRef = rs
        End If
        ' FindFirst is still needed for a recordset passed in, which may hold more than this
        ' panel.
        rsRef.FindFirst("[GUID] = '" & Replace(Me.szGUID, "'", "''") & "'")
        If Not rsRef.NoMatch Then
            Me.szGUID = rsRef.Fields("GUID").Value
            ' PanelType, Template, Active and ModemID are read without a null check. A null in any
            ' of them raises, and Load returns that error.
            Me.lPanelTypeID = rsRef.Fields("PanelType").Value
            Me.sName = "" & rsRef.Fields("Name").Value
            Me.sDescription = "" & rsRef.Fields("Description").Value
            Me.sAlias = "" & rsRef.Fields("Alias").Value
            Me.sAddress = "" & rsRef.Fields("address").Value
            Me.sCity = "" & rsRef.Fields("City").Value
            Me.sState = "" & rsRef.Fields("State").Value
            Me.sZipCode = "" & rsRef.Fields("ZipCode").Value
            Me.sContact = "" & rsRef.Fields("Contact").Value
            Me.sTempPasscode = "" & rsRef.Fields("TempPassCode").Value
            Me.sVoicePhone = "" & rsRef.Fields("VoicePhone").Value
            Me.sDataPhone = "" & rsRef.Fields("DataPhone").Value
            Me.lTemplate = rsRef.Fields("Template").Value
            Me.sRomRev = "" & rsRef.Fields("RomRevision").Value
            Me.bActive = rsRef.Fields("Active").Value

            Dim fileop As DatFileOperations = New DatFileOperations

            ' The value Save assigned is not kept. Load points PIFDataFileName at whatever path
            ' CreateTempDat returns for this GUID.
            PIFDataFileName = fileop.CreateTempDat(Me.szGUID, "temp_vl.dat")

            Me.ModemID = rsRef.Fields("ModemID").Value
            Me.sCategory = "" & rsRef.Fields("Category").Value

            If Not IsDBNull(rsRef.Fields("EncryptionKeyID").Value) Then Me.iEncryptionKeyID = rsRef.Fields("EncryptionKeyID").Value

            If Not IsDBNull(rsRef.Fields("TwoFishKey").Value) Then Me.sTwoFishKey = "" & rsRef.Fields("TwoFishKey").Value
            If Not IsDBNull(rsRef.Fields("EncryptionType").Value) Then Me.EncryptionType = CType(rsRef.Fields("EncryptionType").Value, ICommSettings.eEncryptionTypes)
            If Not IsDBNull(rsRef.Fields("UnattendedStatus").Value) Then Me.UnattendedStatus = rsRef.Fields("UnattendedStatus").Value

            'Get zone offset field
            If Not IsDBNull(rsRef.Fields("ZoneOffset").Value) Then
                iZoneOffset = rsRef.Fields("ZoneOffset").Value
            End If
            If Not IsDBNull(rsRef.Fields("DatalockID").Value) Then
                iDatalockID = rsRef.Fields("DatalockID").Value
            End If

            If Not IsDBNull(rsRef.Fields("CreateDate").Value) Then dCreateDate = rsRef.Fields("CreateDate").Value
            If Not IsDBNull(rsRef.Fields("LastModified").Value) Then dLastModified = rsRef.Fields("LastModified").Value

            If Not IsDBNull(rsRef.Fields("LastCommunication").Value) Then dLastCommunication = rsRef.Fields("LastCommunication").Value
            If Not IsDBNull(rsRef.Fields("LastReceive").Value) Then Me.dLastReceive = rsRef.Fields("LastReceive").Value
            If Not IsDBNull(rsRef.Fields("LastSend").Value) Then Me.dLastSend = rsRef.Fields("LastSend").Value

            If Not IsDBNull(rsRef.Fields("ConnectionType").Value) Then Me.iConnectionType = rsRef.Fields("ConnectionType").Value

            ' The Panel recordset is closed here, even one passed in by the caller, because rsRef
            ' is reused for the queries below.
            rsRef.Close()

            ' Splits only when there are exactly three comma fields, such as "host,5000,30".
            ' Otherwise the three remote fields keep their previous values.
            If FieldCount(Me.sTempPasscode, ",") = 3 Then
                Me.sRemoteHost = fieldx(Me.sTempPasscode, 1, ",")
                Me.sRemotePort = fieldx(Me.sTempPasscode, 2, ",")
                Me.sTimeOut = fieldx(Me.sTempPasscode, 3, ",")
            End If

            ' These names are set only here, which is why LockRecord depends on an earlier Load.
            mLockFileName = szGUID & "~" & LOCK_EXT
            mUnlockFileName = szGUID & "~" & UNLOCK_EXT

            'Make sure we clean up the lock directory
            CleanLockDirectory()

            'Check to see if there are any time windows for the panel
            szTimeWindowGUID = ""
            lActionMask = 0
            ' Only the first WorkList row for the panel is read.
            sSQL = "SELECT TimeWindowGUID,ActionMask FROM WorkList WHERE PanelGUID = '" & Replace(szGUID, "'", "''") & "'"
            i = gDbObj.CreateDynaWise(db, rsRef, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "WorkList")
            If i Then Err.Raise(-2147218902)
            If rsRef.RecordCount > 0 Then
                'Get the action mask from the worklist record
                lActionMask = rsRef.Fields("ActionMask").Value

                'Store the time window guid internally (in case we need it)
                If Not IsDBNull(rsRef.Fields("TimeWindowGUID").Value) Then
                    'Don't store it unless it still exists
                    'the panel is a suspended panel.  If the time window for
                    'this panel is gone, then it is no longer suspended
                    sSQL = "SELECT GUID FROM TimeWindows WHERE GUID = '" & Replace(rsRef.Fields("TimeWindowGUID").Value, "'", "''") & "'"
                    i = gDbObj.CreateDynaWise(db, rsTW, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "TimeWindows", DAO.RecordsetOptionEnum.dbReadOnly)
                    If i Then Err.Raise(-2147218902)
                    ' A WorkList row that points to a deleted time window is cleared here. Load
                    ' therefore writes to WorkList, even though the Panel query is read-only.
                    If rsTW.RecordCount = 0 Then
                        'The time window must have been deleted.  Clean up the
                        'work listing right now.

                        'Edit the work record
                        i = gDbObj.EditDsWise(rsRef)
                        If i Then Err.Raise(i)

                        'Fill in all fields
                        rsRef.Fields("TimeWindowGUID").Value = ""

                        'Save the work log record
                        i = gDbObj.UpdateDsWise(rsRef)
                        If i Then Err.Raise(-2147218901)
                    Else
                        'Save time window guid so it can be used by clsOpSuspendPanel
                        szTimeWindowGUID = rsTW.Fields("GUID").Value
                    End If
                    rsTW.Close()
                End If
            End If
            rsRef.Close()

            'Get PIFDEF info
            sSQL = "SELECT PifDefinition,PegDefinition,HelpFile FROM PanelTypes WHERE [PanelTypeID] = " & lPanelTypeID
            i = gDbObj.CreateDynaWise(db, rsRef, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelTypes", DAO.RecordsetOptionEnum.dbReadOnly)
            If i Then Err.Raise(-2147218902)
            If Not rsRef.EOF Then

                Me.PDName = rsRef.Fields("PifDefinition").Value
                Me.PEGFileName = gAppPath & "\PegDefs\" & rsRef.Fields("PegDefinition").Value
                Me.HelpFileName = gAppPath & "\" & rsRef.Fields("HelpFile").Value

            End If
            rsRef.Close()

            'Get panel help file
            sTempSQL = "SELECT HelpFile FROM PanelHelp WHERE [PanelTypeID] = " & CStr(lPanelTypeID) & " AND [LanguageID] = " & gLanguageID
            i = gDbObj.CreateDynaWise(db, rsRef, sTempSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelHelp", DAO.RecordsetOptionEnum.dbReadOnly)
            If i Then Err.Raise(-2147218902)
            If Not rsRef.EOF Then
                Me.HelpFileName = gAppPath & "\" & rsRef.Fields("HelpFile").Value
            End If
            rsRef.Close()


            ' sAcctNotes changes only when a note of type 2 exists. Otherwise it keeps its earlier
            ' value.
            sSQL = "SELECT Memo FROM PanelNotes WHERE PanelGUID = '" & Replace(szGUID, "'", "''") & "' AND [NoteTypeID] = 2"
            i = gDbObj.CreateDynaWise(db, rsRef, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelNotes", DAO.RecordsetOptionEnum.dbReadOnly)
            If i Then Err.Raise(-2147218902)
            If Not rsRef.EOF Then
                sAcctNotes = "" & rsRef.Fields("Memo").Value
            End If
            rsRef.Close()

        Else
            'No panel record with our panelGuid
            Err.Raise(-2147220498)
        End If

        'All done! Normal exit
        Load = 0

' Closes all recordsets and the database with errors ignored, because on early errors some of them
' were never opened.
ExitProc:

        On Error Resume Next
        rsTW.Close()
        rsRef.Close()
        db.Close()
        rsTW = Nothing
        rsRef = Nothing
        db = Nothing
        Exit Function


ErrorHandler:
        Load = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Load()", , , , , gWarningLevel)

            .AddlText = ""

            .LogError()
        End With

        Resume ExitProc

    End Function

    ''' <summary>
    ''' Values flow from pnlSource into this instance. szGUID and the lock state are not copied, so
    ''' this instance keeps its own identity and lock files.
    ''' </summary>
    Public Function Copy(ByRef pnlSource As clsPanel) As Integer

        ' Assignments between fields of the same type only. The handler logs under "Copy()" if one
        ' fails.
        On Error GoTo ErrorHandler

        'Copies information in pnlSource

        With pnlSource
            Me.lPanelTypeID = .lPanelTypeID
            Me.sName = .sName
            Me.sDescription = .sDescription
            Me.sAlias = .sAlias
            Me.sAddress = .sAddress
            Me.sCity = .sCity
            Me.sState = .sState
            Me.sZipCode = .sZipCode
            Me.sContact = .sContact
            Me.sTempPasscode = .sTempPasscode
            Me.sVoicePhone = .sVoicePhone
            Me.sDataPhone = .sDataPhone
            Me.lTemplate = .lTemplate
            Me.sRomRev = .sRomRev
            Me.bActive = .bActive
            ' File paths are copied as they stand, so both instances refer to the same .dat file
            ' until a Save of a new record gives this one its own.
            Me.PIFDataFileName = .PIFDataFileName
            Me.PIFDEFSourceFile = .PIFDEFSourceFile
            Me.PDName = .PDName
            Me.HelpFileName = .HelpFileName
            Me.PEGFileName = .PEGFileName
            Me.ModemID = .ModemID
            Me.sCategory = .sCategory
            Me.dCreateDate = .dCreateDate
            Me.dLastModified = .dLastModified
            Me.dLastCommunication = .dLastCommunication
            Me.dLastReceive = .dLastReceive
            Me.dLastSend = .dLastSend
            Me.sRemoteHost = .sRemoteHost
            Me.sRemotePort = .sRemotePort
            Me.sTimeOut = .sTimeOut
            Me.sAcctNotes = .sAcctNotes
            Me.sTwoFishKey = .sTwoFishKey
            Me.EncryptionType = .EncryptionType
            Me.iEncryptionKeyID = .iEncryptionKeyID
            Me.UnattendedStatus = .UnattendedStatus
            ' Time window and action mask are copied, although Load would normally derive them
            ' from WorkList for this instance's own GUID.
            Me.szTimeWindowGUID = .szTimeWindowGUID
            Me.lActionMask = .lActionMask
            Me.iZoneOffset = .iZoneOffset
            Me.iDatalockID = .iDatalockID
            Me.iConnectionType = .iConnectionType

        End With

        'SUCCESS
        Copy = 0

ExitProc:

        On Error Resume Next
        Exit Function


ErrorHandler:
        Copy = Err.Number

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Copy()", , , , , gWarningLevel)

            .AddlText = ""

            .LogError()
        End With

        Resume ExitProc

    End Function

End Class
