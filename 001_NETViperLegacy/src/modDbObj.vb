Option Strict Off
Option Explicit On

''' <summary>
''' The database: one file, RPS.db, in the data directory gPIFDataDir (registry RPS\Setup\PIFDataDir),
''' holding every table. InitDbObj makes gDbObj and, when the file is missing, builds it from the
''' schema embedded in this assembly (Database\RPS.sql, resource "RPS.sql").
''' </summary>
Module modDbObj
	Private Const mcMODULE_NAME As String = "modDbObj"
	Public Const DB_FILE As String = "RPS.db"

	Public gDbObj As clsDbObj

	''' <summary>
	''' Returns 0 or the error number. The schema's statements each end with ";" at a line end.
	''' </summary>
	Public Function InitDbObj() As Integer
		Dim db As DAO.Database
		Dim sSQL As String

		On Error GoTo InitDbObj_Error

		gDbObj = New clsDbObj
		If Not IO.File.Exists(gPIFDataDir & "\" & DB_FILE) Then
			IO.Directory.CreateDirectory(gPIFDataDir)
			db = DAODBEngine_definst.CreateDatabase(gPIFDataDir & "\" & DB_FILE, DAO.LanguageConstants.dbLangGeneral)
			sSQL = New IO.StreamReader(GetType(clsDbObj).Assembly.GetManifestResourceStream("RPS.sql")).ReadToEnd()
			For Each sSQL In Split(Replace(sSQL, vbCr, ""), ";" & vbLf)
				If Trim(sSQL) <> "" Then db.Execute(sSQL)
			Next
		End If
		InitDbObj = 0

InitDbObj_Resume:
		On Error Resume Next
		db.Close()
		Exit Function

InitDbObj_Error:
		InitDbObj = Err.Number
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "InitDbObj()", , , , , gWarningLevel)
		gErrObj.AddlText = gPIFDataDir & "\" & DB_FILE & ": " & Err.Description
		gErrObj.LogError()
		Resume InitDbObj_Resume
	End Function

	''' <summary>
	''' Opens the database that holds sTable into db. Returns 0 or the error number.
	''' </summary>
	Public Function OpenSecureDB(ByVal sTable As String, ByRef db As DAO.Database, Optional ByVal bReadOnly As Boolean = False) As Integer
		On Error GoTo OpenSecureDB_Error

		db = DAODBEngine_definst.OpenDatabase(gPIFDataDir & "\" & DB_FILE, False, bReadOnly)
		OpenSecureDB = 0
		Exit Function

OpenSecureDB_Error:
		OpenSecureDB = Err.Number
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "OpenSecureDB()", , , , , gWarningLevel)
		gErrObj.AddlText = sTable & ": " & Err.Description
		gErrObj.LogError()
	End Function
End Module

''' <summary>
''' Recordset and SQL calls that return 0 or the DAO error number (e.g. 3167 when another user
''' deleted the record) instead of raising. The number and text after the recordset are the
''' caller's recordset type (kept for the callers) and a note for the error log.
''' </summary>
Friend Class clsDbObj
	Private Const mcMODULE_NAME As String = "clsDbObj"

	''' <summary>
	''' Opens sSource (a table name or a SELECT) on db into rs; iOptions 4 makes it read-only.
	''' </summary>
	Public Function CreateDynaWise(ByRef db As DAO.Database, ByRef rs As DAO.Recordset, ByVal sSource As String, ByVal iType As Integer, ByVal sTable As String, Optional ByVal iOptions As Integer = 0) As Integer
		On Error GoTo ErrHandler
		rs = db.OpenRecordset(sSource, iType, iOptions)
		Exit Function
ErrHandler:
		CreateDynaWise = LogError("CreateDynaWise()", sSource)
	End Function

	Public Function AddNewDsWise(ByRef rs As DAO.Recordset, Optional ByVal iType As Integer = DAO.RecordsetTypeEnum.dbOpenDynaset, Optional ByVal sText As String = "") As Integer
		On Error GoTo ErrHandler
		rs.AddNew()
		Exit Function
ErrHandler:
		AddNewDsWise = LogError("AddNewDsWise()", sText)
	End Function

	Public Function EditDsWise(ByRef rs As DAO.Recordset, Optional ByVal iType As Integer = DAO.RecordsetTypeEnum.dbOpenDynaset, Optional ByVal sText As String = "") As Integer
		On Error GoTo ErrHandler
		rs.Edit()
		Exit Function
ErrHandler:
		EditDsWise = LogError("EditDsWise()", sText)
	End Function

	Public Function UpdateDsWise(ByRef rs As DAO.Recordset, Optional ByVal iType As Integer = DAO.RecordsetTypeEnum.dbOpenDynaset, Optional ByVal sText As String = "") As Integer
		On Error GoTo ErrHandler
		rs.Update()
		Exit Function
ErrHandler:
		UpdateDsWise = LogError("UpdateDsWise()", sText)
	End Function

	Public Function DeleteDsWise(ByRef rs As DAO.Recordset, Optional ByVal iType As Integer = 0, Optional ByVal sText As String = "") As Integer
		On Error GoTo ErrHandler
		rs.Delete()
		Exit Function
ErrHandler:
		DeleteDsWise = LogError("DeleteDsWise()", sText)
	End Function

	''' <summary>
	''' Runs an action query (INSERT, UPDATE, DELETE) on db; lRecordsAffected gets its row count.
	''' </summary>
	Public Function ExecuteDbWise(ByRef db As DAO.Database, ByVal iType As Integer, ByVal sText As String, ByVal sSQL As String, ByRef lRecordsAffected As Integer, Optional ByVal iOptions As Integer = 0) As Integer
		On Error GoTo ErrHandler
		db.Execute(sSQL, iOptions)
		lRecordsAffected = db.RecordsAffected
		Exit Function
ErrHandler:
		ExecuteDbWise = LogError("ExecuteDbWise()", sSQL)
	End Function

	' Logs the current error with sText and returns its number.
	Private Function LogError(ByVal sProc As String, ByVal sText As String) As Integer
		LogError = Err.Number
		sText = sText & ": " & Err.Description
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, sProc, , , , , gWarningLevel)
		gErrObj.AddlText = sText
		gErrObj.LogError()
	End Function
End Class
