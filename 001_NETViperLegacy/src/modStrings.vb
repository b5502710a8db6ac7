' Two string helpers: RndStr builds a string of random letters and symbols, and Hash turns a
' string into a case-insensitive byte sum. Both trap runtime errors and log the error number,
' date, time, module and routine through the shared gErrObj. They then leave by ErrExit, so the
' caller gets the type's default value rather than an exception.
Option Strict Off
Option Explicit On
Module modStrings
    '---------------------------------------------------------------------------------------
    ' Module    : modStrings
    ' Date      : 4/4/2017
    '---------------------------------------------------------------------------------------
Private Const mcMODULE_NAME As String = "modStrings"

    Public Function RndStr() As String
        ' ---------------------------------------------------
        ' THIS RETURNS AN ARBITRARY RANDOM STRING. IT IS USED
        ' TO FILL THE THUMBNAIL TEMP FILE, AND TO ENCRYPT IT
        ' ---------------------------------------------------
        On Error GoTo ErrHandler

        Dim nCnt As Short, nChars As Short, sTemp As String
        ' Length is 1 to 255, because Rnd returns values from 0 up to but not including 1.
        nChars = Int(255 * Rnd + 1)
        For nCnt = 1 To nChars
            ' Codes 65 to 95 give A to Z plus the five symbols that follow Z.
            sTemp = sTemp & Chr(CInt(Int(31 * Rnd + 65)))
        Next nCnt
        RndStr = sTemp

ErrExit:
        On Error Resume Next
        Exit Function

ErrHandler:
        With gErrObj
            .Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "RndStr()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ErrExit
    End Function

    Public Function Hash(ByRef sCode As String) As Integer
        ' ---------------------------------------------------
        ' RETURNS THE HASH VALUE FOR STRING: CODE
        ' ---------------------------------------------------
        On Error GoTo ErrHandler

        Dim nCnt As Short, nLen As Short, nHash As Integer, sTemp As String
        Dim bHash() As Byte

        sTemp = LCase(sCode)
        nLen = Len(sCode)
        ' Only the first 256 characters count, so the sum stays at most 256 * 255 = 65280.
        If nLen > 256 Then nLen = 256

        ' Lowercasing first makes "AB" and "ab" hash alike; for "ab" the sum is 97 + 98 = 195.
        bHash = System.Text.Encoding.Default.GetBytes(StrConv(sTemp, VbStrConv.None))

        ' An empty string skips the loop and returns 0, and anagrams always give equal sums.
        For nCnt = 0 To nLen - 1
            nHash = nHash + bHash(nCnt)
        Next nCnt

        Hash = nHash

ErrExit:
        On Error Resume Next
        Exit Function

ErrHandler:
        With gErrObj
            .Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "Hash()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ErrExit
    End Function
End Module
