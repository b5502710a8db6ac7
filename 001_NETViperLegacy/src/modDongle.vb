' Checks for an attached hardware key by two independent methods and reports failure through the
' shared gErrObj. InitDongleVariables must run first, because it fills the module fields with one
' of two constant sets chosen by a registry setting, and both checks compare against those fields.
' ValidateDongle tries the SSQUERY-based check and falls back to the RNBOspro-based check only
' when the first fails, so either one passing is enough. Each check sends the same fixed string to
' the key and compares the answer with the expected value for the chosen set.
Option Strict Off
Option Explicit On

Imports NET_RpsTLB
Imports VB = Microsoft.VisualBasic
Module modDongle

    Private Const mcMODULE_NAME As String = ("modDongle")
    Private Const API_PACKET_SZ As Short = 4112
    Private Const SPRO_MAX_QUERY_SIZE As Short = 56
    Private Const mcUNCODED_STRING As String = "MothersDehydratedMilk"

    ''' <summary>
    ''' The VBFixedArray attribute alone does not allocate the array, so Initialize must be called
    ''' before Data is passed to any RNBOspro call.
    ''' </summary>
    Private Structure APIPACKET
        <VBFixedArray(API_PACKET_SZ - 1)> Public Data() As Byte
        Public Sub Initialize()
            ReDim Data(API_PACKET_SZ - 1)
        End Sub
    End Structure

    Private Structure DATAQUERY
        <VBFixedArray(SPRO_MAX_QUERY_SIZE - 1)> Public Data() As Byte
        Public Sub Initialize()
            ReDim Data(SPRO_MAX_QUERY_SIZE - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' These are filled only by InitDongleVariables; a check run before it compares against empty
    ''' strings and zeros.
    ''' </summary>
    Private mcDONGLE1_FAMILY_CODE_1 As String
    Private mcDONGLE1_FAMILY_CODE_2 As String
    Private mcDONGLE1_EXPECTED_RESULT As Integer

    Private mcDONGLE2_DEVELOPER_ID As Integer
    Private mcDONGLE2_ADDRESS As Short
    Private mcDONGLE2_EXPECTED_RESULT As String


    Public Function InitDongleVariables() As Integer
        On Error GoTo Init_DongleVariables_Error

        ' A setting of "1" selects the first constant set, while any other value, including the
        ' "0" default passed here, selects the second.
        If ReadFromRegistry("RPS", "Setup", "RPSType", "0") = "1" Then
            mcDONGLE1_FAMILY_CODE_1 = "3A"
            mcDONGLE1_FAMILY_CODE_2 = "4B"
            mcDONGLE1_EXPECTED_RESULT = -2126

            mcDONGLE2_DEVELOPER_ID = -30549
            mcDONGLE2_ADDRESS = 58
            mcDONGLE2_EXPECTED_RESULT = "BF63FC8097607BA2194600ACCDD228E0BE824A17F7"
        Else
            mcDONGLE1_FAMILY_CODE_1 = "3B"
            mcDONGLE1_FAMILY_CODE_2 = "4H"
            mcDONGLE1_EXPECTED_RESULT = 32645

            mcDONGLE2_DEVELOPER_ID = 28626
            mcDONGLE2_ADDRESS = 58
            mcDONGLE2_EXPECTED_RESULT = "3E84C4C52390F236F53E5DC97A92C660FF706214ED"
        End If

Init_DongleVariables_NoError:

        On Error GoTo 0
        Exit Function

Init_DongleVariables_Error:

        ' On error the number is returned and, when gErrObj exists, the error is added, shown and
        ' logged.
        InitDongleVariables = Err.Number

        If (gErrObj Is Nothing = False) Then
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "InitDongleVariables()", , , , , gWarningLevel) : gErrObj.AddlText = "" : gErrObj.MsgBox_Renamed() : gErrObj.LogError()
        End If

        Resume Init_DongleVariables_NoError

    End Function

    ''' <summary>
    ''' Returns 0 when either check passes. When both fail, the second check's error is raised,
    ''' reported through gErrObj when one exists, and its number is returned.
    ''' </summary>
    Public Function ValidateDongle() As Integer

        On Error GoTo Validate_Dongle_Error

        Dim rc As Integer

        rc = ValidateDongle1()
        If (rc <> 0) Then
            rc = ValidateDongle2()
            If (rc <> 0) Then
                Err.Raise(rc)
            End If
        End If

Validate_Dongle_NoError:

        On Error GoTo 0
        Exit Function

Validate_Dongle_Error:

        ValidateDongle = (Err.Number)

        If (gErrObj Is Nothing = False) Then
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ValidateDongle()", , , , , gWarningLevel) : gErrObj.AddlText = "" : gErrObj.MsgBox_Renamed() : gErrObj.LogError()
        End If

        Resume Validate_Dongle_NoError

    End Function

    ''' <summary>
    ''' Returns 0 on success or the error number on failure. The handler resumes at the NoError
    ''' label, so CLOSE_SENT runs on every path, including when OPEN_SENT itself failed.
    ''' </summary>
    Private Function ValidateDongle1() As Integer

        On Error GoTo Validate_Dongle1_Error

        Dim rc As Short
        Dim Result As Short

        rc = OPEN_SENT()
        If (rc = 0) Then
            Err.Raise(-2147218702)
        End If
        ' The results of these two calls are not checked; only the third query's result decides
        ' the outcome.
        SSQUERY(mcDONGLE1_FAMILY_CODE_1, 2)
        SSQUERY(mcDONGLE1_FAMILY_CODE_2, 2)
        ' SSQUERY takes the byte count as a Short, hence the conversion of the string length.
        Result = CType(Len(mcUNCODED_STRING), Short)
        rc = SSQUERY(mcUNCODED_STRING, Result)
        If (rc <> mcDONGLE1_EXPECTED_RESULT) Then
            Err.Raise(-2147218703)
        End If

Validate_Dongle1_NoError:
        rc = CLOSE_SENT()
        On Error GoTo 0
        Exit Function

Validate_Dongle1_Error:

        ValidateDongle1 = (Err.Number)

        Resume Validate_Dongle1_NoError

    End Function

    Private Function ValidateDongle2() As Integer

        Dim Packet As APIPACKET
        Dim inQuery As DATAQUERY
        Dim outQuery As DATAQUERY
        Dim szResult As String
        Dim Lclproc As String

        Packet.Initialize()
        inQuery.Initialize()
        outQuery.Initialize()

        On Error GoTo Validate_Dongle2_Error

        Lclproc = "RNBOsproFormatPacket"
        Dim rc As Short
        rc = RNBOsproFormatPacket(Packet.Data, 4096)
        If (rc <> 0) Then
            Err.Raise(-2147218702)
        End If

        Lclproc = "RNBOsproInitialize"
        rc = RNBOsproInitialize(Packet.Data)
        If (rc <> 0) Then
            Err.Raise(-2147218702)
        End If

        ' fInit becomes True only once RNBOsproInitialize has succeeded; because a local starts as
        ' False, an error before this point skips the license release below.
        Dim fInit As Boolean
        fInit = True

        Dim strLen As Short
        Dim Lp As Short
        Dim Response32 As Integer

        strLen = CType(Len(mcUNCODED_STRING), Short)

        Lclproc = "RNBOsproFindFirstUnit"
        rc = RNBOsproFindFirstUnit(Packet.Data, mcDONGLE2_DEVELOPER_ID)
        If (rc <> 0) Then
            Err.Raise(-2147218702)
        End If

        ' Copies each character code into the query buffer. The string must fit the 56-byte
        ' buffer, or the index raises an error that is reported as a failed check.
        For Lp = 0 To strLen - 1
            inQuery.Data(Lp) = Asc(Mid$(mcUNCODED_STRING, Lp + 1, 1))
        Next Lp

        Lclproc = "RNBOsproQuery"
        ' strLen is passed as the query length, and the same number of bytes is read back from
        ' outQuery.
        rc = RNBOsproQuery(Packet.Data, mcDONGLE2_ADDRESS, inQuery.Data, outQuery.Data, Response32, strLen)
        If (rc <> 0) Then
            Err.Raise(-2147218703)
        Else
            For Lp = 0 To strLen - 1
                szResult = szResult & Chr(outQuery.Data(Lp))
            Next Lp
            Lclproc = "Compare Dongle Result & Expected Result"
            ' The response bytes become characters and are hex-encoded, and the text must match
            ' the expected string exactly, including case, since Hex returns upper-case digits.
            If (StringToHex(szResult) <> mcDONGLE2_EXPECTED_RESULT) Then
                Err.Raise(-2147218703)
            End If
        End If

Validate_Dongle2_NoError:

        ' Reached on both the success and the error path, so the license is released whenever
        ' initialization succeeded.
        If (fInit = True) Then
            rc = RNBOsproReleaseLicense(Packet.Data, 0, 0)
        End If

        On Error GoTo 0
        Exit Function

Validate_Dongle2_Error:

        ValidateDongle2 = (Err.Number)

        Resume Validate_Dongle2_NoError

    End Function

    ''' <summary>
    ''' Converts each character to its character code in hex and joins the results, giving codes
    ''' below 15 a leading zero: code 10 gives "0A" and code 200 gives "C8". Any error is ignored,
    ''' and the partial result is returned.
    ''' </summary>
    Private Function StringToHex(ByVal szValue As String) As String

        'FUNCTION ASSUMES THAT THE WHOLE STRING IS HEXED !!!!

        On Error Resume Next

        Dim intASCtemp As Short
        Dim Lzp As Short

        For Lzp = 1 To CType(Len(szValue), Short)
            intASCtemp = CType(Asc(Mid$(szValue, Lzp, 1)), Short)
            If (intASCtemp < 15) Then
                StringToHex = StringToHex & "0" & Hex(intASCtemp)
            Else
                StringToHex = StringToHex & Hex(intASCtemp)
            End If
        Next Lzp

    End Function

End Module
