Option Strict Off
Option Explicit On

''' <summary>
''' A panel's account numbers, one per area (table tPnlActs, AreaNumber 1 for the first), and its
''' dial-out phone numbers (table PhoneNumbers, PhoneIndex 1 for the first).
''' </summary>
Friend Class clsAcctNumbers
	Private Const mcMODULE_NAME As String = "clsAcctNumbers"

	''' <summary>
	''' Replaces the panel's account rows with one per element of vAccts (a single value counts as
	''' one, Nothing as none), and its phone rows the same way when vPhones is given. Returns 0 or
	''' the error number.
	''' </summary>
	Public Function UpdateAcctNumberDatabase(ByVal szGUID As String, ByVal vAccts As Object, Optional ByVal vPhones As Object = Nothing) As Integer
		Dim db As DAO.Database

		On Error GoTo ErrHandler

		UpdateAcctNumberDatabase = OpenSecureDB(TBL_PANELACCOUNTS, db)
		If UpdateAcctNumberDatabase Then Err.Raise(UpdateAcctNumberDatabase)
		WriteList(db, TBL_PANELACCOUNTS, "AreaNumber", "AccountID", szGUID, vAccts)
		If Not vPhones Is Nothing Then WriteList(db, TBL_PHONENUMBERS, "PhoneIndex", "PhoneNumber", szGUID, vPhones)
		UpdateAcctNumberDatabase = 0

ErrExit:
		On Error Resume Next
		db.Close()
		db = Nothing
		Exit Function

ErrHandler:
		UpdateAcctNumberDatabase = Err.Number
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "UpdateAcctNumberDatabase()", , , , , gWarningLevel)
			.AddlText = szGUID
			.LogError()
		End With
		Resume ErrExit
	End Function

	''' <summary>
	''' Puts the account number of the panel's first area into sAcct; with none, sAcct is unchanged.
	''' Returns 0 or the error number.
	''' </summary>
	Public Function FindAcctNumberDatabase(ByVal szGUID As String, ByRef sAcct As String) As Integer
		Dim db As DAO.Database
		Dim rs As DAO.Recordset

		On Error GoTo ErrHandler

		FindAcctNumberDatabase = OpenSecureDB(TBL_PANELACCOUNTS, db, True)
		If FindAcctNumberDatabase Then Err.Raise(FindAcctNumberDatabase)
		If gDbObj.CreateDynaWise(db, rs, "SELECT * FROM tPnlActs ORDER BY AreaNumber", DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_PANELACCOUNTS, DAO.RecordsetOptionEnum.dbReadOnly) Then Err.Raise(-2147218902)
		Do Until rs.EOF
			If rs.Fields("PanelGUID").Value = szGUID Then
				sAcct = "" & rs.Fields("AccountID").Value
				Exit Do
			End If
			rs.MoveNext()
		Loop
		FindAcctNumberDatabase = 0

ErrExit:
		On Error Resume Next
		rs.Close()
		db.Close()
		rs = Nothing
		db = Nothing
		Exit Function

ErrHandler:
		FindAcctNumberDatabase = Err.Number
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "FindAcctNumberDatabase()", , , , , gWarningLevel)
			.AddlText = szGUID
			.LogError()
		End With
		Resume ErrExit
	End Function

	' Replaces the panel's rows in sTable by one row per element of vList, numbered from 1 in
	' sIndexCol. Errors are raised to the caller.
	Private Sub WriteList(ByVal db As DAO.Database, ByVal sTable As String, ByVal sIndexCol As String, ByVal sValueCol As String, ByVal szGUID As String, ByVal vList As Object)
		Dim rs As DAO.Recordset
		Dim i As Integer

		If vList Is Nothing Then
			vList = New Object() {}
		ElseIf Not IsArray(vList) Then
			vList = New Object() {vList}
		End If
		If gDbObj.CreateDynaWise(db, rs, sTable, DAO.RecordsetTypeEnum.dbOpenDynaset, sTable, 0) Then Err.Raise(-2147218902)
		Do Until rs.EOF
			If rs.Fields("PanelGUID").Value = szGUID Then
				If gDbObj.DeleteDsWise(rs, 0, "") Then Err.Raise(-2147218903)
			End If
			rs.MoveNext()
		Loop
		For i = 0 To UBound(vList) - LBound(vList)
			If gDbObj.AddNewDsWise(rs, 2, "") Then Err.Raise(-2147218901)
			rs.Fields("PanelGUID").Value = szGUID
			rs.Fields(sIndexCol).Value = i + 1
			rs.Fields(sValueCol).Value = vList(LBound(vList) + i)
			If gDbObj.UpdateDsWise(rs, 2, "") Then Err.Raise(-2147218901)
		Next
		rs.Close()
	End Sub
End Class
