' Copies every datalock row into the comm settings, the panel's own datalock first, and returns 0
' on success or the logged error number on failure.
Option Strict Off
Option Explicit On

Module modDatalock
	
	Private Const mcMODULE_NAME As String = "modDatalock"
	
	Public Function AddDatalocks(ByRef db As DAO.Database, ByRef CSettings As NET_RpsTLB.ICommSettings, ByVal CPanel As clsPanel) As Integer
		
		Dim rs As DAO.Recordset
        Dim lReturn As Integer

        On Error GoTo PROC_ERR
        ' A nonzero result means the open failed, so an error is raised to reach the handler
        ' below.
        lReturn = gDbObj.CreateDynaWise(db, rs, TBL_DATALOCK, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_DATALOCK, DAO.RecordsetOptionEnum.dbReadOnly)
        If lReturn Then
            Err.Raise(vbObjectError + 2602, , )
        End If

        ' An empty table adds nothing, not even the panel's datalock.
        If rs.RecordCount > 0 Then
            Dim objCrypt As Object
            objCrypt = CreateObject("BRATEZA.Encryption.CCrypt")
            'add control datalock if it exists in this panel
            rs.FindFirst("ID=" & CPanel.iDatalockID)
            ' If the panel's ID has no row, it is still added with an empty name, type 2 and value
            ' -1.
            If rs.NoMatch Then
                CSettings.AddDataLock(CPanel.iDatalockID, "", 2, -1)
            Else
                CSettings.AddDataLock(CPanel.iDatalockID, "" & rs.Fields("Name").Value, rs.Fields("Type").Value, objCrypt.DecryptString(rs.Fields("Value").Value))
            End If

            'add all other datalocks
            rs.MoveFirst()
            Do

                If rs.Fields("ID").Value <> CPanel.iDatalockID Then
                    CSettings.AddDataLock(rs.Fields("ID").Value, "" & rs.Fields("Name").Value, rs.Fields("Type").Value, objCrypt.DecryptString(rs.Fields("Value").Value))
                End If

                rs.MoveNext()
            Loop Until rs.EOF


        End If

        AddDatalocks = 0

PROC_EXIT:
        ' rs may be Nothing if opening failed, so errors during cleanup are ignored.
        On Error Resume Next
        'close and deallocate the recordset
        rs.Close()
        rs = Nothing
        Exit Function

PROC_ERR:
        AddDatalocks = Err.Number
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "AddDatalocks()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.LogError()
        Resume PROC_EXIT
        Resume
    End Function
	
End Module
