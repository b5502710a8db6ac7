' Reads up to four stored phone numbers from a panel object and returns them as strings in the
' array passed by reference. The panel type decides which parameter group, sub-index and item
' numbers are read. It also decides which character substitutions turn the stored characters into
' dialing symbols. Each branch resizes the output array, then calls GetParam once per number and
' stores the results in order. The function returns zero on success or when the panel type is not
' handled, and the runtime error number if a call fails.
Option Strict Off
Option Explicit On
Module modPhoneNumbers
  Const mcMODULE_NAME As String = "modPhoneNumbers"
  '=********************************************************************
  '=* Name:       GetPhoneNumber
  '=* Type:       Function (I)
  '=* Parameters: objPif, vPhone
  '=* Purpose:
  '=*
  '=********************************************************************
  '=* Revision History:
  '=* Date      Init  Ver.Rev   Description
  '=* --------  ----  ----.---  --------------------------------------
  '=********************************************************************
  Function GetPhoneNumber(ByVal objPif As Object, ByRef vPhone As Object) As Integer
    ' dbstrPhone is reused as the output buffer for every GetParam call, so each read overwrites
    ' the previous string before it is copied into vPhone.
    Dim dbstrPhone As String
    Dim retc As Short
    Dim index As Short
    Dim x As Short
    Dim iItem As Short
    Dim J As Short
    ' Any failure in the late-bound calls on objPif jumps to ErrorHandler, and array slots not yet
    ' written keep their default value.
    On Error GoTo ErrorHandler
    ' index is the next slot to fill in vPhone and advances once per stored number, separately
    ' from the item number being read.
    index = 0
    '-
    '- Retrieve phone numbers from the panel.  Start with
    '- retrieving the panel type.
    '-
    Select Case objPif.PanelType
      ' A panel type not listed in any Case falls through with vPhone untouched and the function
      ' returning zero.
      Case modPanelTypes.ePanelType.pnl9412, modPanelTypes.ePanelType.pnl9112, modPanelTypes.ePanelType.pnl7412, modPanelTypes.ePanelType.pnl7212, modPanelTypes.ePanelType.pnl5800, modPanelTypes.ePanelType.pnl5900, modPanelTypes.ePanelType.pnl9412GV2, modPanelTypes.ePanelType.pnl7412GV2, modPanelTypes.ePanelType.pnl7212GV2
        '- 4 phone numbers
        ReDim vPhone(3)
        ' Upper bound 3 gives four slots, 0 to 3, one for each of items 25 to 28.
        For iItem = 25 To 28
          ' Arguments are group 2, sub-index 0 and the item number, and the string comes back
          ' through the last argument.
          retc = objPif.GetParam(2, 0, iItem, dbstrPhone)
          ' Stored letters are mapped to dialing symbols, so a stored "5A2B" becomes "5#2*".
          dbstrPhone = Replace(dbstrPhone, "A", "#")
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "c")
          dbstrPhone = Replace(dbstrPhone, "D", "d")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl7024, modPanelTypes.ePanelType.pnl9400
        ReDim vPhone(1)
        ' Two slots for items 3 and 4 of group 17, with a different letter mapping from the first
        ' branch.
        For iItem = 3 To 4
          retc = objPif.GetParam(17, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "A", "?")
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "#")
          dbstrPhone = Replace(dbstrPhone, "D", "/")
          dbstrPhone = Replace(dbstrPhone, "E", ">")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl6412, modPanelTypes.ePanelType.pnl7240, modPanelTypes.ePanelType.pnl7240_teltavio, _
           modPanelTypes.ePanelType.pnl4412, modPanelTypes.ePanelType.pnl7220, modPanelTypes.ePanelType.pnl7240_spa, _
           modPanelTypes.ePanelType.pnl7240_hun, modPanelTypes.ePanelType.pnl7240_uk, modPanelTypes.ePanelType.pnl7240_spa_2, _
           modPanelTypes.ePanelType.pnl7220_spa_2, modPanelTypes.ePanelType.pnl7240_swe, modPanelTypes.ePanelType.pnl7240_nor, _
           modPanelTypes.ePanelType.pnl7240_aus, modPanelTypes.ePanelType.pnl7240_exp, modPanelTypes.ePanelType.pnl7240_csc, _
           modPanelTypes.ePanelType.pnl7240_exp_v2, modPanelTypes.ePanelType.pnl7240_swe_v2, modPanelTypes.ePanelType.pnl7240_uk_v2, _
           modPanelTypes.ePanelType.pnl7220_exp_v2, modPanelTypes.ePanelType.pnl7220_uk_v2, modPanelTypes.ePanelType.pnl7220_swe_v2, _
           modPanelTypes.ePanelType.pnl7220_FRA_v2, modPanelTypes.ePanelType.pnl7240_FRA_v2
        '-
        '- 4ea phone number
        '-
        ReDim vPhone(3)
        ' The outer loop walks sub-index 0 and 1 and the inner loop items 1 and 2, so slots fill
        ' in the order (0,1), (0,2), (1,1), (1,2).
        For x = 0 To 1
          For iItem = 1 To 2
            retc = objPif.GetParam(0, x, iItem, dbstrPhone)
            dbstrPhone = Replace(dbstrPhone, "B", "*")
            dbstrPhone = Replace(dbstrPhone, "C", "#")
            dbstrPhone = Replace(dbstrPhone, "D", "P")
            dbstrPhone = Replace(dbstrPhone, "E", "F")
            dbstrPhone = Replace(dbstrPhone, "0", "t")
            dbstrPhone = Replace(dbstrPhone, "D", "p")
            dbstrPhone = Replace(dbstrPhone, "E", "f")
            dbstrPhone = Replace(dbstrPhone, "0", "T")
            ' The A to 0 step comes after the zero replacements, so zeros produced from A are not
            ' turned into t. For example "A12B0" becomes "A12*0", then "A12*t", then "012*t".
            dbstrPhone = Replace(dbstrPhone, "A", "0")
            vPhone(index) = dbstrPhone
            index = index + 1
          Next
        Next
      Case modPanelTypes.ePanelType.pnl8112G2, modPanelTypes.ePanelType.pnl8112E1, modPanelTypes.ePanelType.pnl8112E, _
           modPanelTypes.ePanelType.pnl8112G, modPanelTypes.ePanelType.pnl8112G1, modPanelTypes.ePanelType.pnl8112A
        '- 1-2 numbers (reporting mask, pager mask)
        ReDim vPhone(1)
        ' Only two fixed items, 8 and 21, are read, and the second is stored without advancing
        ' index because nothing follows it.
        retc = objPif.GetParam(0, 0, 8, dbstrPhone)
        dbstrPhone = Replace(dbstrPhone, "C", "c")
        dbstrPhone = Replace(dbstrPhone, "D", "d")
        ' Zeros become spaces before A becomes 0, so a stored "5550A" ends as "555 0". Reversing
        ' these two lines would blank the converted zero too.
        dbstrPhone = Replace(dbstrPhone, "0", " ")
        dbstrPhone = Replace(dbstrPhone, "A", "0")
        vPhone(index) = dbstrPhone
        index = index + 1
        retc = objPif.GetParam(0, 0, 21, dbstrPhone)
        dbstrPhone = Replace(dbstrPhone, "C", "c")
        dbstrPhone = Replace(dbstrPhone, "D", "d")
        dbstrPhone = Replace(dbstrPhone, "0", " ")
        dbstrPhone = Replace(dbstrPhone, "A", "0")
        vPhone(index) = dbstrPhone
      Case modPanelTypes.ePanelType.pnl9112B1, modPanelTypes.ePanelType.pnl7212B1
        '- 4 phone numbers
        ReDim vPhone(3)
        For iItem = 23 To 26
          ' Same mapping as the first branch, but the four numbers sit at items 23 to 26 of group
          ' 2.
          retc = objPif.GetParam(2, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "A", "#")
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "c")
          dbstrPhone = Replace(dbstrPhone, "D", "d")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl7400
        ReDim vPhone(1)
        For iItem = 29 To 30
          retc = objPif.GetParam(14, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "#")
          dbstrPhone = Replace(dbstrPhone, "D", "d")
          dbstrPhone = Replace(dbstrPhone, "E", "e")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl2212, modPanelTypes.ePanelType.pnl2012
        ReDim vPhone(1)
        For iItem = 1 To 2
          retc = objPif.GetParam(1, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "A", "#")
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "c")
          dbstrPhone = Replace(dbstrPhone, "D", "d")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl2112
        ReDim vPhone(1)
        For J = 1 To 2
          ' Here the loop varies the first argument, groups 1 and 2, while the item stays at 1,
          ' unlike the other branches.
          retc = objPif.GetParam(J, 0, 1, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "A", "#")
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "c")
          dbstrPhone = Replace(dbstrPhone, "D", "d")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnlFPD_7024
        ReDim vPhone(1)
        For iItem = 3 To 4
          retc = objPif.GetParam(16, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "#")
          dbstrPhone = Replace(dbstrPhone, "D", "/")
          dbstrPhone = Replace(dbstrPhone, "E", ">")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnlEz200, modPanelTypes.ePanelType.pnlEz300
        ReDim vPhone(3)
        ' Four slots for items 6 to 9 of group 2, where only B, C and D are remapped.
        For iItem = 6 To 9
          retc = objPif.GetParam(2, 0, iItem, dbstrPhone)
          dbstrPhone = Replace(dbstrPhone, "B", "*")
          dbstrPhone = Replace(dbstrPhone, "C", "#")
          dbstrPhone = Replace(dbstrPhone, "D", "/")
          vPhone(index) = dbstrPhone
          index = index + 1
        Next
      Case modPanelTypes.ePanelType.pnl6112, modPanelTypes.ePanelType.pnl4112
        ReDim vPhone(1)
        ' The two numbers come from different groups, item 2 of group 13 and item 1 of group 14,
        ' with the same zero and A handling as the 8112 branch.
        retc = objPif.GetParam(13, 0, 2, dbstrPhone)
        dbstrPhone = Replace(dbstrPhone, "0", " ")
        dbstrPhone = Replace(dbstrPhone, "A", "0")
        vPhone(index) = dbstrPhone
        index = index + 1
        retc = objPif.GetParam(14, 0, 1, dbstrPhone)
        dbstrPhone = Replace(dbstrPhone, "0", " ")
        dbstrPhone = Replace(dbstrPhone, "A", "0")
        vPhone(index) = dbstrPhone
    End Select
    '----------------------------------------------------------
    '- Exit function
    '----------------------------------------------------------
ErrorHandlerExit:
    ' Reached both on success, by falling out of the Select, and after an error, and Resume Next
    ' keeps any further error from escaping during exit.
    On Error Resume Next
    Exit Function
    '----------------------------------------------------------
    '- Error handler
    '----------------------------------------------------------
ErrorHandler:
    ' Err.Number is the only value ever assigned to the result, so callers get 0 unless a call
    ' raised an error.
    GetPhoneNumber = Err.Number
    Resume ErrorHandlerExit
  End Function
End Module
