' Keeps a size-capped activity log in the DAO "Activity" table. Callers fill the public fields and
' call AddEntry, which checks the activity type's category status, fills in panel name, panel type
' and account number when they are missing, then either appends a row or overwrites the oldest row
' once the cap is reached. Load reads one row back into the fields by GUID, and
' RemoveOldestEntries deletes the oldest rows until the count is within the cap. The cap comes
' from tblActivityLogSize through MaxEntries. Each public method returns 0 on success or the error
' number, and logs failures through gErrObj.
Option Strict Off
Option Explicit On

Friend Class clsActivity
	
	'=========================================================================
	' clsActivity
	'Constants declarations------------------------------------------------------
	Private Const mcMODULE_NAME As String = "clsActivity"

	'BSTR type variable declarations --------------------------------------------
	Public szGUID As String
	Public dCreateDate As Date
	''' <summary>
	''' Key into ActivityTypes; AddEntry writes it to the Activity table's ID column, but Load never
	''' reads it back.
	''' </summary>
	Public lActivityTypeID As Integer
	Public sCategory As String
	Public sGroup As String
	Public sDetails As String
	''' <summary>
	''' Only AddEntry uses this, to look up panel details and the account number; it is never stored
	''' in the Activity table.
	''' </summary>
	Public szPanelGUID As String
	Public sPanelName As String
	Public sPanelType As String
	Public sAccountNum As String


	''' <summary>
	''' Fills the fields from the Activity row whose GUID equals szGUID. It searches the caller's
	''' recordset when one is given, otherwise a read-only dynaset it opens itself. The recordset is
	''' closed on exit in both cases.
	''' </summary>
	Public Function Load(Optional ByRef rs As DAO.Recordset = Nothing) As Integer

		Dim lErrNum, lRetVal As Integer
		Dim szTable As String
		Dim rsLclDbRecordset As DAO.Recordset
		Dim dbLocal As DAO.Database

		On Error GoTo LocalErr

		If rs Is Nothing Then
			szTable = "Activity"
			lRetVal = OpenSecureDB(szTable, dbLocal, False)
			If lRetVal Then Err.Raise(lRetVal)
			lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclDbRecordset, "Activity", DAO.RecordsetTypeEnum.dbOpenDynaset, "Activity", DAO.RecordsetOptionEnum.dbReadOnly)
			If lRetVal Then Err.Raise(-2147218902)
		Else
			rsLclDbRecordset = rs
		End If

        ' Doubling single quotes keeps a GUID that contains an apostrophe from ending the criteria
        ' string early.
        rsLclDbRecordset.FindFirst("[GUID] = '" & Replace(szGUID, "'", "''") & "'")

        ' With no matching row the error number becomes the return value, and the fields keep
        ' whatever they held before.
        If rsLclDbRecordset.NoMatch = True Then
            Err.Raise(-2147220498)
        End If

        szGUID = CStr(rsLclDbRecordset.Fields("GUID").Value)
		' A Null CreateDate makes CDate fail, so the method takes the error path and returns that
		' error number.
		dCreateDate = CDate(rsLclDbRecordset.Fields("CreateDate").Value)
        ' Concatenating with "" turns a Null column into an empty string instead of raising an
        ' error.
        sCategory = "" & rsLclDbRecordset.Fields("Category").Value
        sGroup = "" & rsLclDbRecordset.Fields("Group").Value
        sDetails = "" & rsLclDbRecordset.Fields("Details").Value
        sPanelName = "" & rsLclDbRecordset.Fields("PanelName").Value
        sPanelType = "" & rsLclDbRecordset.Fields("PanelType").Value
        sAccountNum = "" & rsLclDbRecordset.Fields("AccountNum").Value

        lErrNum = 0

LocalExit:
		' Errors are ignored during cleanup because dbLocal is never opened when a recordset is
		' passed in, and some objects may be unset if an earlier step failed.
		On Error Resume Next
		rsLclDbRecordset.Close()
		dbLocal.Close()
		rsLclDbRecordset = Nothing
		dbLocal = Nothing
		Load = lErrNum
		Exit Function

LocalErr: 
		lErrNum = Err.Number
		With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Load()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume LocalExit
	End Function


	''' <summary>
	''' Writes one log row built from the fields, with a newly generated GUID and the current time.
	''' A row is written only when the type's category row has Status 1; otherwise the method
	''' returns 0 without writing.
	''' </summary>
	Public Function AddEntry(Optional ByRef rs As DAO.Recordset = Nothing) As Integer

		Dim lErrNum, lRetVal As Integer
		Dim rsLclActRecordset As DAO.Recordset
		Dim rsLclDbRecordset As DAO.Recordset
		Dim rsLclTypRecordset As DAO.Recordset
		Dim dbLocal As DAO.Database
		Dim sSQL As String
		Dim lCatID As Integer
		Dim oAcctNums As clsAcctNumbers
		Dim nMaxEntries As Integer
        Dim nStatus As Short

        On Error GoTo LocalErr

        lRetVal = OpenSecureDB("ActivityTypes", dbLocal, False)
        If lRetVal Then Err.Raise(lRetVal)

        lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclTypRecordset, "ActivityTypes", DAO.RecordsetTypeEnum.dbOpenDynaset, "ActivityTypes", DAO.RecordsetOptionEnum.dbReadOnly)
        If lRetVal Then Err.Raise(-2147218902)

        ' Two lookups run in the same table: first the type row, then the row whose ID equals the
        ' type's CategoryID, and that category row supplies the Status.
        rsLclTypRecordset.FindFirst("[ID] = " & lActivityTypeID)
        If rsLclTypRecordset.NoMatch Then Err.Raise(-2147220498)

        sCategory = GetActivityTypesIdentifier(lActivityTypeID)

        lCatID = rsLclTypRecordset.Fields.Item("CategoryID").Value

        rsLclTypRecordset.FindFirst("[ID] = " & lCatID)
        If rsLclTypRecordset.NoMatch Then Err.Raise(-2147220498)

        nStatus = rsLclTypRecordset.Fields.Item("Status").Value

        ' Closing the recordset here and again in LocalExit does no harm, because cleanup runs
        ' under Resume Next.
        rsLclTypRecordset.Close()
        ' Check if we really wanna log it
        If nStatus = 1 Then
            ' Get a new GUID
            lRetVal = GetGUID(szGUID)
            If lRetVal Then Err.Raise(lRetVal)
            ' Get panel information when possible
            If szPanelGUID <> "" Then
                If sPanelName = "" Or sPanelType = "" Then
                    sSQL = "SELECT Panel.Name,PanelTypes.Name FROM Panel INNER JOIN " & _
                          "PanelTypes ON Panel.PanelType = PanelTypes.PanelTypeID WHERE Panel.GUID = '" & Replace(szPanelGUID, "'", "''") & "'"

                    ' The panel query runs on the database connection opened for ActivityTypes.
                    lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclDbRecordset, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel", DAO.RecordsetOptionEnum.dbReadOnly)
                    If lRetVal Then Err.Raise(-2147218902)

                    ' If no panel matches, the name and type fields stay empty and the row is
                    ' still written.
                    If rsLclDbRecordset.RecordCount > 0 Then
                        sPanelName = rsLclDbRecordset.Fields("Panel.Name").Value
                        sPanelType = rsLclDbRecordset.Fields("PanelTypes.Name").Value
                    End If
                    rsLclDbRecordset.Close()
                End If

                If sAccountNum = "" Then
                    oAcctNums = New clsAcctNumbers()
                    oAcctNums.FindAcctNumberDatabase(szPanelGUID, sAccountNum)
					' Thats it, string is returned automatically anyhow....
				End If
			End If

			' Add entry to log
			' Get the maximum amount of records we allow for
			nMaxEntries = MaxEntries()
			' A limit of 0 or less skips the write entirely, even though szGUID has already been
			' replaced with a new GUID.
			If nMaxEntries > 0 Then
				' Open activity table with our lock
				If rs Is Nothing Then
					sSQL = "SELECT * FROM Activity ORDER BY CreateDate"
					lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclActRecordset, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "Activity", 0)
					If lRetVal Then Err.Raise(-2147218902)
				Else
					rsLclActRecordset = rs
				End If
				' Do we have enough records?
				If rsLclActRecordset.RecordCount > 0 Then
					' At the limit, the first row in CreateDate order is edited in place instead
					' of adding a new one. For example, with a limit of 5000 and 5000 rows, the
					' oldest row is overwritten and the count stays at 5000.
					If rsLclActRecordset.RecordCount >= nMaxEntries Then
						rsLclActRecordset.MoveFirst()
						lRetVal = gDbObj.EditDsWise(rsLclActRecordset, 2, "")
						If lRetVal Then Err.Raise(lRetVal)
					Else
						lRetVal = gDbObj.AddNewDsWise(rsLclActRecordset, 2, "")
						If lRetVal Then Err.Raise(lRetVal)
					End If
				Else
					lRetVal = gDbObj.AddNewDsWise(rsLclActRecordset, 2, "")
					If lRetVal Then Err.Raise(lRetVal)
				End If
				' Prepare recordset
				rsLclActRecordset.Fields("GUID").Value = szGUID
				' Setting CreateDate to Now moves an overwritten row to the newest end of the
				' CreateDate order.
				rsLclActRecordset.Fields("CreateDate").Value = Now
				rsLclActRecordset.Fields("ID").Value = lActivityTypeID
				rsLclActRecordset.Fields("Category").Value = sCategory
				rsLclActRecordset.Fields("Group").Value = sGroup
				rsLclActRecordset.Fields("Details").Value = sDetails
				rsLclActRecordset.Fields("PanelName").Value = sPanelName
				rsLclActRecordset.Fields("PanelType").Value = sPanelType
				rsLclActRecordset.Fields("AccountNum").Value = sAccountNum

                lRetVal = gDbObj.UpdateDsWise(rsLclActRecordset, 2, "")
                ' An Update failure is reported with this fixed number, not the value returned by
                ' UpdateDsWise.
                If lRetVal Then Err.Raise(-2147218901)
            End If
        End If
        lErrNum = 0

LocalExit:
        On Error Resume Next
		rsLclDbRecordset.Close()
		rsLclTypRecordset.Close()
		rsLclActRecordset.Close()
		dbLocal.Close()
		rsLclDbRecordset = Nothing
		rsLclTypRecordset = Nothing
		rsLclActRecordset = Nothing
		dbLocal = Nothing
		oAcctNums = Nothing
		AddEntry = lErrNum
		Exit Function

LocalErr: 
		lErrNum = Err.Number
		With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "AddEntry()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume LocalExit
	End Function

	''' <summary>
	''' Deletes rows from the front of the recordset until the count no longer exceeds the limit.
	''' With the self-opened query, the front holds the oldest rows by CreateDate. For example, 5003
	''' rows with a limit of 5000 means three deletions.
	''' </summary>
	Public Function RemoveOldestEntries(Optional ByRef rs As DAO.Recordset = Nothing) As Integer

		Dim lErrNum, lRetVal As Integer
		Dim szTable As String
		Dim rsLclActRecordset As DAO.Recordset
		Dim dbLocal As DAO.Database
		Dim sSQL As String
		Dim nMaxEntries As Integer

		On Error GoTo LocalErr

		If rs Is Nothing Then
			szTable = "Activity"
			lRetVal = OpenSecureDB(szTable, dbLocal, False)
			If lRetVal Then Err.Raise(lRetVal)

			' See if we need to remove any old one
			sSQL = "SELECT * FROM [Activity] ORDER BY CreateDate"
			lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclActRecordset, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, szTable, 0)
			If lRetVal Then Err.Raise(-2147218902)
		Else
			rsLclActRecordset = rs
		End If

        nMaxEntries = MaxEntries()
        Do While rsLclActRecordset.RecordCount > nMaxEntries
            ' Prevent infinite loop, in case everything fails to work....
            If rsLclActRecordset.RecordCount = 0 Then Exit Do

            ' The first row is re-selected on each pass because the current record is no longer
            ' valid after Delete.
            rsLclActRecordset.MoveFirst()
            rsLclActRecordset.Delete()
        Loop

        lErrNum = 0

LocalExit:
		On Error Resume Next
		rsLclActRecordset.Close()
		dbLocal.Close()
		rsLclActRecordset = Nothing
		dbLocal = Nothing
		RemoveOldestEntries = lErrNum
		Exit Function

LocalErr: 
		lErrNum = Err.Number
		With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "RemoveOldestEntries()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume LocalExit
	End Function

    ''' <summary>
    ''' Returns the first column of the first row of tblActivityLogSize as the log limit.
    ''' </summary>
    Private Function MaxEntries() As Integer

        Dim szTable As String
        Dim rsLclDbRecordset As DAO.Recordset
        Dim dbLocal As DAO.Database
        Dim lRetVal As Long

        On Error GoTo MaxEntriesErr

        szTable = "tblActivityLogSize"
        lRetVal = OpenSecureDB(szTable, dbLocal, False)
        If lRetVal Then Err.Raise(lRetVal)

        lRetVal = gDbObj.CreateDynaWise(dbLocal, rsLclDbRecordset, szTable, DAO.RecordsetTypeEnum.dbOpenDynaset, szTable, DAO.RecordsetOptionEnum.dbReadOnly)
        If lRetVal Then Err.Raise(-2147218902)

        ' An empty table, a Null value or a value that will not convert raises an error here,
        ' which sends execution to the default below.
        MaxEntries = rsLclDbRecordset.Fields(0).Value
LocalExit:
        On Error Resume Next
        rsLclDbRecordset.Close()
        dbLocal.Close()
        Exit Function

' Any failure yields a limit of 5000 and is logged as a warning; callers never see an error from
' this function.
MaxEntriesErr:
        ' Default value
        MaxEntries = 5000
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "MaxEntries()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume LocalExit
    End Function


End Class
