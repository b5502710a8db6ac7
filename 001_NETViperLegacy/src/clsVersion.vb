' Keeps a version as three integers and converts it to and from dotted text through FullVersion.
' The getter joins Major, Minor and Revision with periods. The setter first asks FieldCount how
' many period-separated fields the text has, and only when there are exactly three does it convert
' each field that fieldx extracts with CInt. Any conversion error is swallowed, so fields assigned
' before the failing one keep their new values.
Option Strict Off
Option Explicit On

Friend Class clsVersion
    Public Major As Integer
    Public Minor As Integer
    Public Revision As Integer

    Public Property FullVersion() As String
        Get
            FullVersion = CStr(Major) & "." & CStr(Minor) & "." & CStr(Revision)
        End Get
        Set(ByVal Value As String)
            Dim Delimeter As String

            On Error GoTo ERROR_HANDLER
            Delimeter = "."
            If FieldCount(Value, Delimeter) = 3 Then
                Major = CInt(fieldx(Value, 1, Delimeter))
                Minor = CInt(fieldx(Value, 2, Delimeter))
                Revision = CInt(fieldx(Value, 3, Delimeter))
            End If
EXIT_HANDLER:
            On Error Resume Next
            Exit Property
ERROR_HANDLER:
            Resume EXIT_HANDLER
            Resume
        End Set
    End Property

    '--------------------------------------------------------------------------------
    '   SUB:        *** PRIVATE *** fieldx()
    '
    '   ABSTRACT:   Return the appropriate field from a delimeted string
    '--------------------------------------------------------------------------------
    Private Function fieldx(ByVal ts As String, ByRef field_no As Short, ByRef Delimeter As String) As String
        ' Field 1 is the text before the first delimiter, or the whole string when there is none.
        ' For higher fields the loop below steps past one delimiter per field, and "ERROR" comes
        ' back when the string runs out of delimiters first, which CInt in the setter would
        ' reject.
        Dim cur_field As Short
        Dim Temp_PtrB, Temp_Ptr As Integer

        On Error GoTo ERROR_HANDLER
        If field_no = 1 Then
            Temp_PtrB = InStr(ts, Delimeter)
            If Temp_PtrB <> 0 Then
                fieldx = Mid(ts, 1, Temp_PtrB - 1)
            Else
                fieldx = ts
            End If
            Exit Function
        Else
            Temp_Ptr = 1
            cur_field = 1
            Do
                ' Example for "4.10.2" and field 3: the delimiter at position 2 gives field 2
                ' starting at 3, the one at 5 gives field 3 starting at 6, and the loop stops on
                ' reaching the requested field.
                Temp_PtrB = InStr(Temp_Ptr, ts, Delimeter)
                If Temp_PtrB <> 0 Then
                    cur_field = cur_field + 1
                    Temp_Ptr = Temp_PtrB + 1
                End If
            Loop Until cur_field = field_no Or Temp_PtrB = 0
            If Temp_PtrB = 0 Then
                fieldx = "ERROR"
                Exit Function
            End If

            ' The field ends at the next delimiter or at the end of the string, so field 2 of
            ' "4.10.2" is Mid(ts, 3, 2) = "10" and field 3 is Mid(ts, 6) = "2".
            Temp_PtrB = InStr(Temp_Ptr, ts, Delimeter)
            If Temp_PtrB = 0 Then
                fieldx = Mid(ts, Temp_Ptr)
            Else
                fieldx = Mid(ts, Temp_Ptr, Temp_PtrB - Temp_Ptr)
            End If
        End If

EXIT_HANDLER:
        On Error Resume Next
        Exit Function

ERROR_HANDLER:
        fieldx = "ERROR"
        Resume EXIT_HANDLER
        Resume
    End Function


    '--------------------------------------------------------------------------------
    '   SUB:        *** PRIVATE *** FieldCount()
    '
    '   ABSTRACT:   Counts the number of fields in a supplied sentence
    '--------------------------------------------------------------------------------
    Private Function FieldCount(ByRef sList As String, ByRef Delimeter As String) As Short

        On Error GoTo ERROR_HANDLER

        Dim F_Cnt As Short
        Dim Temp_Ptr, LastFieldStart As Integer
        ' The count starts at 1 and grows by one per delimiter, so empty inner fields still count:
        ' "1..2" gives 3, and its empty middle field then fails CInt in the setter.
        F_Cnt = 1
        Temp_Ptr = 1
        Temp_Ptr = InStr(Temp_Ptr, sList, Delimeter)
        While Temp_Ptr > 0
            LastFieldStart = Temp_Ptr
            F_Cnt = F_Cnt + 1
            Temp_Ptr = InStr(Temp_Ptr + 1, sList, Delimeter)
        End While

        'If last field is missing then take out the count
        If LastFieldStart = Len(sList) Then
            ' LastFieldStart is the position of the last delimiter. When that is the final
            ' character, as in "1.2.3." (length 6), the empty trailing field is dropped. An empty
            ' string also lands here with both values at 0, giving a count of 0.
            F_Cnt = F_Cnt - 1
        End If
        FieldCount = F_Cnt

EXIT_HANDLER:
        On Error Resume Next
        Exit Function

ERROR_HANDLER:
        FieldCount = 0
        Resume EXIT_HANDLER
        Resume
    End Function
End Class
