' Holds the numeric IDs for security features, note types, activity types, history groups and a
' few panel types, and turns activity, history group and note type IDs into localized text. Each
' lookup is a Select Case over one enum that hands a fixed index to GetMultiString and returns
' that string, or Nothing when no arm matches or the call fails. Activity types and history groups
' each get two lookups, an identifier or name and a display text, drawn from separate index
' ranges. No state is kept, so calls may come in any order, and the Imports let arms name enum
' members without a prefix.
Imports NET_ViperLegacy.modDbConstants.eActivityTypesID
Imports NET_ViperLegacy.modDbConstants.eHistoryGroupID
Imports NET_ViperLegacy.modDbConstants.eNoteTypeID

''' <summary>
''' Members of a VB module are reachable by bare name from elsewhere in the project, so these enums,
''' constants and lookups need no module qualifier at their call sites.
''' </summary>
Module modDbConstants
''' <summary>
''' The members are compared by value wherever they are used, so renumbering one changes which
''' feature an existing number refers to.
''' </summary>
Public Enum eSecurityFeatureID
    secHistory = 1
    secCompare = 2
    secDiagnostics = 3
End Enum
''' <summary>
''' GetNoteTypeName has one arm for each of these three values, and any other number gets Nothing
''' back from it.
''' </summary>
Public Enum eNoteTypeID
ntidZONE_PT_NOTES = 1
ntidACCOUNT_NOTES = 2
ntidSYSTEM_NOTE = 3
End Enum
''' <summary>
''' The members run from 1 to 102 with no gaps, and each of those 102 values has its own arm in both
''' GetActivityTypesIdentifier and GetActivityTypesDisplayText. atGUIMessage reuses value 4, which
''' makes it the same number as atidSYSTEM, so either lookup returns the system text for it. A new
''' member needs an unused number unless it is meant to be an alias like that one.
''' </summary>
Public Enum eActivityTypesID
    atidACCOUNT = 1
    atidDIAGNOSTICS = 2
    atidOPERATOR = 3
    atidSYSTEM = 4
    atidHISTORY = 5
    atidREPORT = 6
    atidIMPORT_EXPORT = 7
    atidACCT_NEW = 8
    atidACCT_DELETE = 9
    atidACCT_OPEN = 10
    atidACCT_CONTACT = 11
    atidACCT_CHANGE = 12
    atidHIST_GET_CURRENT = 13
    atidHIST_GET_ALL = 14
    atidHIST_SET_POINTER = 15
    atidAREA_ARM = 16
    atidAREA_DISARM = 17
    atidSET_TIME = 18
    atidPOINT_BYPASS = 19
    atidPOINT_UNBYPASS = 20
    atidDOOR_LOCKED = 21
    atidDOOR_UNLOCKED = 22
    atidDOOR_SECURED = 23
    atidRELAY_SET = 24
    atidRELAY_RESET = 25
    atidTEMPLATE_NEW = 26
    atidOPERATOR_NEW = 27
    atidOPERATOR_DELETE = 28
    atidOPERATOR_CHANGED = 29
    atidSECURITY_CHANGED = 30
    atidDATALOCK_CHANGED = 31
    atidMODEM_CHANGED = 32
    atidREPORT_VIEW = 33
    atidREPORT_PRINT = 34
    atidIMPORT = 35
    atidEXPORT = 36
    atidLOGIN = 37
    atidLOGOUT = 38
    atidHIST_COMPLETE = 39
    atidPANEL_SYNC = 40
    atidPANEL_CONNECT = 41
    atidPANEL_DISCONNECT = 42
    atidPANEL_CALL = 43
    atidCONNECTION_FAILED = 44
    atidPANEL_CONNECTED = 45
    atidTEMPLATE_CHANGE = 46
    atidTEMPLATE_DELETE = 47
    atidLOCATION_CHANGED = 48
    atidDOOR_UNSECURED = 49
    atidZONE_SHUNT = 50
    atidZONE_UNSHUNT = 51
    atidTRIP_SET = 52
    atidSKED_SET = 53
    atidCOMBOS_RESET = 54
    atidS_REPORTS_RESET = 55
    atidA_REPORTS_RESET = 56
    atidLEVEL_ENABLE = 57
    atidLEVEL_DISABLE = 58
    atidAPOP = 59
    atidDPOP = 60
    atidDOOR_NORMAL = 61
    atidDOOR_HOLD_OPEN = 62
    atidBELL_SILENCE = 63
    atidSKEDS_CHECK = 64
    atidPOINTS_CLEAR = 65
    atidSENSOR_RESET = 66
    atidBELL_TEST = 67
    atidWATCH_MODE_ON = 68
    atidKEYPAD_MESSAGE = 69
    atidKEYPAD_BUZZ = 70
    atidPOINT_SHUNT = 71
    atidPOINT_UNSHUNT = 72
    atidPANEL_RESET = 73
    atidPANEL_ARM = 74
    atidPANEL_INACTIVITY = 75
    atidAPP_START = 76
    atidAPP_END = 77
    atidTEMPLATE_OPEN = 78
    atidLATE_TO_CLOSE = 79
    atidWATCH_MODE_OFF = 80
    atidRELAY_TOGGLE = 81
    atidZONE_BYPASS = 82
    atidZONE_UNBYPASS = 83
    atidUNATTENDED = 84
    atidU_COMM_SUCCESS = 85
    atidU_COMM_FAILURE = 86
    atidU_COMM_ABORTED = 87
    atidU_UNPROCESSED = 88
    atidUNATTENDED_START = 89
    atidUNATTENDED_STOP = 90
    atidU_SET_TIME = 91
    atidU_PANEL_SYNC = 92
    atidU_PANEL_CONNECT = 93
    atidU_HIST_COMPLETE = 94
    atidU_HIST_GET_ALL = 95
    atidU_HIST_GET_CURRENT = 96
    atidU_HIST_SET_POINTER = 97
    atidUNATTENDED_CHANGED = 98
    atidWINDOW_NEW = 99
    atidWINDOW_DELETE = 100
    atidWINDOW_CHANGE = 101
    ''' <summary>
    ''' Both lookups map this member to indices far from the rest: 1898 for the identifier and 1899
    ''' for the display text. Any member added after it needs its own arm in each lookup, or both
    ''' functions return Nothing for it.
    ''' </summary>
    atidENCRYPTIONKEY_CHANGED = 102
    ''' <summary>
    ''' A message the window showed the operator, logged as a system activity.
    ''' </summary>
    atGUIMessage = atidSYSTEM
End Enum
''' <summary>
''' The activities logged when received data is saved: the panel's row, and its data file.
''' </summary>
Public Const eePANELACT As eActivityTypesID = eActivityTypesID.atidACCT_CHANGE
''' <summary>
''' Resolves to 40, the same number as atidPANEL_SYNC, so passing it to either activity lookup
''' yields that member's texts. eePANELACT above resolves to 12 and gets the atidACCT_CHANGE texts
''' in the same way.
''' </summary>
Public Const eePIFACT As eActivityTypesID = eActivityTypesID.atidPANEL_SYNC
''' <summary>
''' Example panel types whose pages open in expert mode; they are not ePanelType members (1 to 59).
''' </summary>
Public Enum eePanelTypes
    eXX02_BCA = 102
    eXX03_BCA = 103
    eXX04_BCA = 104
End Enum
'**********************************************************************************
'History Group IDs. Moved from basSystem 05/06/04
'**********************************************************************************
Public Enum eHistoryGroupID
    ''' <summary>
    ''' Values 1 to 6. GetHistoryGroupName and GetHistoryGroupDisplayText each have one arm per
    ''' member, so a new group needs an arm in both of them.
    ''' </summary>
    hgidALM_TBL_RES = 1
    hgidOPEN_CLOSE = 2
    hgidTEST_STATUS = 3
    hgidSYSTEM_EVENTS = 4
    hgidACCESS_CONTROL = 5
    hgidWALK_TEST_EVENTS = 6
End Enum
''**********************************************************************************
''Returns InActiveX Type text and/or display string for the given atid.
''Wrapper for Database enumerated Constant. Added 06/09/05 
''**********************************************************************************
Public Function GetActivityTypesIdentifier(atid As eActivityTypesID) As String
    ' An error raised inside GetMultiString skips the assignment that called it, and execution
    ' carries on past it. A failed lookup therefore returns Nothing instead of propagating the
    ' error to the caller.
    On Error Resume Next
    ' Arms match on the numeric value. A number with no arm, such as 0 or 103, falls through and
    ' leaves the result as Nothing, while an alias such as atGUIMessage lands on the arm that owns
    ' its number.
    Select Case atid
        Case atidA_REPORTS_RESET
            GetActivityTypesIdentifier = GetMultiString(837)
        Case atidACCOUNT
            GetActivityTypesIdentifier = GetMultiString(838)
        Case atidACCT_CHANGE
            GetActivityTypesIdentifier = GetMultiString(839)
        Case atidACCT_CONTACT
            GetActivityTypesIdentifier = GetMultiString(840)
        Case atidACCT_DELETE
            GetActivityTypesIdentifier = GetMultiString(841)
        Case atidACCT_NEW
            GetActivityTypesIdentifier = GetMultiString(842)
        Case atidACCT_OPEN
            GetActivityTypesIdentifier = GetMultiString(843)
        Case atidAPOP
            GetActivityTypesIdentifier = GetMultiString(844)
        Case atidAPP_END
            GetActivityTypesIdentifier = GetMultiString(845)
        Case atidAPP_START
            GetActivityTypesIdentifier = GetMultiString(846)
        Case atidAREA_ARM
            GetActivityTypesIdentifier = GetMultiString(847)
        Case atidAREA_DISARM
            GetActivityTypesIdentifier = GetMultiString(848)
        Case atidBELL_SILENCE
            GetActivityTypesIdentifier = GetMultiString(849)
        Case atidBELL_TEST
            GetActivityTypesIdentifier = GetMultiString(850)
        Case atidCOMBOS_RESET
            GetActivityTypesIdentifier = GetMultiString(851)
        Case atidCONNECTION_FAILED
            GetActivityTypesIdentifier = GetMultiString(852)
        Case atidDATALOCK_CHANGED
            GetActivityTypesIdentifier = GetMultiString(853)
        Case atidDIAGNOSTICS
            GetActivityTypesIdentifier = GetMultiString(854)
        Case atidDOOR_HOLD_OPEN
            GetActivityTypesIdentifier = GetMultiString(855)
        Case atidDOOR_LOCKED
            GetActivityTypesIdentifier = GetMultiString(856)
        Case atidDOOR_NORMAL
            GetActivityTypesIdentifier = GetMultiString(857)
        Case atidDOOR_SECURED
            GetActivityTypesIdentifier = GetMultiString(858)
        Case atidDOOR_UNLOCKED
            GetActivityTypesIdentifier = GetMultiString(859)
        Case atidDOOR_UNSECURED
            GetActivityTypesIdentifier = GetMultiString(860)
        Case atidDPOP
            GetActivityTypesIdentifier = GetMultiString(861)
        Case atidEXPORT
            GetActivityTypesIdentifier = GetMultiString(862)
        Case atidHIST_COMPLETE
            GetActivityTypesIdentifier = GetMultiString(863)
        Case atidHIST_GET_ALL
            GetActivityTypesIdentifier = GetMultiString(864)
        Case atidHIST_GET_CURRENT
            GetActivityTypesIdentifier = GetMultiString(865)
        Case atidHIST_SET_POINTER
            GetActivityTypesIdentifier = GetMultiString(866)
        Case atidHISTORY
            GetActivityTypesIdentifier = GetMultiString(867)
        Case atidIMPORT
            GetActivityTypesIdentifier = GetMultiString(868)
        Case atidIMPORT_EXPORT
            GetActivityTypesIdentifier = GetMultiString(869)
        Case atidKEYPAD_BUZZ
            GetActivityTypesIdentifier = GetMultiString(870)
        Case atidKEYPAD_MESSAGE
            GetActivityTypesIdentifier = GetMultiString(871)
        Case atidLATE_TO_CLOSE
            GetActivityTypesIdentifier = GetMultiString(872)
        Case atidLEVEL_DISABLE
            GetActivityTypesIdentifier = GetMultiString(873)
        Case atidLEVEL_ENABLE
            GetActivityTypesIdentifier = GetMultiString(874)
        Case atidLOCATION_CHANGED
            GetActivityTypesIdentifier = GetMultiString(875)
        Case atidLOGIN
            GetActivityTypesIdentifier = GetMultiString(876)
        Case atidLOGOUT
            GetActivityTypesIdentifier = GetMultiString(877)
        Case atidMODEM_CHANGED
            GetActivityTypesIdentifier = GetMultiString(878)
        Case atidOPERATOR
            GetActivityTypesIdentifier = GetMultiString(879)
        Case atidOPERATOR_CHANGED
            GetActivityTypesIdentifier = GetMultiString(880)
        Case atidOPERATOR_DELETE
            GetActivityTypesIdentifier = GetMultiString(881)
        Case atidOPERATOR_NEW
            GetActivityTypesIdentifier = GetMultiString(882)
        Case atidPANEL_ARM
            GetActivityTypesIdentifier = GetMultiString(883)
        Case atidPANEL_CALL
            GetActivityTypesIdentifier = GetMultiString(884)
        Case atidPANEL_CONNECT
            GetActivityTypesIdentifier = GetMultiString(885)
        Case atidPANEL_CONNECTED
            GetActivityTypesIdentifier = GetMultiString(886)
        Case atidPANEL_DISCONNECT
            GetActivityTypesIdentifier = GetMultiString(887)
        Case atidPANEL_INACTIVITY
            GetActivityTypesIdentifier = GetMultiString(888)
        Case atidPANEL_RESET
            GetActivityTypesIdentifier = GetMultiString(889)
        Case atidPANEL_SYNC
            GetActivityTypesIdentifier = GetMultiString(890)
        Case atidPOINT_BYPASS
            GetActivityTypesIdentifier = GetMultiString(891)
        Case atidPOINT_SHUNT
            GetActivityTypesIdentifier = GetMultiString(892)
        Case atidPOINT_UNBYPASS
            GetActivityTypesIdentifier = GetMultiString(893)
        Case atidPOINT_UNSHUNT
            GetActivityTypesIdentifier = GetMultiString(894)
        Case atidPOINTS_CLEAR
            GetActivityTypesIdentifier = GetMultiString(895)
        Case atidRELAY_RESET
            GetActivityTypesIdentifier = GetMultiString(896)
        Case atidRELAY_SET
            GetActivityTypesIdentifier = GetMultiString(897)
        Case atidRELAY_TOGGLE
            GetActivityTypesIdentifier = GetMultiString(898)
        Case atidREPORT
            GetActivityTypesIdentifier = GetMultiString(899)
        Case atidREPORT_PRINT
            GetActivityTypesIdentifier = GetMultiString(900)
        Case atidREPORT_VIEW
            GetActivityTypesIdentifier = GetMultiString(901)
        Case atidS_REPORTS_RESET
            GetActivityTypesIdentifier = GetMultiString(902)
        Case atidSECURITY_CHANGED
            GetActivityTypesIdentifier = GetMultiString(903)
        Case atidSENSOR_RESET
            GetActivityTypesIdentifier = GetMultiString(904)
        Case atidSET_TIME
            GetActivityTypesIdentifier = GetMultiString(905)
        Case atidSKED_SET
            GetActivityTypesIdentifier = GetMultiString(906)
        Case atidSKEDS_CHECK
            GetActivityTypesIdentifier = GetMultiString(907)
        Case atidSYSTEM
            GetActivityTypesIdentifier = GetMultiString(908)
        ' The index jumps here from 908 to 914 because 909 to 913 belong to the atidTEMPLATE_* and
        ' atidTRIP_SET arms written further down. Where an arm sits in the Select has no effect on
        ' the string it returns.
        Case atidU_COMM_ABORTED
            GetActivityTypesIdentifier = GetMultiString(914)
        Case atidU_COMM_FAILURE
            GetActivityTypesIdentifier = GetMultiString(915)
        Case atidU_COMM_SUCCESS
            GetActivityTypesIdentifier = GetMultiString(916)
        Case atidU_HIST_COMPLETE
            GetActivityTypesIdentifier = GetMultiString(917)
        Case atidU_HIST_GET_ALL
            GetActivityTypesIdentifier = GetMultiString(918)
        Case atidU_HIST_GET_CURRENT
            GetActivityTypesIdentifier = GetMultiString(919)
        Case atidU_HIST_SET_POINTER
            GetActivityTypesIdentifier = GetMultiString(920)
        Case atidU_PANEL_CONNECT
            GetActivityTypesIdentifier = GetMultiString(921)
        Case atidU_PANEL_SYNC
            GetActivityTypesIdentifier = GetMultiString(922)
        Case atidU_SET_TIME
            GetActivityTypesIdentifier = GetMultiString(923)
        Case atidU_UNPROCESSED
            GetActivityTypesIdentifier = GetMultiString(924)
        ' This is the only arm in this function whose index, 306, lies outside the 837 to 936
        ' block.
        Case atidUNATTENDED
            GetActivityTypesIdentifier = GetMultiString(306)
        Case atidUNATTENDED_CHANGED
            GetActivityTypesIdentifier = GetMultiString(925)
        Case atidUNATTENDED_START
            GetActivityTypesIdentifier = GetMultiString(926)
        Case atidUNATTENDED_STOP
            GetActivityTypesIdentifier = GetMultiString(927)
        Case atidTEMPLATE_CHANGE
            GetActivityTypesIdentifier = GetMultiString(909)
        Case atidTEMPLATE_DELETE
            GetActivityTypesIdentifier = GetMultiString(910)
        Case atidTEMPLATE_NEW
            GetActivityTypesIdentifier = GetMultiString(911)
        Case atidTEMPLATE_OPEN
            GetActivityTypesIdentifier = GetMultiString(912)
        Case atidTRIP_SET
            GetActivityTypesIdentifier = GetMultiString(913)
        Case atidWATCH_MODE_OFF
            GetActivityTypesIdentifier = GetMultiString(928)
        Case atidWATCH_MODE_ON
            GetActivityTypesIdentifier = GetMultiString(929)
        Case atidWINDOW_CHANGE
            GetActivityTypesIdentifier = GetMultiString(930)
        Case atidWINDOW_DELETE
            GetActivityTypesIdentifier = GetMultiString(931)
        Case atidWINDOW_NEW
            GetActivityTypesIdentifier = GetMultiString(932)
        Case atidZONE_BYPASS
            GetActivityTypesIdentifier = GetMultiString(933)
        Case atidZONE_SHUNT
            GetActivityTypesIdentifier = GetMultiString(934)
        Case atidZONE_UNBYPASS
            GetActivityTypesIdentifier = GetMultiString(935)
        Case atidZONE_UNSHUNT
            GetActivityTypesIdentifier = GetMultiString(936)
        ' Pairs with index 1899 in GetActivityTypesDisplayText. These are the only activity
        ' indices above 1037.
        Case atidENCRYPTIONKEY_CHANGED
            GetActivityTypesIdentifier = GetMultiString(1898)
    End Select
End Function
''**********************************************************************************
''Returns InActiveX Type text and/or display string for the given atid.
''Wrapper for Database enumerated Constant. Added 06/09/05 
''**********************************************************************************
Public Function GetActivityTypesDisplayText(atid As eActivityTypesID) As String
    ' Has the same arms as GetActivityTypesIdentifier but draws on indices 937 to 1037 plus 1899,
    ' so the two functions return different strings for the same ID. Many arms sit exactly 100
    ' above their identifier index, for example atidA_REPORTS_RESET goes from 837 to 937 and
    ' atidPANEL_SYNC from 890 to 990. Not all of them do, so each pair must be checked on its own
    ' when indices are edited. Errors and unmatched IDs leave the result as Nothing, as in the
    ' identifier lookup.
    On Error Resume Next
    Select Case atid
        Case atidA_REPORTS_RESET
            GetActivityTypesDisplayText = GetMultiString(937)
        ' atidACCOUNT takes 943, placed after the five atidACCT_* arms at 938 to 942, while in the
        ' identifier lookup it comes before them at 838. As a result, the 100 offset does not hold
        ' for any of these six arms.
        Case atidACCOUNT
            GetActivityTypesDisplayText = GetMultiString(943)
        Case atidACCT_CHANGE
            GetActivityTypesDisplayText = GetMultiString(938)
        Case atidACCT_CONTACT
            GetActivityTypesDisplayText = GetMultiString(939)
        Case atidACCT_DELETE
            GetActivityTypesDisplayText = GetMultiString(940)
        Case atidACCT_NEW
            GetActivityTypesDisplayText = GetMultiString(941)
        Case atidACCT_OPEN
            GetActivityTypesDisplayText = GetMultiString(942)
        Case atidAPOP
            GetActivityTypesDisplayText = GetMultiString(944)
        Case atidAPP_END
            GetActivityTypesDisplayText = GetMultiString(945)
        Case atidAPP_START
            GetActivityTypesDisplayText = GetMultiString(946)
        Case atidAREA_ARM
            GetActivityTypesDisplayText = GetMultiString(947)
        Case atidAREA_DISARM
            GetActivityTypesDisplayText = GetMultiString(948)
        Case atidBELL_SILENCE
            GetActivityTypesDisplayText = GetMultiString(949)
        Case atidBELL_TEST
            GetActivityTypesDisplayText = GetMultiString(950)
        Case atidCOMBOS_RESET
            GetActivityTypesDisplayText = GetMultiString(951)
        Case atidCONNECTION_FAILED
            GetActivityTypesDisplayText = GetMultiString(952)
        Case atidDATALOCK_CHANGED
            GetActivityTypesDisplayText = GetMultiString(953)
        Case atidDIAGNOSTICS
            GetActivityTypesDisplayText = GetMultiString(954)
        Case atidDOOR_HOLD_OPEN
            GetActivityTypesDisplayText = GetMultiString(956)
        Case atidDOOR_LOCKED
            GetActivityTypesDisplayText = GetMultiString(957)
        Case atidDOOR_NORMAL
            GetActivityTypesDisplayText = GetMultiString(958)
        Case atidDOOR_SECURED
            GetActivityTypesDisplayText = GetMultiString(959)
        Case atidDOOR_UNLOCKED
            GetActivityTypesDisplayText = GetMultiString(960)
        Case atidDOOR_UNSECURED
            GetActivityTypesDisplayText = GetMultiString(961)
        ' atidDPOP takes 955, between atidDIAGNOSTICS at 954 and atidDOOR_HOLD_OPEN at 956, even
        ' though its arm is written after all the door arms.
        Case atidDPOP
            GetActivityTypesDisplayText = GetMultiString(955)
        Case atidEXPORT
            GetActivityTypesDisplayText = GetMultiString(962)
        Case atidHIST_COMPLETE
            GetActivityTypesDisplayText = GetMultiString(963)
        Case atidHIST_GET_ALL
            GetActivityTypesDisplayText = GetMultiString(964)
        Case atidHIST_GET_CURRENT
            GetActivityTypesDisplayText = GetMultiString(965)
        Case atidHIST_SET_POINTER
            GetActivityTypesDisplayText = GetMultiString(966)
        Case atidHISTORY
            GetActivityTypesDisplayText = GetMultiString(967)
        Case atidIMPORT
            GetActivityTypesDisplayText = GetMultiString(968)
        Case atidIMPORT_EXPORT
            GetActivityTypesDisplayText = GetMultiString(969)
        Case atidKEYPAD_BUZZ
            GetActivityTypesDisplayText = GetMultiString(970)
        Case atidKEYPAD_MESSAGE
            GetActivityTypesDisplayText = GetMultiString(971)
        Case atidLATE_TO_CLOSE
            GetActivityTypesDisplayText = GetMultiString(972)
        Case atidLEVEL_DISABLE
            GetActivityTypesDisplayText = GetMultiString(973)
        Case atidLEVEL_ENABLE
            GetActivityTypesDisplayText = GetMultiString(974)
        Case atidLOCATION_CHANGED
            GetActivityTypesDisplayText = GetMultiString(975)
        Case atidLOGIN
            GetActivityTypesDisplayText = GetMultiString(976)
        Case atidLOGOUT
            GetActivityTypesDisplayText = GetMultiString(977)
        Case atidMODEM_CHANGED
            GetActivityTypesDisplayText = GetMultiString(978)
        ' atidOPERATOR takes 981, which falls after atidOPERATOR_CHANGED at 979 and
        ' atidOPERATOR_DELETE at 980 and just before atidOPERATOR_NEW at 982.
        Case atidOPERATOR
            GetActivityTypesDisplayText = GetMultiString(981)
        Case atidOPERATOR_CHANGED
            GetActivityTypesDisplayText = GetMultiString(979)
        Case atidOPERATOR_DELETE
            GetActivityTypesDisplayText = GetMultiString(980)
        Case atidOPERATOR_NEW
            GetActivityTypesDisplayText = GetMultiString(982)
        Case atidPANEL_ARM
            GetActivityTypesDisplayText = GetMultiString(983)
        Case atidPANEL_CALL
            GetActivityTypesDisplayText = GetMultiString(984)
        Case atidPANEL_CONNECT
            GetActivityTypesDisplayText = GetMultiString(985)
        Case atidPANEL_CONNECTED
            GetActivityTypesDisplayText = GetMultiString(986)
        Case atidPANEL_DISCONNECT
            GetActivityTypesDisplayText = GetMultiString(987)
        Case atidPANEL_INACTIVITY
            GetActivityTypesDisplayText = GetMultiString(988)
        Case atidPANEL_RESET
            GetActivityTypesDisplayText = GetMultiString(989)
        Case atidPANEL_SYNC
            GetActivityTypesDisplayText = GetMultiString(990)
        Case atidPOINT_BYPASS
            GetActivityTypesDisplayText = GetMultiString(991)
        Case atidPOINT_SHUNT
            GetActivityTypesDisplayText = GetMultiString(992)
        Case atidPOINT_UNBYPASS
            GetActivityTypesDisplayText = GetMultiString(993)
        Case atidPOINT_UNSHUNT
            GetActivityTypesDisplayText = GetMultiString(994)
        Case atidPOINTS_CLEAR
            GetActivityTypesDisplayText = GetMultiString(995)
        Case atidRELAY_RESET
            GetActivityTypesDisplayText = GetMultiString(996)
        Case atidRELAY_SET
            GetActivityTypesDisplayText = GetMultiString(997)
        Case atidRELAY_TOGGLE
            GetActivityTypesDisplayText = GetMultiString(998)
        Case atidREPORT
            GetActivityTypesDisplayText = GetMultiString(999)
        Case atidREPORT_PRINT
            GetActivityTypesDisplayText = GetMultiString(1000)
        Case atidREPORT_VIEW
            GetActivityTypesDisplayText = GetMultiString(1001)
        Case atidS_REPORTS_RESET
            GetActivityTypesDisplayText = GetMultiString(1002)
        Case atidSECURITY_CHANGED
            GetActivityTypesDisplayText = GetMultiString(1003)
        Case atidSENSOR_RESET
            GetActivityTypesDisplayText = GetMultiString(1004)
        Case atidSET_TIME
            GetActivityTypesDisplayText = GetMultiString(1005)
        Case atidSKED_SET
            GetActivityTypesDisplayText = GetMultiString(1006)
        Case atidSKEDS_CHECK
            GetActivityTypesDisplayText = GetMultiString(1007)
        Case atidSYSTEM
            GetActivityTypesDisplayText = GetMultiString(1008)
        Case atidU_COMM_ABORTED
            GetActivityTypesDisplayText = GetMultiString(1014)
        Case atidU_COMM_FAILURE
            GetActivityTypesDisplayText = GetMultiString(1015)
        Case atidU_COMM_SUCCESS
            GetActivityTypesDisplayText = GetMultiString(1016)
        Case atidU_HIST_COMPLETE
            GetActivityTypesDisplayText = GetMultiString(1017)
        Case atidU_HIST_GET_ALL
            GetActivityTypesDisplayText = GetMultiString(1018)
        Case atidU_HIST_GET_CURRENT
            GetActivityTypesDisplayText = GetMultiString(1019)
        Case atidU_HIST_SET_POINTER
            GetActivityTypesDisplayText = GetMultiString(1020)
        Case atidU_PANEL_CONNECT
            GetActivityTypesDisplayText = GetMultiString(1021)
        Case atidU_PANEL_SYNC
            GetActivityTypesDisplayText = GetMultiString(1022)
        Case atidU_SET_TIME
            GetActivityTypesDisplayText = GetMultiString(1023)
        Case atidU_UNPROCESSED
            GetActivityTypesDisplayText = GetMultiString(1024)
        ' Uses 1025, which lies inside this function's main block, unlike the identifier index 306
        ' for the same ID. Every index from 937 to 1037 is used by exactly one arm here.
        Case atidUNATTENDED
            GetActivityTypesDisplayText = GetMultiString(1025)
        Case atidUNATTENDED_CHANGED
            GetActivityTypesDisplayText = GetMultiString(1026)
        Case atidUNATTENDED_START
            GetActivityTypesDisplayText = GetMultiString(1027)
        Case atidUNATTENDED_STOP
            GetActivityTypesDisplayText = GetMultiString(1028)
        Case atidTEMPLATE_CHANGE
            GetActivityTypesDisplayText = GetMultiString(1009)
        Case atidTEMPLATE_DELETE
            GetActivityTypesDisplayText = GetMultiString(1010)
        Case atidTEMPLATE_NEW
            GetActivityTypesDisplayText = GetMultiString(1011)
        Case atidTEMPLATE_OPEN
            GetActivityTypesDisplayText = GetMultiString(1012)
        Case atidTRIP_SET
            GetActivityTypesDisplayText = GetMultiString(1013)
        Case atidWATCH_MODE_OFF
            GetActivityTypesDisplayText = GetMultiString(1029)
        Case atidWATCH_MODE_ON
            GetActivityTypesDisplayText = GetMultiString(1030)
        Case atidWINDOW_CHANGE
            GetActivityTypesDisplayText = GetMultiString(1031)
        Case atidWINDOW_DELETE
            GetActivityTypesDisplayText = GetMultiString(1032)
        Case atidWINDOW_NEW
            GetActivityTypesDisplayText = GetMultiString(1033)
        Case atidZONE_BYPASS
            GetActivityTypesDisplayText = GetMultiString(1034)
        Case atidZONE_SHUNT
            GetActivityTypesDisplayText = GetMultiString(1035)
        Case atidZONE_UNBYPASS
            GetActivityTypesDisplayText = GetMultiString(1036)
        Case atidZONE_UNSHUNT
            GetActivityTypesDisplayText = GetMultiString(1037)
        Case atidENCRYPTIONKEY_CHANGED
            GetActivityTypesDisplayText = GetMultiString(1899)
    End Select
End Function
''**********************************************************************************
''Returns HistoryGroup Name/Identifier. added 06/09/05 
''**********************************************************************************
Public Function GetHistoryGroupName(hgid As eHistoryGroupID) As String
    ' Returns the name of a history group from GetMultiString indices 1038 to 1043, one per
    ' member. A value outside 1 to 6, or an error raised in GetMultiString, leaves the result as
    ' Nothing.
    On Error Resume Next
    Select Case hgid
        Case hgidACCESS_CONTROL
            GetHistoryGroupName = GetMultiString(1038)
        Case hgidALM_TBL_RES
            GetHistoryGroupName = GetMultiString(1039)
        Case hgidOPEN_CLOSE
            GetHistoryGroupName = GetMultiString(1040)
        Case hgidSYSTEM_EVENTS
            GetHistoryGroupName = GetMultiString(1041)
        Case hgidTEST_STATUS
            GetHistoryGroupName = GetMultiString(1042)
        Case hgidWALK_TEST_EVENTS
            GetHistoryGroupName = GetMultiString(1043)
    End Select
End Function
''**********************************************************************************
''Returns HistoryGroup display text. Added 06/09/05
''**********************************************************************************
Public Function GetHistoryGroupDisplayText(hgid As eHistoryGroupID) As String
    ' Returns the display text for a history group. Four of the groups draw on their own indices,
    ' 1044 to 1047, and the result is Nothing on the same inputs as GetHistoryGroupName.
    On Error Resume Next
    Select Case hgid
        Case hgidACCESS_CONTROL
            GetHistoryGroupDisplayText = GetMultiString(1044)
        Case hgidALM_TBL_RES
            GetHistoryGroupDisplayText = GetMultiString(1045)
        Case hgidOPEN_CLOSE
            ' hgidOPEN_CLOSE, and hgidTEST_STATUS below at 1042, reuse the indices from
            ' GetHistoryGroupName. For these two groups the name and the display text are the same
            ' string, so changing either resource entry changes both texts.
            GetHistoryGroupDisplayText = GetMultiString(1040)
        Case hgidSYSTEM_EVENTS
            GetHistoryGroupDisplayText = GetMultiString(1046)
        Case hgidTEST_STATUS
            GetHistoryGroupDisplayText = GetMultiString(1042)
        Case hgidWALK_TEST_EVENTS
            GetHistoryGroupDisplayText = GetMultiString(1047)
    End Select
End Function


''' <summary>
''' Returns a note type's name from GetMultiString: 401 for account notes, 402 for system notes and
''' 1048 for zone or point notes. The three indices therefore lie in two separate ranges, and no
''' display text lookup exists for note types.
''' </summary>
Public Function GetNoteTypeName(ntid As eNoteTypeID) As String
' An error raised in GetMultiString, or a value other than 1 to 3, leaves the result as Nothing
' instead of raising to the caller.
On Error Resume Next
Select Case ntid
    Case ntidACCOUNT_NOTES
        GetNoteTypeName = GetMultiString(401)
    Case ntidSYSTEM_NOTE
        GetNoteTypeName = GetMultiString(402)
    ' ntidZONE_PT_NOTES has value 1 but is tested last. The order does not matter, because each
    ' value can match only one arm.
    Case ntidZONE_PT_NOTES
        GetNoteTypeName = GetMultiString(1048)
End Select

End Function
End Module
