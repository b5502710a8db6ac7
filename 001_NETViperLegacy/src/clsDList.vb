' Holds a keyed Collection of clsDTable table definitions and moves them to and from an INI file.
' Load either reads one named table or walks the DIDS section, following each DID to an alias and
' the alias to a table name in ALIASES, and keeps only tables whose DBNAME matches. Save fills one
' reused clsDTable per table and writes it back, taking DIDs, aliases and descriptions from three
' lookup functions that share the same name list. Load and Save return 0 or the trapped error
' number instead of throwing. Item, Count and Remove swallow errors.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility
Friend Class clsDList
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mCol As Collection
	
	Private Const mcMODULE_NAME As String = "clsDList"
	
	
	''' <summary>
	''' Returns 0 on success, or the Err.Number of the first failure. Tables added before a failure
	''' stay in the collection.
	''' </summary>
	Public Function Load(ByVal szFilePath As String, ByVal szDBNAME As String, Optional ByRef iDbType As Short = 0, Optional ByRef sDbTable As Object = Nothing) As Integer
		On Error GoTo LoadError
		mCol = New Collection
		Dim sList As String
		Dim sEntry As String
		Dim sKey As String
		Dim iRet As Integer
		Dim sText As String
		Dim oTable As clsDTable
		Dim iParmCount As Short
		Dim iLoop As Short
		
		' Single-table path: the given table name is set on the object before its own Load reads
		' the file. A nonzero return is raised, so it reaches LoadError and becomes this method's
		' result.
		If Not IsNothing(sDbTable) Then
			oTable = New clsDTable
			With oTable
				.DBTABLE = sDbTable
				iRet = .Load(szFilePath)
                If iRet Then Err.Raise(iRet)
				' Exact, case-sensitive comparison here, while the DIDS path below compares
				' upper-cased names.
				If .DBNAME = szDBNAME Then
                    ' Adding a key that is already in the Collection raises an error, so a
                    ' duplicate table name makes Load return that error code.
                    mCol.Add(oTable, .DBTABLE)
				Else
					'don't add...different database
				End If
				
			End With 'oTable
		Else
			'no table passed...assume this flow
			'from Data_Migration class...read through
			'the INI file looking specifically for entries
			'in the DIDS section.
			
			sList = Space(32000)
			' The API fills the buffer with key=value strings separated by null characters and
			' returns the count of characters copied. A section larger than the 32000-character
			' buffer comes back cut short.
			iRet = GetPrivateProfileSection("DIDS", sList, 32000, szFilePath)
			If iRet > 0 Then
				' Trims the padding so that only the returned characters are split into entries.
				sList = Mid(sList, 1, iRet)
                iParmCount = FieldCount(sList, Chr(0))
				
				' Each null-separated entry is handled in turn.
				For iLoop = 1 To iParmCount
                    sEntry = fieldx(sList, iLoop, Chr(0))
                    ' The key is the text before "=". For example, the entry "0005=PNL" gives the
                    ' key "0005".
                    sKey = fieldx(sEntry, 1, "=")
					' A key starting with an apostrophe is a commented-out line and is skipped.
					If Left(sKey, 1) <> "'" Then
						'load up the table object
						oTable = New clsDTable
						With oTable
							.DID = sKey
							sText = Space(256)
							' The value is read again by key rather than taken from the entry
							' text. A missing or empty value returns 0, and the entry is skipped.
							iRet = GetPrivateProfileString("DIDS", .DID, "", sText, 256, szFilePath)
							
							If iRet > 0 Then
								'success...table might not be in alias list...we'll check
								'if no DBTALIAS, then no table given, so ignore the entry
								
								.DBTALIAS = Mid(sText, 1, iRet)
								sText = Space(256)
								' Second hop: the alias is looked up in ALIASES. With DIDS
								' 0005=PNL and ALIASES PNL=Panel, the object gets DID "0005",
								' DBTALIAS "PNL" and DBTABLE "Panel".
								iRet = GetPrivateProfileString("ALIASES", .DBTALIAS, "", sText, 256, szFilePath)
								If iRet > 0 Then
									.DBTABLE = Mid(sText, 1, iRet)
									'we'll attach db, where name to entry...
									'from the INI
									iRet = .Load(szFilePath)
									' Any failure inside clsDTable.Load ends the whole loop
									' through the error handler.
									If iRet Then Err.Raise(iRet)
									' Upper-casing both sides makes the database match
									' case-insensitive.
									If UCase(.DBNAME) = UCase(szDBNAME) Then
										'add the new table def object to collection
										mCol.Add(oTable, .DBTABLE)
									Else
										'don't add...different database
									End If
								Else
									'don't add...table not in list
								End If
							Else
								'don't add anything...something's wrong.
							End If
						End With 'oTable
                    End If
				Next iLoop
			Else
				'no entries.
			End If
		End If
		Load = 0
LoadExit: 
		' Resume Next keeps the cleanup from jumping back into the handler.
		On Error Resume Next
        oTable = Nothing
        Exit Function
        
LoadError: 
		Load = Err.Number
		
		' Resume clears the error state and still runs the cleanup at LoadExit.
		Resume LoadExit
		
    End Function
	
	
	''' <summary>
	''' Writes definitions with one clsDTable whose properties are overwritten for each table.
	''' Returns 0 or the first error number, and entries already saved stay written.
	''' </summary>
	Public Function Save(ByVal szFilePath As String, ByVal szWhere As String, ByVal szDBNAME As String, Optional ByRef iDbType As Short = 0, Optional ByRef sDbTable As Object = Nothing) As Integer
		On Error GoTo SaveError
		Dim oTable As clsDTable
		Dim i As Short
		Dim iRet As Integer
		
		oTable = New clsDTable
		With oTable
			Select Case iDbType
				Case 0 'ACCESS
					.DBTYPE = "ACCESS"
                    ' For Access, szWhere is split into a drive and a path. "C:\Apps\Db" gives
                    ' DBDRV "C" and DBDIR "\Apps\Db", because character 3 starts after "C:".
                    .DBDRV = Left(szWhere, 1)
                    .DBDIR = Mid(szWhere, 3)
					.DBCONNECTION = "none"
					
				Case 1 'ODBC
					.DBTYPE = "ODBC"
					.DBDRV = ""
					.DBDIR = ""
					' For ODBC, the whole szWhere is kept as the connection string, and drive and
					' directory are blank.
					.DBCONNECTION = szWhere
				Case Else
			End Select
			' The table's drive and directory always copy the database's values.
			.DBTDRV = .DBDRV
			.DBTDIR = .DBDIR
			.DBNAME = szDBNAME
			.APPTYPE = "1"
			If Not IsNothing(sDbTable) Then
				.DBTABLE = sDbTable
				' In single-table mode the alias equals the table name. A name missing from the
				' lookup list gets DID "0040" and description "Undefined".
				.DBTALIAS = .DBTABLE
				.DID = GetTableDID(.DBTABLE)
				.DBDESC = GetTableDescription(.DBTABLE)
				iRet = .Save(szFilePath)
				If iRet Then Err.Raise(iRet)
			Else
				' Writes DIDs 0001 to 0038. The 39th mapping in the lookups is only written here
				' when it is passed as sDbTable.
				For i = 1 To 38
					' Format zero-pads the DID: i = 5 gives "0005". With Option Strict Off, that
					' string converts back to 5 when it is passed to GetTableAlias.
					.DID = VB6.Format(i, "0000")
					.DBTABLE = GetTableAlias(.DID)
					.DBTALIAS = .DBTABLE
					.DBDESC = GetTableDescription(.DBTABLE)
					iRet = .Save(szFilePath)
					' The first failed write stops the loop, and earlier DIDs remain saved.
					If iRet Then Err.Raise(iRet)
				Next i
			End If
			
		End With 'oTable
		Save = 0
SaveExit: 
		On Error Resume Next
        oTable = Nothing
        Exit Function
        
SaveError: 
		Save = Err.Number
		
		Resume SaveExit
		
    End Function
	
	''' <summary>
	''' Case-insensitive name-to-DID lookup, the inverse of GetTableAlias for 1 to 39. "panel"
	''' becomes "PANEL" and returns "0005", and any unlisted name returns "0040".
	''' </summary>
	Public Function GetTableDID(ByVal szTableName As String) As String
		On Error GoTo GetTableDIDError
		
		Select Case UCase(szTableName)
			Case UCase("History")
				GetTableDID = "0001"
			Case UCase("tblLottery")
				GetTableDID = "0002"
			Case UCase("Manufacturers")
				GetTableDID = "0003"
			Case UCase("Operator")
				GetTableDID = "0004"
			Case UCase("Panel")
				GetTableDID = "0005"
			Case UCase("PanelNotes")
				GetTableDID = "0006"
			Case UCase("PNoteTypes")
				GetTableDID = "0007"
			Case UCase("PanelTypes")
				GetTableDID = "0008"
			Case UCase("Template")
				GetTableDID = "0009"
			Case UCase("tblCompare")
				GetTableDID = "0010"
			Case UCase("tblDataLock")
				GetTableDID = "0011"
			Case UCase("impPanel")
				GetTableDID = "0012"
			Case UCase("tblAuthority")
				GetTableDID = "0013"
			Case UCase("tPnlActs")
				GetTableDID = "0014"
			Case UCase("ModemProps")
				GetTableDID = "0015"
			Case UCase("Activity")
				GetTableDID = "0016"
			Case UCase("ActivityTypes")
				GetTableDID = "0017"
			Case UCase("OperatorLinks")
				GetTableDID = "0018"
			Case UCase("ModemSearch")
				GetTableDID = "0019"
			Case UCase("ModemStrings")
				GetTableDID = "0020"
			Case UCase("Master_Report")
				GetTableDID = "0021"
			Case UCase("Sub_Report")
				GetTableDID = "0022"
			Case UCase("LogoIndex")
				GetTableDID = "0023"
			Case UCase("Reports")
				GetTableDID = "0024"
			Case UCase("Panel_Type_ID")
				GetTableDID = "0025"
			Case UCase("tblPRSCheck")
				GetTableDID = "0026"
			Case UCase("CommonStrings")
				GetTableDID = "0027"
			Case UCase("DetectString")
				GetTableDID = "0028"
			Case UCase("HistoryEventGroups")
				GetTableDID = "0029"
			Case UCase("tblHistoryGroupEvents")
				GetTableDID = "0030"
			Case UCase("tSecurity")
				GetTableDID = "0031"
			Case UCase("TimeWindows")
				GetTableDID = "0032"
			Case UCase("WorkList")
				GetTableDID = "0033"
			Case UCase("WorkActions")
				GetTableDID = "0034"
			Case UCase("WorkActionTypes")
				GetTableDID = "0035"
			Case UCase("WorkListAlert")
				GetTableDID = "0036"
			Case UCase("Multilang")
				GetTableDID = "0037"
			Case UCase("PanelHelp")
				GetTableDID = "0038"
			Case UCase("tblEncryptionKey")
				GetTableDID = "0039"
			Case Else
				GetTableDID = "0040"
		End Select
GetTableDIDExit: 
		Exit Function
		
GetTableDIDError: 
		' An error gives an empty string rather than a DID.
		GetTableDID = ""
		
		Resume GetTableDIDExit
        
    End Function
	
	''' <summary>
	''' DID-to-name lookup for 1 to 39, the reverse of GetTableDID. Any other number returns
	''' "Undefined", which Save then stores as the table name.
	''' </summary>
	Public Function GetTableAlias(ByVal iDID As Short) As String
		On Error GoTo GetTableAliasError
		
		Select Case iDID
			Case 1
				GetTableAlias = "History"
			Case 2
				GetTableAlias = "tblLottery"
			Case 3
				GetTableAlias = "Manufacturers"
			Case 4
				GetTableAlias = "Operator"
			Case 5
				GetTableAlias = "Panel"
			Case 6
				GetTableAlias = "PanelNotes"
			Case 7
				GetTableAlias = "PNoteTypes"
			Case 8
				GetTableAlias = "PanelTypes"
			Case 9
				GetTableAlias = "Template"
			Case 10
				GetTableAlias = "tblCompare"
			Case 11
				GetTableAlias = "tblDataLock"
			Case 12
				GetTableAlias = "impPanel"
			Case 13
				GetTableAlias = "tblAuthority"
			Case 14
				GetTableAlias = "tPnlActs"
			Case 15
				GetTableAlias = "ModemProps"
			Case 16
				GetTableAlias = "Activity"
			Case 17
				GetTableAlias = "ActivityTypes"
			Case 18
				GetTableAlias = "OperatorLinks"
			Case 19
				GetTableAlias = "ModemSearch"
			Case 20
				GetTableAlias = "ModemStrings"
			Case 21
				GetTableAlias = "Master_Report"
			Case 22
				GetTableAlias = "Sub_Report"
			Case 23
				GetTableAlias = "LogoIndex"
			Case 24
				GetTableAlias = "Reports"
			Case 25
				GetTableAlias = "Panel_Type_ID"
			Case 26
				GetTableAlias = "tblPRSCheck"
			Case 27
				GetTableAlias = "CommonStrings"
			Case 28
				GetTableAlias = "DetectString"
			Case 29
				GetTableAlias = "HistoryEventGroups"
			Case 30
				GetTableAlias = "tblHistoryGroupEvents"
			Case 31
				GetTableAlias = "tSecurity"
			Case 32
				GetTableAlias = "TimeWindows"
			Case 33
				GetTableAlias = "WorkList"
			Case 34
				GetTableAlias = "WorkActions"
			Case 35
				GetTableAlias = "WorkActionTypes"
			Case 36
				GetTableAlias = "WorkListAlert"
			Case 37
				GetTableAlias = "Multilang"
			Case 38
				GetTableAlias = "PanelHelp"
			Case 39
				GetTableAlias = "tblEncryptionKey"
			Case Else
				GetTableAlias = "Undefined"
		End Select
GetTableAliasExit: 
		Exit Function
		
GetTableAliasError: 
		GetTableAlias = ""
		
		Resume GetTableAliasExit
        
    End Function
	
	''' <summary>
	''' Gives the description text for each name in the shared list, matched case-insensitively.
	''' Unknown names return "Undefined". It is used only by Save.
	''' </summary>
	Private Function GetTableDescription(ByVal szTableName As String) As String
		On Error GoTo GetTableDescriptionError
		
		Select Case UCase(szTableName)
			Case UCase("History")
				GetTableDescription = "History table"
			Case UCase("tblLottery")
				GetTableDescription = "Counters"
			Case UCase("Manufacturers")
				GetTableDescription = "Manufacturers"
			Case UCase("Operator")
				GetTableDescription = "Operators"
			Case UCase("Panel")
				GetTableDescription = "Panel data"
			Case UCase("PanelNotes")
				GetTableDescription = "Panel notes"
			Case UCase("PNoteTypes")
				GetTableDescription = "Panel note types"
			Case UCase("PanelTypes")
				GetTableDescription = "Panel types"
			Case UCase("Template")
				GetTableDescription = "Templates"
			Case UCase("tblCompare")
				GetTableDescription = "Most Recent Com"
			Case UCase("tblDataLock")
				GetTableDescription = "Datalocks"
			Case UCase("impPanel")
				GetTableDescription = "Imported panel data"
			Case UCase("tblAuthority")
				GetTableDescription = "Authority levels"
			Case UCase("tPnlActs")
				GetTableDescription = "Panel account list"
			Case UCase("ModemProps")
				GetTableDescription = "Modem properties"
			Case UCase("Activity")
				GetTableDescription = "Activity table"
			Case UCase("ActivityTypes")
				GetTableDescription = "Activity types"
			Case UCase("OperatorLinks")
				GetTableDescription = "Operator links"
			Case UCase("ModemSearch")
				GetTableDescription = "Modem search table"
			Case UCase("ModemStrings")
				GetTableDescription = "Modem init and reset strings"
			Case UCase("Master_Report")
				GetTableDescription = "Master reports"
			Case UCase("Sub_Report")
				GetTableDescription = "Subreport listings"
			Case UCase("LogoIndex")
				GetTableDescription = "Index for logos"
			Case UCase("Reports")
				GetTableDescription = "Listing of reports"
			Case UCase("Panel_Type_ID")
				GetTableDescription = "Panel type ID"
			Case UCase("tblPRSCheck")
				GetTableDescription = "PRS Check"
			Case UCase("CommonStrings")
				GetTableDescription = "Common modem strings"
			Case UCase("DetectString")
				GetTableDescription = "Detect modem strings"
			Case UCase("HistoryEventGroups")
				GetTableDescription = "History event groups"
			Case UCase("tblHistoryGroupEvents")
				GetTableDescription = "History group events"
			Case UCase("tSecurity")
				GetTableDescription = "Security table"
			Case UCase("TimeWindows")
				GetTableDescription = "Time windows"
			Case UCase("WorkList")
				GetTableDescription = "Work list"
			Case UCase("WorkActions")
				GetTableDescription = "Work list actions"
			Case UCase("WorkActionTypes")
				GetTableDescription = "Work action types"
			Case UCase("WorkListAlert")
				GetTableDescription = "Work list alert"
			Case UCase("Multilang")
				GetTableDescription = "MultiLang table"
			Case UCase("PanelHelp")
				GetTableDescription = "Panel help"
			Case UCase("tblEncryptionKey")
				GetTableDescription = "Encryption keys"
			Case Else
				GetTableDescription = "Undefined"
		End Select
GetTableDescriptionExit: 
		Exit Function
		
GetTableDescriptionError: 
		GetTableDescription = ""
		
		Resume GetTableDescriptionExit
        
    End Function
	
	''' <summary>
	''' Accepts either a 1-based position or a DBTABLE key. A missing entry raises an error that is
	''' swallowed, so the result is Nothing.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As clsDTable
		Get
			On Error GoTo ItemError
			Item = mCol.Item(vntIndexKey)
ItemExit: 
			Exit Property
			
ItemError: 
			Resume ItemExit
        End Get
	End Property
	
	'used when retrieving the number of elements in the
	'collection. Syntax: Debug.Print x.Count
	Public ReadOnly Property Count() As Integer
		Get
			On Error GoTo CountError
			' Reflects only what the last Load added, minus any Remove calls.
			Count = mCol.Count
CountExit: 
			Exit Property
			
CountError: 
			Resume CountExit
        End Get
	End Property


	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Exit Function
	End Function
	
	'used when removing an element from the collection
	'vntIndexKey contains either the Index or Key, which is why
	'it is declared as a Variant
	'Syntax: x.Remove(xyz)
	Public Sub Remove(ByVal vntIndexKey As Object)
		' Removing a missing key or index raises an error that is swallowed, so the call quietly
		' does nothing.
		On Error GoTo RemoveError
        mCol.Remove(vntIndexKey)
RemoveExit:
		Exit Sub
		
RemoveError: 
		Resume RemoveExit
		
	End Sub
	
	
	'UPGRADE_NOTE: Class_Initialize was upgraded to Class_Initialize_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Sub Class_Initialize_Renamed()
		On Error GoTo ClassError
		'creates the collection when this class is created
		mCol = New Collection
ClassExit: 
		Exit Sub
		
ClassError: 
		Resume ClassExit
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		' Runs the initialization so the collection exists before any other member is used.
		Class_Initialize_Renamed()
	End Sub
	
	'UPGRADE_NOTE: Class_Terminate was upgraded to Class_Terminate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Sub Class_Terminate_Renamed()
		On Error GoTo ClassError
		'destroys collection when this class is terminated
		mCol = Nothing
ClassExit: 
		Exit Sub
		
ClassError: 
		Resume ClassExit
		
	End Sub
	
	Protected Overrides Sub Finalize()
		' Runs when the garbage collector finalizes the object and drops the collection reference.
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
