' Hands out the next value of a stored counter: reads the counter field from tblLottery, adds one,
' writes it back and returns it through lNextVal. The function result is 0 on success or the error
' number, and every failure is logged before cleanup.
Option Strict Off
Option Explicit On

Friend Class clsLottery

    Private Const mcMODULE_NAME As String = "clsLottery"

    ' list of counters available
    Public Enum CounterNames
        FID = 0 'FileID
    End Enum

    Public Function GetNextCounter(ByVal lCounterID As CounterNames, ByRef lNextVal As Integer) As Integer
        On Error GoTo ErrHandler

        Dim db As DAO.Database
        Dim ds As DAO.Recordset
        Dim sSQL As String
        Const sTABLE As String = "tblLottery"
        Dim lErrNum As Integer
        Dim sFldName As String
        Dim lFpID As Integer
        Dim lNewFpId As Integer


        ' determine the field being updated
        Select Case lCounterID

            Case CounterNames.FID
                sFldName = "FileID"

        End Select

        lErrNum = modDbObj.OpenSecureDB(sTABLE, db)
        If lErrNum <> 0 Then
            Err.Raise(lErrNum)
        End If

        sSQL = "SELECT " & sFldName & " FROM tblLottery"

        ' retry loop
        Do
            ' The recordset is reopened on each pass, so a retry rereads the current value.
            lErrNum = modDbObj.gDbObj.CreateDynaWise(db, ds, sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "tblLottery")
            If lErrNum <> 0 Then
                Err.Raise(-2147218902)
            End If

            lFpID = ds.Fields(sFldName).Value
            lNewFpId = lFpID + 1

            lErrNum = modDbObj.gDbObj.EditDsWise(ds)
            If lErrNum <> 0 Then
                ' Error 3167 closes the recordset and repeats the loop; any other error goes to
                ' the handler.
                If lErrNum = 3167 Then
                    ds.Close()
                Else
                    Err.Raise(lErrNum)
                End If
            End If
        Loop While lErrNum = 3167

        ' If the stored value is 41, 42 is written back and returned.
        ds.Fields(sFldName).Value = lNewFpId

        lErrNum = modDbObj.gDbObj.UpdateDsWise(ds)
        If lErrNum <> 0 Then
            Err.Raise(-2147218901)
        End If

        lNextVal = lNewFpId

        GetNextCounter = 0
ErrExit:
        ' Errors from closing objects that never opened are ignored here, so cleanup cannot
        ' re-enter the handler.
        On Error Resume Next
        ds.Close()
        db.Close()
        ds = Nothing
        db = Nothing
        Exit Function

ErrHandler:
        ' On failure lNextVal is left unchanged, and callers must check for a nonzero result.
        GetNextCounter = Err.Number
        With modRemoteMan.gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "GetNextCounter()", , , , , 10)
            .AddlText = ""
            .LogError()
        End With
        Resume ErrExit
        Resume

    End Function
End Class
