''' <summary>
''' Holds one operator record in public fields and moves it to and from the "Operator" table,
''' matching rows by GUID through the gDbObj helpers. Load, Save and Delete each use the caller's
''' recordset if one is passed; otherwise they open their own database and recordset and close them
''' in Cleanup. Load also builds the lock-file name from the user name and computer name, so it must
''' run before LockRecord can create that file in gLockDir. A held lock is released by
''' LockRecord(False) or when the object is finalized. Each public function returns 0 on success or
''' the error number, logging failures through gErrObj.
''' </summary>
Friend Class clsOperator
	Private Const mcMODULE_NAME As String = "clsOperator"
	
	Public szGUID As String
	Public szAddress As String
	Public szCity As String
	Public szDescription As String
	Public szUserName As String
	Public szName As String
	Public szPassword As String
	Public szPhone As String
	Public szNote As String
	Public szState As String
	Public szZipCode As String
	Public dCreateDate As Date
	Public dLastModified As Date
	Public iAuthorityLevel As Short
	Public bActive As Boolean
	Public bBuiltIn As Boolean
	
	''' <summary>
	''' mLocked becomes True only after the lock file opened and the GUID was written; mLockFN is
	''' the file number for that file, and mLockFileName is set only by Load.
	''' </summary>
	Private mLocked As Boolean
	Private mLockFN As Short
	Private mLockFileName As String
	Private Const LOCK_EXT As String = ".usr"
	
	''' <summary>
	''' A new operator starts active until bActive is changed or overwritten by Load or Copy.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		On Error GoTo Err_Renamed
		
		bActive = True
		
Cleanup: 
		On Error Resume Next
		Exit Sub
		
Err_Renamed: 
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "Class_Initialize()", , , , , 10)
			.AddlText = ""
			.LogError()
			.Clear()
		End With
		Resume Cleanup
		Resume
	End Sub
	
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	'UPGRADE_NOTE: Class_Terminate was upgraded to Class_Terminate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Sub Class_Terminate_Renamed()
		On Error Resume Next
		' Only a held lock is released: file number 0 would close every open file.
		If Not mLocked Then Exit Sub
		CloseLockFile(mLockFN)
		
		Kill(gLockDir & "\" & mLockFileName)
	End Sub
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
	
	''' <summary>
	''' With True, the lock is granted when gUserLocks is -1 (no limit) or the number of existing
	''' lock files is below it. For example, with gUserLocks 5 and five files present it is refused
	''' and returns -2147218148. With False, it closes and deletes this object's own file, and
	''' mLocked ends False.
	''' </summary>
	Public Function LockRecord(ByVal bLockState As Boolean) As Integer
		On Error GoTo Err_Renamed
		
		Dim szFileName As String
		Dim iLockCount As Integer
		Dim bOKToLock As Boolean
		Dim iTmp As Integer
		
		bOKToLock = False
		
		If bLockState = True Then
			' find out how many locks currently exist
			CleanLockDirectory()
			
			If gUserLocks <> -1 Then
				' Dir with a pattern starts the listing, and each Dir() without arguments returns
				' the next match until it returns "".
				szFileName = Dir(gLockDir & "\*" & LOCK_EXT)
				While szFileName <> ""
					iLockCount = iLockCount + 1
					szFileName = Dir()
				End While
			End If
			
			If gUserLocks = -1 Or gUserLocks > iLockCount Then
				' create new lock file
				mLockFN = FreeFile
				' The open error is captured in iTmp instead of jumping to Err_Renamed, so a
				' failed open ends as the refusal code, not as a logged error.
				On Error Resume Next
				OpenLockFile(mLockFN, gLockDir & "\" & mLockFileName)
				
				iTmp = Err.Number
				On Error GoTo Err_Renamed
				If iTmp = 0 Then
					' The lock file's content is this operator's GUID.
					FilePut(mLockFN, szGUID)
					bOKToLock = True
				End If
			End If
		Else
			On Error Resume Next
			If mLocked Then CloseLockFile(mLockFN)
			
			If mLocked Then Kill(gLockDir & "\" & mLockFileName)
			On Error GoTo Err_Renamed
		End If
		
		mLocked = bOKToLock
		
		If bLockState = True And bOKToLock = False Then
			LockRecord = -2147218148
		Else
			LockRecord = 0
		End If
		
Cleanup: 
		On Error Resume Next
		Exit Function
		
Err_Renamed: 
		LockRecord = Err.Number
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "LockRecord()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume Cleanup
		Resume
	End Function
	
	''' <summary>
	''' A GUID with no matching row is not an error, and the function still returns 0.
	''' </summary>
	Public Function Delete(Optional ByRef  rs As DAO.Recordset = Nothing) As Integer
		On Error GoTo Err_Renamed
		
		Dim rsOp As DAO.Recordset
		Dim db As DAO.Database
		Dim iStatus As Integer
		Dim szTName As String
		Dim eTType As Short
		
		If rs Is Nothing Then
			szTName = "Operator"
			iStatus = OpenSecureDB(szTName, db, False)
			If iStatus Then
				Err.Raise(iStatus)
			End If
			
			eTType = 2
			iStatus = gDbObj.CreateDynaWise(db, rsOp, szTName, eTType, szTName, 0)
			If iStatus Then
				Err.Raise(-2147218902)
			End If
		Else
			rsOp = rs
		End If
		
		' Doubling single quotes keeps the GUID inside the literal; a'b becomes '[GUID] = 'a''b''.
		rsOp.FindFirst("[GUID] = '" & Replace(szGUID, "'", "''") & "'")
		If rsOp.NoMatch = False Then
			eTType = 0
			iStatus = gDbObj.DeleteDsWise(rsOp, eTType, "Delete")
			If iStatus Then
				Err.Raise(iStatus)
			End If
			
		End If
		
		Delete = 0
		
Cleanup: 
		On Error Resume Next
		
		' Cleanup runs after success and after errors. Resume Next lets closing a database that
		' was never opened pass, and a recordset supplied by the caller is left open.
		If rs Is Nothing Then rsOp.Close()
		db.Close()
		rsOp = Nothing
		db = Nothing
		
		Exit Function
		
Err_Renamed: 
		Delete = Err.Number
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "Delete()", , , , , 10)
			.AddlText = ""
			.LogError()
		End With
		Resume Cleanup
		Resume
	End Function
	
	''' <summary>
	''' Updates the matching row if the GUID is found; otherwise it inserts a new row.
	''' </summary>
	Public Function Save(Optional ByRef  rs As DAO.Recordset = Nothing) As Integer
		On Error GoTo Err_Renamed
		Dim rsOp As DAO.Recordset
		Dim db As DAO.Database
		Dim iStatus As Integer
		Dim szTName As String
		Dim eTType As Short
		
		Save = 0
		
		If rs Is Nothing Then
			szTName = "Operator"
			iStatus = OpenSecureDB(szTName, db, False)
			If iStatus Then
				Err.Raise(iStatus)
			End If
			
			eTType = 2
			iStatus = gDbObj.CreateDynaWise(db, rsOp, szTName, eTType, szTName, 0)
			If iStatus Then
				Err.Raise(-2147218902)
			End If
		Else
			rsOp = rs
		End If
		
		rsOp.FindFirst("[GUID] = '" & Replace(szGUID, "'", "''") & "'")
		If rsOp.NoMatch Then
			' A new row always gets a fresh GUID from GetGUID, replacing any szGUID that did not
			' match, and the new value is written back to szGUID.
			iStatus = GetGUID(szGUID)
			If iStatus Then
				Err.Raise(iStatus)
			End If
			eTType = 2
			iStatus = gDbObj.AddNewDsWise(rsOp, eTType, "")
			If iStatus Then
				Err.Raise(iStatus)
			End If
		Else
			eTType = 2
			iStatus = gDbObj.EditDsWise(rsOp, eTType, "")
			If iStatus Then
				Err.Raise(iStatus)
			End If
		End If
		
		rsOp.Fields("GUID").Value = szGUID
		rsOp.Fields("Name").Value = szName
		' Prefixing "" turns a Nothing string into an empty string before it is stored.
		rsOp.Fields("Description").Value = "" & szDescription
		rsOp.Fields("Address").Value = "" & szAddress
		rsOp.Fields("City").Value = "" & szCity
		rsOp.Fields("State").Value = "" & szState
		rsOp.Fields("ZipCode").Value = "" & szZipCode
		rsOp.Fields("UserName").Value = "" & szUserName
		rsOp.Fields("Password").Value = "" & szPassword
		rsOp.Fields("Phone").Value = "" & szPhone
		rsOp.Fields("Notes").Value = "" & szNote
		rsOp.Fields("CreateDate").Value = dCreateDate
		rsOp.Fields("LastModified").Value = dLastModified
		rsOp.Fields("AuthorityLevel").Value = iAuthorityLevel
		' BuiltIn is not among the written columns; Load reads it, but Save leaves the stored
		' value as it is.
		rsOp.Fields("Active").Value = bActive
		
		eTType = 2
		' Any failure status from the update is replaced by the fixed code -2147218901.
		iStatus = gDbObj.UpdateDsWise(rsOp, eTType, "")
		If iStatus Then
			Err.Raise(-2147218901)
		End If
		
		Save = 0
		
Cleanup: 
		On Error Resume Next
		If rs Is Nothing Then rsOp.Close()
		db.Close()
		rsOp = Nothing
		db = Nothing
		
		Exit Function
		
Err_Renamed: 
		Save = Err.Number
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "Save()", , , , , 10)
			.AddlText = ""
			.LogError()
		End With
		Resume Cleanup
		Resume
	End Function
	
	''' <summary>
	''' Uses a read-only recordset when it opens its own. If no row matches the GUID, it raises
	''' -2147220498, which becomes the return value.
	''' </summary>
	Public Function Load(Optional ByRef  rs As DAO.Recordset = Nothing) As Integer
		On Error GoTo Err_Renamed
		Dim rsOp As DAO.Recordset
		Dim db As DAO.Database
		Dim iStatus As Integer
		Dim szTName As String
		Dim eTType As Short
		
		If rs Is Nothing Then
			szTName = "Operator"
			iStatus = OpenSecureDB(szTName, db, False)
			If iStatus Then
				Err.Raise(iStatus)
			End If
			
			eTType = 2
			iStatus = gDbObj.CreateDynaWise(db, rsOp, szTName, eTType, szTName, DAO.RecordsetOptionEnum.dbReadOnly)
			If iStatus Then
				Err.Raise(-2147218902)
			End If
		Else
			rsOp = rs
		End If
		
		rsOp.FindFirst("[GUID] = '" & Replace(szGUID, "'", "''") & "'")
		If rsOp.NoMatch = False Then
			szGUID = rsOp.Fields("GUID").Value
			' Prefixing "" turns a Null column into an empty string, because assigning Null
			' directly to a String would fail.
			szName = "" & rsOp.Fields("Name").Value
			szDescription = "" & rsOp.Fields("Description").Value
			szAddress = "" & rsOp.Fields("Address").Value
			szCity = "" & rsOp.Fields("City").Value
			szState = "" & rsOp.Fields("State").Value
			szZipCode = "" & rsOp.Fields("ZipCode").Value
			szUserName = "" & rsOp.Fields("UserName").Value
			szPassword = "" & rsOp.Fields("Password").Value
			szPhone = "" & rsOp.Fields("Phone").Value
			szNote = "" & rsOp.Fields("Notes").Value
			dLastModified = rsOp.Fields("LastModified").Value
			dCreateDate = rsOp.Fields("CreateDate").Value
			iAuthorityLevel = rsOp.Fields("AuthorityLevel").Value
			bBuiltIn = rsOp.Fields("BuiltIn").Value
			bActive = rsOp.Fields("Active").Value
			' For example, user name "Admin" on computer "PC1" gives "admin@pc1~.usr". Lowercasing
			' makes the name the same whatever case the user name and computer name use.
			mLockFileName = LCase(szUserName) & "@" & LCase(gComputerName) & "~" & LOCK_EXT
			CleanLockDirectory()
		Else
			
			Err.Raise(-2147220498)
			
		End If
		
		Load = 0
		
Cleanup: 
		On Error Resume Next
		If rs Is Nothing Then rsOp.Close()
		db.Close()
		rsOp = Nothing
		db = Nothing
		
		Exit Function
		
Err_Renamed: 
		Load = Err.Number
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "Load()", , , , , 10)
			.AddlText = ""
			.LogError()
		End With
		Resume Cleanup
		Resume
	End Function
	
	''' <summary>
	''' Copies every data field except szGUID and leaves the lock state alone. A later Save on this
	''' object therefore updates or creates this object's own row, not the source's.
	''' </summary>
	Public Function Copy( ByRef  opSource As clsOperator) As Integer
		On Error GoTo Err_Renamed
		
		With opSource
			szUserName = .szUserName
			szName = .szName
			szDescription = .szDescription
			szAddress = .szAddress
			szCity = .szCity
			szState = .szState
			szZipCode = .szZipCode
			szPassword = .szPassword
			szPhone = .szPhone
			szNote = .szNote
			dCreateDate = .dCreateDate
			dLastModified = .dLastModified
			iAuthorityLevel = .iAuthorityLevel
			bBuiltIn = .bBuiltIn
			bActive = .bActive
		End With
		
		Copy = 0
		
Cleanup: 
		On Error Resume Next
		Exit Function
		
Err_Renamed: 
		Copy = Err.Number
		With gErrObj
			.Add(CStr(Err.Number), , , , Today(), TimeOfDay(), , mcMODULE_NAME, "Copy()", , , , , 10)
			.AddlText = ""
			.LogError()
		End With
		Resume Cleanup
		Resume
	End Function
End Class
