' Holds one table's database settings as public string fields and moves them to and from an
' INI-style profile file through the Windows profile-string API. Callers set DBTABLE first,
' because both Load and Save use it as the section name. Load clears the other fields and refills
' them key by key. Save writes every field and also records two index entries: DID to alias under
' DIDS, and alias to table under ALIASES. Both return zero on success or the number of the error
' that stopped them.
Option Strict Off
Option Explicit On


Class clsDTable

	Private Const mcMODULE_NAME As String = ("clsDTable")
	Public DID As String
	Public DBTYPE As String
	Public DBDRV As String
	Public DBDIR As String
	Public DBTDRV As String
	Public DBTDIR As String
	Public DBNAME As String
	''' <summary>
	''' Serves as the section name for Load and Save as well as being a stored value, and
	''' Reset_Renamed leaves it unchanged.
	''' </summary>
	Public DBTABLE As String
	Public DBTALIAS As String
	Public DBDESC As String
	Public APPTYPE As String
	Public DBCONNECTION As String
	
	''' <summary>
	''' Blanks every field except DBTABLE, so that the Load which follows still knows which section
	''' to read; any error here is ignored.
	''' </summary>
	Public Sub Reset_Renamed()
        On Error Resume Next

            DID = ""
            DBTYPE = ""
            DBDRV = ""
            DBDIR = ""
            DBTDRV = ""
            DBTDIR = ""
            DBNAME = ""
            DBTALIAS = ""
            DBDESC = ""
            APPTYPE = ""
            DBCONNECTION = ""

    End Sub


    ''' <summary>
    ''' Returns 0 when all reads finish, because the function value is never set on that path; any
    ''' runtime error jumps to Load_Error and its number is returned instead. A key missing from the
    ''' file leaves its field empty, since the reset ran first and the default passed to each read
    ''' is empty.
    ''' </summary>
    Public Function Load (ByVal szFilePath As String) As Integer

        On Error GoTo Load_Error


        Call Reset_Renamed()

        Dim szBuf As String
        Dim lRet As Integer

        ' Each read starts from a fresh buffer of 256 spaces. The API writes the value into it and
        ' returns the count of characters copied, so Mid keeps only that prefix: a value "abc"
        ' returns 3 and yields "abc" without the padding. A value longer than the buffer is cut to
        ' fit.
        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "did", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DID = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbtype", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBTYPE = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbdrv", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBDRV = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbdir", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBDIR = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbtdrv", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBTDRV = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbtdir", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBTDIR = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbname", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBNAME = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbtable", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            ' After this assignment, the remaining keys are read from the section named by the new
            ' value of DBTABLE rather than the one the call started with.
            DBTABLE = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbtalias", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBTALIAS = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbdesc", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBDESC = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "apptype", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            APPTYPE = Mid(szBuf, 1, lRet)
        End If

        szBuf = Space(256)
        lRet = GetPrivateProfileString(DBTABLE, "dbconnection", "", szBuf, 256, szFilePath)
        If (lRet > 0) Then
            DBCONNECTION = Mid(szBuf, 1, lRet)
        End If

' The success path and the error path meet here, and Resume has already cleared the pending error
' before the handler is switched off.
Load_NoError:

        On Error GoTo 0
        Exit Function

Load_Error:

        Load = (Err.Number)

        Resume Load_NoError

    End Function

    ''' <summary>
    ''' Writes the two index entries first and then every field into the section named by DBTABLE. A
    ''' zero return from WritePrivateProfileString is turned into a fixed raised error, so the first
    ''' failing write stops the rest and its number is returned. In that case the file may hold only
    ''' some of the keys. The function returns 0 when every write succeeds.
    ''' </summary>
    Public Function Save (ByVal szFilePath As String) As Integer

        On Error GoTo Save_Error

        Dim Result As Integer

        ' The DIDS entry maps DID to the alias and the ALIASES entry maps the alias to the table
        ' name, so a reader can go from DID to alias to section.
        Result = WritePrivateProfileString(("DIDS"), DID, DBTALIAS, szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(("ALIASES"), DBTALIAS, DBTABLE, szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("did"), (DID), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbtype"), (DBTYPE), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbdrv"), (DBDRV), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbdir"), (DBDIR), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbtdrv"), (DBTDRV), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbtdir"), (DBTDIR), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbname"), (DBNAME), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbtable"), (DBTABLE), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbtalias"), (DBTALIAS), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbdesc"), (DBDESC), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("apptype"), (APPTYPE), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If
        Result = WritePrivateProfileString(DBTABLE, ("dbconnection"), (DBCONNECTION), szFilePath)
        If (Result = 0) Then
            Err.Raise(-2147218297)
        End If

Save_NoError:

        On Error GoTo 0
        Exit Function

Save_Error:

        Save = (Err.Number)

        Resume Save_NoError

    End Function

End Class
