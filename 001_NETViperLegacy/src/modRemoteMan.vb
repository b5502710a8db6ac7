' Shared module for the desktop application. It holds the Win32 and OLE imports, table-name
' constants, enums and the global state that other code reads, plus string, path, lock-file,
' registry-driven setup and duplicate-name helpers. InitApplicationVariables is meant to run
' early: it creates gErrObj and gString, fills the globals from the registry and RPS.sys, and
' calls InitDbObj and InitDongleVariables. Most routines here use On Error GoTo. The handler
' returns Err.Number, or a fixed value, and reports through gErrObj before jumping to a resume
' label that exits, so those handlers expect gErrObj to exist already. OpenLockFile,
' CloseLockFile, IsFileFree and CleanLockDirectory all work from the shared m_LockFiles map and
' the gLockDir folder.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module modRemoteMan
#Region "Declarations"
	''' <summary>
	''' Passed as the module argument of every gErrObj.Add call, so logged errors name this module.
	''' </summary>
	Private Const mcMODULE_NAME As String = "modRemoteMan"

	' Return values for the GetDriveType function
	Public Const DRIVE_UNKNOWN As Short = 0
	Public Const DRIVE_NO_ROOT_DIR As Short = 1
	Public Const DRIVE_REMOVABLE As Short = 2
	Public Const DRIVE_FIXED As Short = 3
	Public Const DRIVE_REMOTE As Short = 4
	Public Const DRIVE_CDROM As Short = 5
	Public Const DRIVE_RAMDISK As Short = 6

	'API declarations


	Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Int32
	Public Declare Function BitSet1 Lib "Qpro32.dll" (ByRef Flags As Object, ByVal bit As Int32, ByVal Bool As Int32) As Int32
	Public Declare Function BitGet1 Lib "Qpro32.dll" (ByRef Flags As Object, ByVal bit As Int32) As Int32
	Public Declare Function QInstrB Lib "Qpro32.dll" (ByVal Start As Int32, ByVal Work As String, ByVal SubStr As String) As Int32
	''' <summary>
	''' Laid out like the 16-byte OLE GUID: one 32-bit field, two 16-bit fields and eight bytes.
	''' Data4 starts as Nothing, so Initialize must run before the structure is handed to an API;
	''' ReDim Data4(7) gives eight elements, indexes 0 to 7.
	''' </summary>
	Friend Structure GUID
		Dim Data1 As Int32
		Dim Data2 As Short
		Dim Data3 As Short
		<VBFixedArray(7)> Dim Data4() As Byte
		Public Sub Initialize()
			ReDim Data4(7)
		End Sub
	End Structure

	Private Declare Function CoCreateGuid Lib "OLE32.DLL" (ByRef pguid As GUID) As Int32
	''' <summary>
	''' Writes the braced text form of pguid into the memory at lpsz, which holds up to cbMax
	''' characters; GuidString is the caller.
	''' </summary>
	Private Declare Function StringFromGUID2 Lib "OLE32.DLL" (ByRef pguid As GUID, ByVal lpsz As Int32, ByVal cbMax As Int32) As Int32

	'API declarations
	Public Declare Function lstrlen Lib "kernel32" Alias "lstrlenA" (ByVal lpString As Int32) As Int32
	Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Object, ByRef Src As Object, ByVal cb As Int32)

	'KeyBoard API Declarations
	Private Const VK_F1 As Short = &H70S
	Private Const VK_NUMLOCK As Short = &H90S
	Private Const VK_CAPITAL As Short = &H14S
	Private Const VK_SCROLL As Short = &H91S
	Private Const WM_HELP As Short = &H53S
	''' <summary>
	''' ShowHelp passes HH_DISPLAY_TOC when gHelpContextID is 0 and HH_HELP_CONTEXT otherwise.
	''' </summary>
	Private Const HH_DISPLAY_TOC As Short = &H1S
	Private Const HH_HELP_CONTEXT As Short = &HFS
	Public Const HH_CLOSE_ALL As Short = &H12S
	''' <summary>
	''' The index that GetWindowLong and SetWindowLong use to read or replace a window procedure.
	''' </summary>
	Public Const GWL_WNDPROC As Long = -4&
	Public gWindowProc As Long
	''' <summary>
	''' Built by InitApplicationVariables as gAppPath &amp; "\" &amp; gAppHelp and opened by
	''' ShowHelp.
	''' </summary>
	Public gHelpFile As String
	''' <summary>
	''' Chooses the ShowHelp mode: 0 opens the table of contents, and any other value opens that
	''' help context.
	''' </summary>
	Public gHelpContextID As Integer

	''' <summary>
	''' A 256-byte buffer with one byte per virtual-key code, for SetKeyboardState. Initialize must
	''' allocate kbByte before use, because the array field starts as Nothing.
	''' </summary>
	Private Structure KeyboardBytes
		<VBFixedArray(255)> Dim kbByte() As Byte

		Public Sub Initialize()
			ReDim kbByte(255)
		End Sub
	End Structure

	Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Int32) As Short
	Private Declare Function SetKeyboardState Lib "user32" (ByRef kbArray As KeyboardBytes) As Int32

	''' <summary>
	''' The window-procedure signature. The SetWindowLong overload that takes this delegate passes
	''' it as a function pointer, and the delegate object has to stay referenced for as long as the
	''' window can call it.
	''' </summary>
	Public Delegate Function WindowProcDelegate(ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

	Public Declare Function DefWindowProc Lib "user32" Alias "DefWindowProcA" (ByVal hWnd As Int32, ByVal uMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
	Public Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal lpPrevWndFunc As Int32, ByVal hWnd As Int32, ByVal uMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
	Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Long, ByVal nIndex As Long) As Long
	Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Long, ByVal nIndex As Long, ByVal dwNewLong As Long) As Long
	Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Long, ByVal nIndex As Long, ByVal dwNewLong As WindowProcDelegate) As Long
	Public Const MB_TOPMOST As Int32 = &H40000
	''' <summary>
	''' Most functions here return SUCCESS (0) when they work and Err.Number when they fail; FAILURE
	''' appears only as GetGUID's starting value.
	''' </summary>
	Public Const SUCCESS As Short = 0
	Public Const FAILURE As Short = 1
	''' <summary>
	''' Used as the registry application name in every ReadFromRegistry and WriteToRegistry call, as
	''' gErrObj.AppName, and as the INI section name in ColumnWidth.
	''' </summary>
	Public Const APP_NAME As String = "RPS"
	''' <summary>
	''' The subfolder of gPIFDataDir that InitApplicationVariables turns into gLockDir.
	''' </summary>
	Public Const LOCK_DIR As String = "temp"
	Public Const SERVICE_NAME As String = "RPSService"
	Public Const REPORT_SERVER As String = "RPSReport.clsReporter"
	''' <summary>
	''' Character code 16. IMPORT_FIELD_DELIMITER starts with this same value, but it is a variable
	''' and can be changed at run time.
	''' </summary>
	Public Const DELIMITER As String = ChrW(16) 'Used by TBL_SECURITY

	Public Const OLD_EXPORT_FORMAT_VERSION As String = "3.2.23"

	Public Const DEFAULT_ENCRYPTION_KEY As String = "YOUR_DEFAULT_ENCRYPTION_KEY_HERE"

	'Table Names constants
	Public Const TBL_HISTORY As String = "History"
	''' <summary>
	''' These names select the table for OpenSecureDB and CreateDynaWise. Several SQL strings below
	''' spell the table name out directly (Panel, TimeWindows, Operator), so renaming a constant
	''' does not change those queries.
	''' </summary>
	Public Const TBL_LOTTERY As String = "tblLottery"
	Public Const TBL_MANUFACTURER As String = "Manufacturers"
	Public Const TBL_OPERATOR As String = "Operator"
	Public Const TBL_PANEL As String = "Panel"
	Public Const TBL_PANELNOTES As String = "PanelNotes"
	Public Const TBL_PNOTETYPES As String = "PNoteTypes"
	Public Const TBL_PANELHELP As String = "PanelHelp"
	Public Const TBL_PANELTYPES As String = "PanelTypes"
	Public Const TBL_TEMPLATE As String = "Template"
	Public Const TBL_DATALOCK As String = "tblDataLock"

	Public Const TBL_IMP_PANEL As String = "impPanel" 'Import File

	''' <summary>
	''' SetAuthorityLevels reads this table: it looks rows up by ID (such as 'Panel' or 'History')
	''' and reads their ViewLevel and EditLevel fields.
	''' </summary>
	Public Const TBL_SECURITY As String = "tblAuthority"
	Public Const TBL_PANELACCOUNTS As String = "tPnlActs"
	Public Const TBL_MODEMPROPS As String = "ModemProps"

	' Activity System
	Public Const TBL_ACTIVITY As String = "Activity"
	Public Const TBL_ACTIVITYTYPES As String = "ActivityTypes"
	Public Const TBL_OPERATORLINKS As String = "OperatorLinks"
	Public Const TBL_MODEMSEARCH As String = "ModemSearch"
	Public Const TBL_MODEMSTRINGS As String = "ModemStrings"

	Public Const TBL_HISTORYEVENTGROUPS As String = "HistoryEventGroups"
	Public Const TBL_HISTORYGROUPEVENTS As String = "tblHistoryGroupEvents"
	Public Const TBL_DETECTSTRING As String = "DetectString"

	''' <summary>
	''' LoadFeatures reads this table: it looks rows up by FeatureID and reads their AuthorityLevel
	''' field.
	''' </summary>
	Public Const TBL_SECURITYLIST As String = "tSecurity"

	Public Const TBL_COMMONSTRINGS As String = "CommonStrings"

	''' <summary>
	''' ChkForDuplicateWindowNames searches this table by Name.
	''' </summary>
	Public Const TBL_TIMEWINDOWS As String = "TimeWindows"
	Public Const TBL_WORKLISTALERT As String = "WorkListAlert"
	Public Const TBL_WORKLIST As String = "WorkList"
	Public Const TBL_WORKACTIONTYPES As String = "WorkActionTypes"
	Public Const TBL_WORKACTIONS As String = "WorkActions"

	'Multilang Table
	Public Const TBL_SYSTEMINFO As String = "Multilang"
	Public Const TBL_COMPARE As String = "tblCompare"
	Public Const TBL_PRSCHECK As String = "tblPRSCheck"
	Public Const TBL_MASTERREPORTINFO As String = "Master_Report"
	Public Const TBL_LOGOINDEX As String = "LogoIndex"
	Public Const TBL_SUBREPORTINFO As String = "Sub_Report"
	Public Const TBL_REPORTS As String = "Reports"

	Public Const TBL_PANELTYPEID As String = "Panel_Type_ID"
	Public Const TBL_ENCRYPTIONKEY As String = "tblEncryptionKey"

	Public Const TBL_PHONENUMBERS As String = "PhoneNumbers"

	'The Field Delimitor used to parse a Line ( new line) of Import Data
	Public IMPORT_FIELD_DELIMITER As String = DELIMITER

	'Global Variables
	Public gWarningLevel As Short
	''' <summary>
	''' Read from the registry value Setup\PIFDataDir; when that value is missing, c:\RPS\Database
	''' is written and used.
	''' </summary>
	Public gPIFDataDir As String
	''' <summary>
	''' Set to gPIFDataDir &amp; "\" &amp; LOCK_DIR and passed through CleanPath. CleanLockDirectory
	''' cleans or creates this folder.
	''' </summary>
	Public gLockDir As String
	''' <summary>
	''' Changed only when the registry value UserLocks is not empty; a missing value yields -1.
	''' </summary>
	Public gUserLocks As Int32
	''' <summary>
	''' The registry value DBVerify; when missing, 1 is written and used.
	''' </summary>
	Public gDBVerify As Short
	''' <summary>
	''' The registry value RPSPath, with c:\RPS as the fallback; gHelpFile is built on it.
	''' </summary>
	Public gAppPath As String
	Public gAppHelp As String
	Public gTracing As Boolean ' RnD Trace Flag
	Public gIDE As Boolean
	''' <summary>
	''' Filled by ComputerName(), which gives string 1098 when the system name cannot be read.
	''' </summary>
	Public gComputerName As String

	' About box variables
	Public gAboutBoxTitle As String
	''' <summary>
	''' Filled from the Installation section of RPS.sys. gRelease also gets the ServicePack value
	''' appended, and falls back to the executable's file version.
	''' </summary>
	Public gRelease As String
	Public gMajor As String
	Public gMinor As String
	Public gBuild As String
	''' <summary>
	''' Main sets this to True. WriteToActivity returns at once while it is False.
	''' </summary>
	Public gDBexists As Boolean

	'Utility Object Variables
	Public gErrObj As Object
	Public AuditLog As Object
	Public gUnattended As NET_RpsTLB.IDSComm
	''' <summary>
	''' Created in InitApplicationVariables. WriteToActivity uses its szUserName as the sender for
	''' most activity types.
	''' </summary>
	Public gOperator As clsOperator
	Public gPPCurrent As PEGDLL.clsPropertyPage
	''' <summary>
	''' Filled by LoadFeatures: the index is the feature ID and the value is the authority level
	''' needed; element 0 is left unset.
	''' </summary>
	Public gFeatures() As Object
	''' <summary>
	''' Created in InitApplicationVariables, or on first use by GetMultiString or GetSpecialString
	''' if they run before it.
	''' </summary>
	Public gString As NET_MultiString.clsMultiString

	' App Message
	Public App_Icon As String

	' App_About file
	Public gAboutBoxPic As String
	' App performance vars

	Public gAutoLogin As Boolean
	''' <summary>
	''' Like gAutoLogin: the registry text "1" means True, and a missing value is written as "1".
	''' </summary>
	Public gAutoLogout As Boolean


	Public gBackgroundTile As String 'pointer to background tile file
	''' <summary>
	''' The registry value PropertyPageColors, which defaults to 1 when missing.
	''' </summary>
	Public gPropertyPageColors As Integer

	' Panel Property Page
	Public gEditPanelFlag As Boolean
	Public gEditOperatorFlag As Boolean
	Public gNewPanelFlag As Boolean
	Public gNewOperatorFlag As Boolean


	''' <summary>
	''' Taken from gString.GetLanguageID during InitApplicationVariables.
	''' </summary>
	Public gLanguageID As String
	Public bLangChanged As Boolean

	Public glastFlexindexSelect As Short


	'Permission levels
	Public gVLPanel As Short
	Public gELPanel As Short
	Public gVLOperator As Short
	Public gELOperator As Short
	Public gVLHistory As Short
	Public gELHistory As Short
	Public gVLTemplate As Short
	Public gELTemplate As Short
	Public gVLActivity As Short
	Public gELActivity As Short
	Public gVLWindow As Short
	Public gELWindow As Short
	Public gVLReplace As Short
	Public gELReplace As Short
	Public gVLCommunicate As Short
	Public gELCommunicate As Short
	Public gLinkFlag As Boolean
	Public gflagSaveLinks As Boolean
	Public hMutex As IntPtr
	''' <summary>
	''' Read from the same RPSPath registry value as gAppPath, with the same c:\RPS fallback.
	''' </summary>
	Public gRPSInstalledPath As String
	'Variable used to Re-order screen entries INSERT CURRENT item at TOP
	Public gnCount As Short
	Public gCommObject As NET_RpsTLB.IPifDef


	Public gGV2SiaPlvCancel As Int32
	Public giPanelType As Int32

	'UPGRADE_NOTE: gsTempIncrRecvFileName is an incremental receive temp location it will be in Panelpath\file reference # + gsTempIncrRecvFileName example 0\Temp_IncrRecv.Dat
	Public Const gsTempIncrRecvFileName As String = "Temp_IncrRecv.Dat"

	Public Enum eButtons As Integer
		butNEW = 0
		butVIEW = 1
		butDELETE = 2
		butFIND = 3
		butOPEN = 4
		butFILTER = 5
		butCOMPARE = 6
		butNEWGROUP = 7
		butDELETEVIEW = 8
	End Enum

	Public Enum eDbArtifactType As Integer
		dbatInstallInfo = 1
		dbatUnlockInfo = 2
		dbatLockInfo = 3
		dbatRepositoryInfo = 4
	End Enum

	Public Enum eEntryModes As Integer
		entryNEW = 0
		entryVIEW = 1
		entryEDIT = 2
	End Enum

	Public Enum eFileActions As Integer
		FILE_RENAME = 0
		FILE_OVERWRITE = 1
		FILE_SKIP = 2
		FILE_SKIPALL = 3
		FILE_CANCEL = 4
		FILE_NOACTION = 5
	End Enum

	Public Enum eMatchListID As Integer
		mlidContains = 0
		mlidExact = 1
		mlidGreaterThan = 2
		mlidGreaterOrEqual = 3
		mlidLessThan = 4
		mlidLessOrEqual = 5
	End Enum

	Public Enum eModes As Integer
		modPanel = 0
		modHistory = 1
		modOperator = 2
		modTemplate = 3
		modActivity = 4
		modWindow = 5
	End Enum

	Public Enum eStatusType As Integer
		stCount = 1
		stSort = 2
		stAction = 3
		stStatus = 4
		stUser = 5
	End Enum

	Public Enum eStuffRecordTypes As Integer
		esrNOTSPECIFIC = 0
		esrPANEL = 1
	End Enum

	Public Enum eUnattendedStatus As Integer
		usNotApplicable = 0
		usEnabled = 1
		usDisabled = 2
	End Enum

	''' <summary>
	''' The communication event that the application itself caused (frmPanelView.DSCommEvent).
	''' </summary>
	Public Const eApplicationProbableCause As Integer = 1
	''' <summary>The communication event: changes made at the panel wait in Ramv\Temp_IncrRecv.Dat.</summary>
	Public Const eIncrementalReceive As Integer = 2

	''' <summary>
	''' The UnattendedStatus an imported panel gets from its panel type (see modImport).
	''' </summary>
	Public Enum eUnattendedStatusSpecial As Integer
		''' <summary>
		''' Defined from eUnattendedStatus, so a value of this enum compares equal to the matching
		''' eUnattendedStatus value: automatic is 1, disabled is 2.
		''' </summary>
		USS_AUTOMATIC = eUnattendedStatus.usEnabled
		USS_DISABLED = eUnattendedStatus.usDisabled
	End Enum
#End Region

#Region "Main Methods"

	''' <summary>
	''' Does nothing but set gDBexists; no statement after On Error can raise, so the message-box
	''' handler is never reached.
	''' </summary>
	Public Sub Main()
		gDBexists = True
		On Error GoTo MainErr

		Exit Sub

MainErr:
		MsgBox(Err.Description)

	End Sub

	''' <summary>
	''' Collapses doubled backslashes in szPathName in place and returns 0, or the error number. The
	''' search starts at position 2, so a leading "\\" network prefix survives. Example:
	''' "C:\\RPS\\\Db" loses one backslash per pass until it reads "C:\RPS\Db".
	''' </summary>
	Public Function CleanPath(ByRef szPathName As String) As Int32
		Dim szWork, szTemp1, szTemp2 As String
		Dim x As Short

		On Error GoTo CleanPath_Error

		szWork = szPathName
		x = InStr(2, szWork, "\\")

		Do While x > 0
			' Keeps the text before the pair, then joins on the text from the second backslash
			' onward. For "C:\\RPS", x is 3, giving "C:" & "\RPS".
			szTemp1 = Mid(szWork, 1, x - 1)
			szTemp2 = Mid(szWork, x + 1)
			szWork = szTemp1 & szTemp2
			' Searches again from position 2, because joining the two parts can form a new pair,
			' as with a run of three backslashes.
			x = InStr(2, szWork, "\\")
		Loop

		szPathName = szWork

		CleanPath = 0

CleanPath_Resume:
		On Error Resume Next
		Exit Function

CleanPath_Error:
		CleanPath = Err.Number
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "CleanPath()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume CleanPath_Resume

	End Function

	''' <summary>
	''' Splits szWorking into its directory (with trailing backslash), base name, extension and
	''' drive letter. It scans the bytes for backslash (92), dot (46) and colon (58). Example:
	''' "C:\RPS\Db\Data.mdb" has its last backslash at byte 9 and its last dot at byte 14. That
	''' gives PathName "C:\RPS\Db\", FileName "Data", Extension "mdb" and DriveLetter "C". Returns
	''' 0, or the error number with the outputs left unset.
	''' </summary>
	Public Function ParsePath(ByVal szWorking As String, Optional ByRef PathName As String = "", Optional ByRef FileName As String = "", Optional ByRef Extension As String = "", Optional ByRef DriveLetter As String = "") As Int32
		Dim bytData() As Byte
		Dim bytName() As Byte
		Dim bytPathBuffer() As Byte
		Dim szFile, szPath, szExt, szDrive As String
		Dim i, x As Short
		Dim lFirstColon, lLastDot, lLastBackSlash, lFirstBackSlash As Short
		Dim lEndBuffer As Short

		On Error GoTo ParsePath_Error

		' The bytes come from the system default ANSI code page. Byte indexes line up with
		' character positions only when each character is one byte, and the extension relies on
		' that through Mid(szWorking, ...).
		bytData = System.Text.Encoding.Default.GetBytes(StrConv(szWorking, VbStrConv.None, 0))
		lEndBuffer = UBound(bytData)

		For i = lEndBuffer To 0 Step -1
			If bytData(i) = 92 Then 'Backslash
				lLastBackSlash = i
				Exit For
			End If
		Next i
		'get position of last dot in filename
		'   this is the offset of the extension & length of the name
		For i = lEndBuffer To lLastBackSlash + 1 Step -1
			If bytData(i) = 46 Then 'period
				lLastDot = i
				Exit For
			End If
		Next i
		' No dot after the last backslash puts the name's end just past the last byte, so the
		' whole last segment is the name. The extension Mid then starts beyond the end and gives
		' "".
		If lLastDot = 0 Then
			lLastDot = lEndBuffer + 1
		End If

		'get position of 1st backslash
		For i = 0 To lEndBuffer
			If bytData(i) = 92 Then
				lFirstBackSlash = i
				Exit For
			End If
		Next i

		'get position of the colon (drive)
		For i = 0 To lFirstBackSlash
			' The colon search stops at the first backslash, so only a colon before it counts as a
			' drive. A colon at index 0 gives no drive, because 0 is also the "not found" value.
			If bytData(i) = 58 Then
				lFirstColon = i
				Exit For
			End If
		Next i

		' Holds bytes 0 through lLastBackSlash, which is the directory including its trailing
		' backslash. With no backslash, it is one zero byte, which the null cut below removes.
		ReDim bytPathBuffer(lLastBackSlash)
		i = 0

		If lLastBackSlash > 0 Then
			Do While i <= lLastBackSlash
				bytPathBuffer(i) = bytData(i)
				i = i + 1
			Loop
		End If

		' Sized two bytes larger than the name. The extra bytes stay zero, and the Chr(0) cut
		' after decoding drops them.
		ReDim bytName(lLastDot - lLastBackSlash)

		If lLastBackSlash > 0 Then
			i = lLastBackSlash + 1
		Else
			i = 0
		End If

		x = 0
		Do While i < lLastDot
			bytName(x) = bytData(i)
			i = i + 1
			x = x + 1
		Loop

		szPath = Trim(System.Text.Encoding.Default.GetString(bytPathBuffer))
		' Trim does not remove Chr(0), so the decoded text is cut at its first null. This is how
		' the unused zero bytes of both buffers are discarded.
		i = InStr(1, szPath, Chr(0))
		If i > 0 Then
			szPath = Mid(szPath, 1, i - 1)
		End If

		szFile = Trim(System.Text.Encoding.Default.GetString(bytName))
		i = InStr(1, szFile, Chr(0))
		If i > 0 Then
			szFile = Mid(szFile, 1, i - 1)
		End If

		If lLastDot > 0 Then
			' lLastDot is a zero-based byte index. Adding 1 makes it one-based for Mid, and
			' another 1 skips the dot itself.
			szExt = Mid(szWorking, lLastDot + 2)
		End If

		' The drive is taken as the first character only when a colon was found before the first
		' backslash, as in "C:\x".
		If lFirstColon > 0 Then
			szDrive = Mid(szWorking, 1, 1)
		End If

		PathName = szPath
		FileName = szFile
		Extension = szExt

		If Not IsNothing(DriveLetter) Then
			DriveLetter = szDrive
		End If

		ParsePath = 0

ParsePath_Resume:
		On Error Resume Next
		Exit Function

ParsePath_Error:
		ParsePath = Err.Number

		Resume ParsePath_Resume

	End Function

	''' <summary>
	''' Returns True when Dir finds a match for FileName. Dir without attributes does not report
	''' folders, so a folder path gives False, and a wildcard pattern gives True if anything
	''' matches. Error 53 (file not found) gives False; any other error leaves the default, which is
	''' also False.
	''' </summary>
	Public Function FileExists(ByVal FileName As String) As Boolean
		On Error GoTo FileExists_Error

		If Dir(FileName) = "" Then FileExists = False Else FileExists = True

FileExists_Resume:
		On Error Resume Next
		Exit Function

FileExists_Error:
		If Err.Number = 53 Then FileExists = False

		Resume FileExists_Resume

	End Function

	''' <summary>
	''' State follows the VB True value: -1 makes the form topmost, and any other value, including
	''' 1, makes it non-topmost.
	''' </summary>
	Public Sub set_top_most(ByRef frm As System.Windows.Forms.Form, ByRef State As Short)
		Dim value As Integer

		On Error GoTo Set_top_most_Error

		' hWndInsertAfter -1 is HWND_TOPMOST and -2 is HWND_NOTOPMOST, so State -1 keeps the form
		' above other windows. Flags 3 (SWP_NOSIZE Or SWP_NOMOVE) keep its size and place.
		If State = -1 Then
			value = SetWindowPos(frm.Handle.ToInt32, -1, 0, 0, 0, 0, 3)
		Else
			value = SetWindowPos(frm.Handle.ToInt32, -2, 0, 0, 0, 0, 3)
		End If


Set_top_most_Resume:
		On Error Resume Next
		Exit Sub

Set_top_most_Error:
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "set_top_most()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()

		Resume Set_top_most_Resume

	End Sub

	''' <summary>
	''' Finds szParam in szRecord as a plain substring, takes the first "=" after it, and returns
	''' the text up to the next Delimeter, or to the end of the record. Example: for
	''' "Port=2;Baud=9600", "Baud" and ";", x is 8 and y is 12, and no ";" follows, so the result is
	''' "9600". When the name or the "=" is missing, the result is string 383.
	''' </summary>
	Public Function Parameter(ByRef szRecord As String, ByRef szParam As String, ByRef Delimeter As String) As String
		Dim sTmp As String
		Dim x As Short
		Dim y As Short
		Dim z As Short

		On Error GoTo Parameter_Error

		'  initialize results
		sTmp = GetMultiString(383) 'empty

		' find position of szParam
		x = InStr(szRecord, szParam)

		If x > 0 Then 'found parameter name
			'  next look for the Equal sign
			y = InStr(x, szRecord, "=")

			If y > 0 Then   'found equal sign
				'  now look for the delimiter
				'    the end of the RECORD is not acceptable since the parameter may
				'    be an XML string
				'    so that check must be done in the calling routine.
				z = InStr(y, szRecord, Delimeter)
				' A zero z means no delimiter follows, so the value runs to the end of the record.
				If z = 0 Then
					sTmp = Mid(szRecord, y + 1)
				Else   'Found the end mark
					sTmp = Mid(szRecord, y + 1, z - y - 1)
				End If
			End If
			'  return the VALUE & OK
		End If
Parameter_Resume:
		Parameter = sTmp

		On Error Resume Next
		Exit Function

Parameter_Error:
		sTmp = GetMultiString(383)
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "Parameter()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume Parameter_Resume

	End Function

	''' <summary>
	''' Field numbers start at 1. For fieldx("a,b,c", 3, ","), the loop finds commas at 2 and 4,
	''' which leaves loc_prev at 5; no comma follows, so the result is "c". Asking for field 4, or
	''' for 0 or a negative field, ends with loc = 0 and returns string 383.
	''' </summary>
	Public Function fieldx(ByVal ts As String, ByVal field_no As Short, ByVal Delimeter As String) As String


		'  routine: fieldx
		'
		'  purpose: return a specific field from a string containing
		'    fields delimited by delim
		'
		'  on entry:  ts = the string
		'    field_no = the field # to be returned
		'
		'  on exit:   return the substring

		' note:
		' copied from STR_SUB by first removing the segment of code that processed
		'  the RIGHT keyword
		'

		On Error GoTo Fieldx_Error


		' local elements

		Dim loc As Int32
		Dim NumDelims As Short
		Dim loc_prev As Int32

		' Field 1 needs no count: it is everything before the first delimiter, or the whole string
		' when there is none.
		If field_no = 1 Then      ' special code for field no 1

			loc = InStr(ts, Delimeter) ' try to find the next delimeter

			If loc > 0 Then           ' found the next delim, take 1st part

				fieldx = Mid(ts, 1, loc - 1)

			Else                    ' didn't find the delim, take whole string

				fieldx = ts

			End If

			Exit Function
		End If

		' Here if we are looking for fields other than number 1

		' first, count # of delimeters until we get to the desired field

		loc_prev = 1                ' where did we find the nth delim

		NumDelims = 1

		Do
			' loc_prev moves one character past each delimiter found. NumDelims counts fields
			' started, and the loop stops when the wanted field's start is reached or no delimiter
			' is left.
			loc = InStr(loc_prev, ts, Delimeter)
			If loc > 0 Then       'OK, we found the next delim
				NumDelims = NumDelims + 1
				loc_prev = loc + 1
			End If               ' the # of delims found
		Loop Until (NumDelims = field_no) Or loc = 0       '   and the location of the last delim

		If loc = 0 Then         ' didn't find so many fields

			fieldx = GetMultiString(383)
			Exit Function
		End If

		' copy out the subfield

		loc = InStr(loc_prev, ts, Delimeter)

		If loc = 0 Then
			fieldx = Mid(ts, loc_prev) ' rest of the string, this was last field
		Else
			fieldx = Mid(ts, loc_prev, loc - loc_prev)
		End If

Fieldx_Resume:
		On Error Resume Next
		Exit Function

Fieldx_Error:
		fieldx = GetMultiString(383)

		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "fieldx()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume Fieldx_Resume


	End Function

	''' <summary>
	''' Counts delimiters plus one, but a delimiter at the very end does not start a new field.
	''' Example: "a;b;" has delimiters at 2 and 4, so x reaches 3, and since 4 equals Len it drops
	''' to 2. An empty string gives 0, because lLastDelim and Len are both 0. On error the error
	''' number is returned in place of the count.
	''' </summary>
	Public Function FieldCount(ByVal sList As String, ByVal Delimeter As String) As Short
		'return number of fields in a Record
		Dim x As Short
		Dim lLastDelim, lPos As Int32

		On Error GoTo FieldCount_Error

		x = 1
		lPos = 1
		lPos = InStr(lPos, sList, Delimeter)
		Do While lPos > 0
			lLastDelim = lPos
			x = x + 1
			lPos = InStr(lPos + 1, sList, Delimeter)
		Loop

		If lLastDelim = Len(sList) Then
			x = x - 1
		End If

		FieldCount = x

FieldCount_Resume:
		On Error Resume Next

		Exit Function

FieldCount_Error:
		FieldCount = Err.Number
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "FieldCount()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume FieldCount_Resume

	End Function

	''' <summary>
	''' Loads gFeatures, the authority level each security feature (eSecurityFeatureID) needs, from
	''' the security list table; a feature without a row needs none. Returns 0 or the error number.
	''' </summary>
	Public Function LoadFeatures() As Int32
		Dim db As DAO.Database
		Dim rs As DAO.Recordset
		Dim lReturn As Int32
		Dim i As Short

		On Error GoTo LoadFeatures_Error
		' The array is sized so that each ID from 1 to secDiagnostics indexes it directly.
		ReDim gFeatures(eSecurityFeatureID.secDiagnostics)
		lReturn = OpenSecureDB(TBL_SECURITYLIST, db, True)
		If lReturn Then Err.Raise(lReturn)
		lReturn = modDbObj.gDbObj.CreateDynaWise(db, rs, TBL_SECURITYLIST, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_SECURITYLIST, DAO.RecordsetOptionEnum.dbReadOnly)
		' Any failure code from CreateDynaWise is replaced by one fixed error number before it
		' reaches the handler.
		If lReturn Then Err.Raise(-2147218902)
		For i = 1 To UBound(gFeatures)
			rs.FindFirst("[FeatureID] = " & i)
			gFeatures(i) = IIf(rs.NoMatch, 0, rs.Fields("AuthorityLevel").Value)
		Next i
		rs.Close()
		db.Close()
		' The success path returns the function's default value, 0.
		Exit Function

LoadFeatures_Error:
		LoadFeatures = Err.Number
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "LoadFeatures()", , , , , gWarningLevel)
		gErrObj.LogError()
		gErrObj.Clear()
	End Function

	''' <summary>
	''' Loads the view and edit level pairs for eight areas from TBL_SECURITY. It looks each one up
	''' with FindFirst on the ID text and sets both levels to 0 when no row matches.
	''' </summary>
	Private Sub SetAuthorityLevels()
		Dim objUser As DAO.Database
		Dim rstuser As DAO.Recordset
		Dim lReturn As Int32


		On Error GoTo SetAuthorityLevels_Error
		lReturn = OpenSecureDB(TBL_SECURITY, objUser, False)
		If lReturn Then
			Err.Raise(lReturn)
		End If

		lReturn = modDbObj.gDbObj.CreateDynaWise(objUser, rstuser, TBL_SECURITY, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_SECURITY, DAO.RecordsetOptionEnum.dbReadOnly)
		If lReturn Then
			Err.Raise(-2147218902)
		End If

		' FindFirst works on the dynaset opened above. NoMatch tells whether a row with this ID
		' exists.
		rstuser.FindFirst("[ID]= 'Communicate'")
		If Not rstuser.NoMatch Then
			gVLCommunicate = rstuser.Fields("ViewLevel").Value
			gELCommunicate = rstuser.Fields("EditLevel").Value
		Else
			gVLCommunicate = 0
			gELCommunicate = 0
		End If

		rstuser.FindFirst("[ID]= 'Panel'")
		If Not rstuser.NoMatch Then
			gVLPanel = rstuser.Fields("ViewLevel").Value
			gELPanel = rstuser.Fields("EditLevel").Value
		Else
			gVLPanel = 0
			gELPanel = 0
		End If

		rstuser.FindFirst("[ID] = 'History'")
		If Not rstuser.NoMatch Then
			gVLHistory = rstuser.Fields("ViewLevel").Value
			gELHistory = rstuser.Fields("EditLevel").Value
		Else
			gVLHistory = 0
			gELHistory = 0
		End If

		rstuser.FindFirst("[ID] = 'Template'")
		If Not rstuser.NoMatch Then
			gVLTemplate = rstuser.Fields("ViewLevel").Value
			gELTemplate = rstuser.Fields("EditLevel").Value
		Else
			gVLTemplate = 0
			gELTemplate = 0
		End If

		rstuser.FindFirst("[ID] = 'Activity'")
		If Not rstuser.NoMatch Then
			gVLActivity = rstuser.Fields("ViewLevel").Value
			gELActivity = rstuser.Fields("EditLevel").Value
		Else
			gVLActivity = 0
			gELActivity = 0
		End If

		rstuser.FindFirst("[ID] = 'Window'")
		If Not rstuser.NoMatch Then
			gVLWindow = rstuser.Fields("ViewLevel").Value
			gELWindow = rstuser.Fields("EditLevel").Value
		Else
			gVLWindow = 0
			gELWindow = 0
		End If

		rstuser.FindFirst("[ID] = 'Replace'")
		If Not rstuser.NoMatch Then
			gVLReplace = rstuser.Fields("ViewLevel").Value
			gELReplace = rstuser.Fields("EditLevel").Value
		Else
			gVLReplace = 0
			gELReplace = 0
		End If

		rstuser.FindFirst("[ID] = 'Operator'")
		If Not rstuser.NoMatch Then
			gVLOperator = rstuser.Fields("ViewLevel").Value
			gELOperator = rstuser.Fields("EditLevel").Value
		Else
			gVLOperator = 0
			gELOperator = 0
		End If

' Runs after success and after errors. On Error Resume Next lets the Close calls pass even when
' the recordset or database was never opened.
SetAuthorityLevels_Resume:
		On Error Resume Next
		rstuser.Close()
		objUser.Close()
		rstuser = Nothing
		objUser = Nothing
		Exit Sub
SetAuthorityLevels_Error:
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "SetAuthorityLevels()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume SetAuthorityLevels_Resume
	End Sub

	''' <summary>
	''' Does nothing until gErrObj exists, so it can be called before InitApplicationVariables.
	''' Action goes into AddlText and Description into Description, and the object is cleared after
	''' logging.
	''' </summary>
	Public Sub WriteToLog(ByVal EventCode As String, Optional ByRef Action As String = "", Optional ByRef Module_Renamed As String = "", Optional ByRef Subroutine As String = "", Optional ByRef Description As String = "")
		If Not gErrObj Is Nothing Then
			gErrObj.Add(EventCode, , , , Today, TimeOfDay, , Module_Renamed, Subroutine, , , , , gWarningLevel)
			gErrObj.AddlText = Action
			gErrObj.Description = Description
			gErrObj.LogError()
			gErrObj.Clear()
		End If
	End Sub

	''' <summary>
	''' Adds one Activity entry through clsActivity.AddEntry. For login, logout, application start
	''' and application end, the sender is szGroup. For other types it is the current operator's
	''' user name when one is set, and otherwise szGroup. Nothing is written while gDBexists is
	''' False.
	''' </summary>
	Public Sub WriteToActivity(ByVal lActivityTypeID As eActivityTypesID, ByVal szGroup As String, ByVal szDetails As String, Optional ByRef szPanelGUID As String = "", Optional ByRef szPanelName As String = "", Optional ByRef szAcctNo As String = "")
		Dim szSenderGroup As String
		Dim PActivity As clsActivity
		On Error GoTo WriteToActivity_Error

		If Not gDBexists Then Exit Sub

		Select Case lActivityTypeID
			Case eActivityTypesID.atidLOGIN, eActivityTypesID.atidLOGOUT, eActivityTypesID.atidAPP_START, eActivityTypesID.atidAPP_END
				szSenderGroup = szGroup

			Case Else
				If Not gOperator Is Nothing Then
					If gOperator.szUserName <> "" Then
						szSenderGroup = gOperator.szUserName
					End If
				End If
				If szSenderGroup = "" Then
					szSenderGroup = szGroup
				End If
		End Select

		PActivity = New clsActivity
		With PActivity
			.lActivityTypeID = lActivityTypeID
			.sGroup = szSenderGroup
			.sDetails = szDetails
			.szPanelGUID = szPanelGUID
			.sPanelName = szPanelName
			.sAccountNum = szAcctNo
			.AddEntry()
		End With

WriteToActivity_Resume:
		On Error Resume Next
		PActivity = Nothing
		Exit Sub

WriteToActivity_Error:
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "WriteToActivity()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()

		Resume WriteToActivity_Resume
	End Sub

	''' <summary>
	''' Hands a panel's event data to a history writer chosen by panel type. RequestInfo supplies
	''' vInfo, and element 4 is a type name such as "Abc.clsX". The assembly file is the part before
	''' the first dot plus ".dll" in the application folder. The instance is created with case
	''' ignored and set up late-bound. If RequestInfo fails, the routine returns without doing
	''' anything.
	''' </summary>
	Public Sub WriteToHistory(ByRef CPanel As clsPanel, ByRef CPif As NET_RpsTLB.IPifDef, ByRef Data As Object, ByRef CallbackObj As Object)
		Dim vInfo As Object
		Dim oObj As Object

		On Error GoTo WriteToHistory_Error

		If RequestInfo(CPanel.lPanelTypeID, vInfo) <> 0 Then Exit Sub

		Dim sBaseDir As String = System.AppDomain.CurrentDomain.BaseDirectory
		' A type name with no dot makes IndexOf return -1, and Substring then raises; the handler
		' reports that error.
		Dim sAssemblyName As String = vInfo(4).Substring(0, vInfo(4).IndexOf("."))
		Dim AssyPath As String = System.IO.Path.Combine(sBaseDir, sAssemblyName + ".dll")
		Dim MyAssy As Reflection.Assembly = Reflection.Assembly.LoadFrom(AssyPath)

		oObj = MyAssy.CreateInstance(vInfo(4), True)

		With oObj
			.Pif = CPif
			.SetCallBack(CallbackObj)
			.PanelGUID = CPanel.szGUID
			.PanelName = CPanel.sName
			' PanelVersion is set only for the Ez300 panel type. EventBuffer is assigned last, so
			' by then the object already has its Pif, callback and panel identity.
			If oObj.Pif.PanelType = modPanelTypes.ePanelType.pnlEz300 Then
				.PanelVersion = CPanel.sRomRev
			End If
			.EventBuffer = Data
		End With

WriteToHistory_Resume:
		On Error Resume Next
		oObj = Nothing

		Exit Sub

WriteToHistory_Error:
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "WriteToHistory()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume WriteToHistory_Resume

	End Sub

	''' <summary>
	''' Sets up the application globals in a fixed order. The error object comes first so that later
	''' failures can be reported. The message variable names the current phase, and the handler puts
	''' it in AddlText. Any nonzero result from InitDbObj or InitDongleVariables is raised, and the
	''' function returns that error number.
	''' </summary>
	Public Function InitApplicationVariables() As Int32
		Dim lReturn As Int32
		Dim message As String
		Dim szTmpStr As String
		Dim lPropertyPageColors As Int32

		On Error GoTo InitApplicationVariables_Error

		InitApplicationVariables = SUCCESS

		gflagSaveLinks = False

		'Initialize the error object to be used through out the application
		message = "Init Error Object"
		gErrObj = New ErrorObject.clsErrorObject

		'Fill the properties required by the Error Object
		gErrObj.AppName = APP_NAME
		' The version text is major.minor.build from the running executable's file version, for
		' example "3.2.23".
		gErrObj.AppVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
		gErrObj.WarningLevel = gWarningLevel
		gErrObj.AppErrorFile = "RPS.err"

		'Initialize the Multistring Object
		gString = New NET_MultiString.clsMultiString

		'Get the Language ID from the Multistring Object and save it as a Global Variable
		gLanguageID = gString.GetLanguageID
		gAppHelp = gString.GetAppHelp

		message = "Read Registry Entries"

		' "-1" is the sentinel for a missing value: WriteToRegistry stores the default and the
		' default is used. Example: with no WarningLevel value, "5" is written and gWarningLevel
		' becomes 5.
		gWarningLevel = CShort(ReadFromRegistry(APP_NAME, "Setup", "WarningLevel", "-1"))
		If gWarningLevel = -1 Then
			WriteToRegistry(APP_NAME, "Setup", "WarningLevel", "5")
			gWarningLevel = 5
		End If

		gPIFDataDir = ReadFromRegistry(APP_NAME, "Setup", "PIFDataDir", "")
		If gPIFDataDir = "" Then
			WriteToRegistry(APP_NAME, "Setup", "PIFDataDir", "c:\RPS\Database")
			gPIFDataDir = "c:\RPS\Database"
		End If
		' If PIFDataDir ends in a backslash, this join yields "\\", which CleanPath collapses. For
		' example "c:\RPS\Database\" becomes "c:\RPS\Database\temp".
		gLockDir = gPIFDataDir & "\" & LOCK_DIR
		CleanPath(gLockDir)

		' The value is read twice. A stored empty string leaves gUserLocks at its current value,
		' while a missing value yields -1.
		If ReadFromRegistry(APP_NAME, "Setup", "UserLocks", "-1") <> "" Then
			gUserLocks = CInt(ReadFromRegistry(APP_NAME, "Setup", "UserLocks", "-1"))
		End If

		' AutoLogin, and AutoLogout below, are True only for the exact text "1"; a missing value
		' is stored as "1".
		szTmpStr = ReadFromRegistry(APP_NAME, "Setup", "AutoLogin", "-1")
		If szTmpStr = "-1" Then
			WriteToRegistry(APP_NAME, "Setup", "AutoLogin", "1")
			szTmpStr = "1"
		End If
		gAutoLogin = (szTmpStr = "1")

		szTmpStr = ReadFromRegistry(APP_NAME, "Setup", "AutoLogout", "-1")
		If szTmpStr = "-1" Then
			WriteToRegistry(APP_NAME, "Setup", "AutoLogout", "1")
			szTmpStr = "1"
		End If
		gAutoLogout = (szTmpStr = "1")

		'get the icon setting for the program's mdi form
		App_Icon = ReadFromRegistry(APP_NAME, "Setup", "Icon", "")
		gAboutBoxPic = ReadFromRegistry(APP_NAME, "Setup", "AboutBoxPic", "")
		gBackgroundTile = ReadFromRegistry(APP_NAME, "Setup", "BGTile", "")

		'Check if the Database needs verification; In a way checks for the corruption of DB
		gDBVerify = CShort(ReadFromRegistry(APP_NAME, "Setup", "DBVerify", "-1"))
		' A missing DBVerify value is stored as 1 and used as 1.
		If gDBVerify = -1 Then
			WriteToRegistry(APP_NAME, "Setup", "DBVerify", "1") 'Defaults to YES
			gDBVerify = 1
		End If

		gAppPath = ReadFromRegistry(APP_NAME, "Setup", "RPSPath", "")
		If gAppPath = "" Then
			WriteToRegistry(APP_NAME, "Setup", "RPSPath", "c:\RPS")
			gAppPath = "c:\RPS"
		End If
		gHelpFile = gAppPath & "\" & gAppHelp

		lPropertyPageColors = CInt(ReadFromRegistry(APP_NAME, "Setup", "PropertyPageColors", "-1"))
		If lPropertyPageColors = -1 Then
			WriteToRegistry(APP_NAME, "Setup", "PropertyPageColors", 1)
			lPropertyPageColors = 1
		End If
		gPropertyPageColors = lPropertyPageColors

		'RPS Path during installation
		gRPSInstalledPath = ReadFromRegistry(APP_NAME, "Setup", "RPSPath", "")
		If gRPSInstalledPath = "" Then
			WriteToRegistry(APP_NAME, "Setup", "RPSPath", "c:\RPS")
			gRPSInstalledPath = "c:\RPS"
		End If

		' InitDbObj must succeed before gOperator and the remaining globals are set.
		lReturn = InitDbObj()
		If lReturn Then Err.Raise(lReturn)

		gOperator = New clsOperator

		'Update the About box variables
		gRelease = Space(256)
		szTmpStr = Space(256)
		' GetPrivateProfileString returns the number of characters it copied, so Mid cuts the
		' 256-space buffer down to the value. RPS.sys is named without a folder, so the Windows
		' directory is searched.
		lReturn = GetPrivateProfileString("Installation", "Release", "0", gRelease, 256, "RPS.sys")
		gRelease = Mid(gRelease, 1, lReturn)

		lReturn = GetPrivateProfileString("Installation", "ServicePack", "     ", szTmpStr, 256, "RPS.sys")
		' The ServicePack text is appended directly. For example, Release "3.2" and ServicePack
		' "a" give "3.2a".
		gRelease = gRelease & Mid(szTmpStr, 1, lReturn)

		' A Release that is still the default "0" is replaced by the executable's file version.
		If gRelease = "0" Then
			gRelease = System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
		End If

		gMajor = Space(256)
		lReturn = GetPrivateProfileString("Installation", "Major", "0", gMajor, 256, "RPS.sys")
		gMajor = Mid(gMajor, 1, lReturn)

		gMinor = Space(256)
		lReturn = GetPrivateProfileString("Installation", "Minor", "0", gMinor, 256, "RPS.sys")
		gMinor = Mid(gMinor, 1, lReturn)

		gBuild = Space(256)
		lReturn = GetPrivateProfileString("Installation", "Build", "0", gBuild, 256, "RPS.sys")
		gBuild = Mid(gBuild, 1, lReturn)

		gAboutBoxTitle = Space(256)
		lReturn = GetPrivateProfileString("Installation", "Title", GetMultiString(1859), gAboutBoxTitle, 256, "RPS.sys")
		gAboutBoxTitle = Mid(gAboutBoxTitle, 1, lReturn)

		'Get the computer name as a global variable
		gComputerName = ComputerName()

		'Writes the Global dongle variables for later use by the application
		lReturn = InitDongleVariables()
		' The dongle globals are written before any of the program depends on them. A failure here
		' becomes the function's return value through the handler.
		If lReturn Then
			Err.Raise(lReturn)
		End If

InitApplicationVariables_Resume:
		On Error Resume Next
		Exit Function

InitApplicationVariables_Error:
		InitApplicationVariables = Err.Number
		' gErrObj is checked because this handler can run before the error object has been
		' created.
		If Not gErrObj Is Nothing Then
			gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "InitApplicationVariables()", , , , , gWarningLevel)
			gErrObj.AddlText = message
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
		End If


		Resume InitApplicationVariables_Resume
	End Function

	'Purpose: To Center the Form in the primary screen
	Public Sub CenterForm(ByRef ThisForm As System.Windows.Forms.Form)

		On Error GoTo CenterForm_Error

		' Centers the form on the full primary screen bounds, using integer halving in twips.
		' Example: a 1024-pixel screen and a 400-pixel form at 15 twips per pixel give (15360 -
		' 6000) \ 2 = 4680 twips, so the form's left edge is at 312 pixels.
		ThisForm.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(ThisForm.Height)) \ 2)
		ThisForm.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(ThisForm.Width)) \ 2)

CenterForm_Resume:
		On Error Resume Next
		Exit Sub

CenterForm_Error:
		gErrObj.Add(CStr(Err.Number), , , , Today, TimeOfDay, , mcMODULE_NAME, "CenterForm()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume CenterForm_Resume
	End Sub
#End Region

	'Checks if the Panel already exists in the Database. Notifies the User if it does
	Public Function ChkForDuplicatePnlNames(ByVal szPanelName As String) As Int32
		Dim SQL As String
		Dim objpnl As DAO.Database
		Dim rstpnl As DAO.Recordset
		Dim lReturn As Int32
		Dim lErr As Int32
		Dim bReadOnly As Boolean

		On Error GoTo ChkForDuplicatePnlNames_Error

		bReadOnly = False
		lReturn = OpenSecureDB(TBL_PANEL, objpnl, bReadOnly)
		If lReturn Then
			Err.Raise(lReturn)
		End If

		If InStr(1, szPanelName, "|") Then
			SQL = "SELECT Name FROM Panel WHERE Category = 'U'"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objpnl, rstpnl, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_PANEL, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstpnl.RecordCount > 0 Then
				rstpnl.MoveFirst()
				Do While Not rstpnl.EOF
					If StrComp(CStr(rstpnl.Fields("Name").Value), szPanelName, CompareMethod.Text) = 0 Then
						Err.Raise(-2147218200)
					End If
					rstpnl.MoveNext()
				Loop
			End If
		Else
			SQL = "SELECT Name FROM Panel WHERE Category = 'U' and Name = '" & SQL_String(szPanelName) & "'"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objpnl, rstpnl, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_PANEL, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstpnl.RecordCount > 0 Then
				Err.Raise(-2147218200)
			End If
		End If
		ChkForDuplicatePnlNames = SUCCESS

ChkForDuplicatePnlNames_Resume:
		On Error Resume Next
		rstpnl.Close()
		objpnl.Close()
		rstpnl = Nothing
		objpnl = Nothing
		Exit Function

ChkForDuplicatePnlNames_Error:
		lErr = Err.Number
		ChkForDuplicatePnlNames = lErr
		' The duplicate code is returned silently for the caller to handle. Only other errors are
		' shown and logged.
		If lErr <> -2147218200 Then
			gErrObj.Add(CStr(lErr), , , , Today, TimeOfDay, , mcMODULE_NAME, "ChkForDuplicatePnlNames()", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
		End If


		Resume ChkForDuplicatePnlNames_Resume
	End Function

	'Checks if the template already exists in the Database. Notifies the User if it does
	Public Function ChkForDuplicateTempNames(ByVal szTemplateName As String) As Int32
		Dim SQL As String
		Dim objpnl As DAO.Database
		Dim rstpnl As DAO.Recordset
		Dim lReturn As Int32
		Dim lErr As Int32
		Dim bReadOnly As Boolean

		On Error GoTo ChkForDuplicateTempNames_Error

		bReadOnly = False
		lReturn = OpenSecureDB(TBL_PANEL, objpnl, bReadOnly)
		If lReturn Then
			Err.Raise(lReturn)
		End If

		If InStr(1, szTemplateName, "|") Then
			SQL = "SELECT Name FROM Panel WHERE Category = 'T'"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objpnl, rstpnl, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_PANEL, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstpnl.RecordCount > 0 Then
				rstpnl.MoveFirst()
				Do While Not rstpnl.EOF
					If StrComp(CStr(rstpnl.Fields("Name").Value), szTemplateName, CompareMethod.Text) = 0 Then
						Err.Raise(-2147218199)
					End If
					rstpnl.MoveNext()
				Loop
			End If
		Else
			SQL = "SELECT Name FROM Panel WHERE Category = 'T' and Name = '" & SQL_String(szTemplateName) & "'"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objpnl, rstpnl, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_PANEL, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstpnl.RecordCount > 0 Then
				Err.Raise(-2147218199)
			End If
		End If
		ChkForDuplicateTempNames = SUCCESS

ChkForDuplicateTempNames_Resume:
		On Error Resume Next
		rstpnl.Close()
		objpnl.Close()
		rstpnl = Nothing
		objpnl = Nothing
		Exit Function


ChkForDuplicateTempNames_Error:
		lErr = Err.Number
		ChkForDuplicateTempNames = lErr
		If lErr <> -2147218199 Then
			gErrObj.Add(CStr(lErr), , , , Today, TimeOfDay, , mcMODULE_NAME, "ChkForDuplicateTempNames()", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
		End If


		Resume ChkForDuplicateTempNames_Resume
	End Function

	'Checks if the Window already exists in the Database. Notifies the User if it does
	Public Function ChkForDuplicateWindowNames(ByVal szWindowName As String) As Int32
		Dim SQL As String
		Dim objWin As DAO.Database
		Dim rstWin As DAO.Recordset
		Dim lReturn As Int32
		Dim lErr As Int32
		Dim bReadOnly As Boolean

		On Error GoTo ChkForDuplicateWindowNames_Error

		bReadOnly = False

		lReturn = OpenSecureDB(TBL_TIMEWINDOWS, objWin, bReadOnly)
		If lReturn Then
			Err.Raise(lReturn)
		End If

		If InStr(1, szWindowName, "|") Then
			SQL = "SELECT Name FROM TimeWindows"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objWin, rstWin, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_TIMEWINDOWS, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstWin.RecordCount > 0 Then
				rstWin.MoveFirst()
				Do While Not rstWin.EOF
					If StrComp(CStr(rstWin.Fields("Name").Value), szWindowName, CompareMethod.Text) = 0 Then
						Err.Raise(-2147218184)
					End If
					rstWin.MoveNext()
				Loop
			End If
		Else
			SQL = "SELECT Name FROM TimeWindows WHERE Name = '" & SQL_String(szWindowName) & "'"
			lReturn = modDbObj.gDbObj.CreateDynaWise(objWin, rstWin, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_TIMEWINDOWS, DAO.RecordsetOptionEnum.dbReadOnly)
			If lReturn Then
				Err.Raise(-2147218902)
			End If
			If rstWin.RecordCount > 0 Then
				Err.Raise(-2147218184)
			End If
		End If
		ChkForDuplicateWindowNames = SUCCESS

ChkForDuplicateWindowNames_Resume:
		On Error Resume Next
		rstWin.Close()
		objWin.Close()
		rstWin = Nothing
		objWin = Nothing
		Exit Function


ChkForDuplicateWindowNames_Error:
		lErr = Err.Number
		ChkForDuplicateWindowNames = lErr
		If lErr <> -2147218184 Then
			gErrObj.Add(CStr(lErr), , , , Today, TimeOfDay, , mcMODULE_NAME, "ChkForDuplicateWindowNames()", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()
		End If

		Resume ChkForDuplicateWindowNames_Resume

	End Function

	'Checks if the Operator already exists in the Database. Notifies the User if it does
	Public Function ChkForDuplicateOperatorNames(ByVal szOperatorName As String) As Int32
		Dim SQL As String
		Dim objOp As DAO.Database
		Dim rstOp As DAO.Recordset
		Dim lReturn As Int32
		Dim bReadOnly As Boolean

		On Error GoTo ChkForDuplicateOperatorNames_Error

		bReadOnly = False


		lReturn = OpenSecureDB(TBL_OPERATOR, objOp, bReadOnly)
		If lReturn Then
			Err.Raise(lReturn)
		End If

		SQL = "SELECT UserName FROM Operator"
		lReturn = modDbObj.gDbObj.CreateDynaWise(objOp, rstOp, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, TBL_OPERATOR, DAO.RecordsetOptionEnum.dbReadOnly)
		If lReturn Then
			Err.Raise(-2147218902)
		End If

		' With no rows, EOF is already True, so the comparison loop does not run and the result is
		' SUCCESS.
		If rstOp.RecordCount > 0 Then
			rstOp.MoveFirst()
		End If

		Do While Not rstOp.EOF
			If StrComp(szOperatorName, CStr(rstOp.Fields("UserName").Value), CompareMethod.Text) = 0 Then
				Err.Raise(-2147218192)
			End If
			rstOp.MoveNext()
		Loop

		ChkForDuplicateOperatorNames = SUCCESS

ChkForDuplicateOperatorNames_Resume:
		On Error Resume Next
		rstOp.Close()
		objOp.Close()
		rstOp = Nothing
		objOp = Nothing
		Exit Function


ChkForDuplicateOperatorNames_Error:
		ChkForDuplicateOperatorNames = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ChkForDuplicateOperatorNames()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume ChkForDuplicateOperatorNames_Resume
	End Function

	''' <summary>
	''' Asks standard.clsInfo for the information array of a panel type. The call succeeds (returns
	''' 0) only when the returned hash equals Hash of the key sent and vInfo has at least nine
	''' elements (UBound 8 or more). Otherwise it returns 1, or the error number. WriteToHistory
	''' reads element 4 of this array.
	''' </summary>
	Public Function RequestInfo(ByVal lPanelType As Int32, ByRef vInfo As Object) As Int32
		Dim vReturn As Object
		Dim lhash As Int32
		Dim objInfo As standard.clsInfo = New standard.clsInfo
		Dim sKey As String

		On Error GoTo RequestInfo_Error

		Randomize()
		sKey = "ABCD"
		lhash = objInfo.Request(sKey, lPanelType, vReturn)

		vInfo = vReturn.vInfo
		If lhash <> Hash(sKey) Or IsNothing(vInfo) Or UBound(vInfo) < 8 Then
			RequestInfo = 1
		Else
			RequestInfo = 0
		End If

RequestInfo_Resume:
		On Error Resume Next
		objInfo = Nothing
		vReturn = Nothing
		Exit Function

RequestInfo_Error:
		RequestInfo = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "RequestInfo()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		Resume RequestInfo_Resume

	End Function

	''' <summary>
	''' Starts unattended communication only when the registry value under Setup named by
	''' LogUnattended is 1. A missing value is stored as 0, which leaves the mode off. Port and
	''' Remote come from the registry with defaults of 2 and True, and the other serial and modem
	''' settings are fixed. Settings and the callback are set on the Unattended object before
	''' CommStartup; a startup failure is raised as a fixed error and reported.
	''' </summary>
	Public Sub InitUnattendedMode(ByRef CallbackObj As Object, ByRef LogUnattended As String)
		Dim Settings As NET_RpsTLB.ICommSettings
		Dim lReturn As Int32
		Dim iUnattendedMode As Short
		Dim bError As Boolean

		On Error GoTo InitUnattendedMode_Error

		iUnattendedMode = CShort(ReadFromRegistry(APP_NAME, "Setup", LogUnattended, "-1"))
		If iUnattendedMode = -1 Then
			WriteToRegistry(APP_NAME, "Setup", LogUnattended, "0")
			iUnattendedMode = 0
		End If

		If iUnattendedMode <> 1 Then
			Exit Sub
		End If

		' 1 = Enabled

		Settings = New NET_RpsTLB.ICommSettings

		With Settings
			.CommPort = CShort(ReadFromRegistry(APP_NAME, "Communications", "Commport", "-1"))
			If .CommPort = -1 Then
				WriteToRegistry(APP_NAME, "Communications", "Commport", "2")
				.CommPort = 2
			End If

			.Remote = CBool(ReadFromRegistry(APP_NAME, "Communications", "Remote", "-1"))
			' CBool("-1") is True, so this branch runs both when the value is missing and whenever
			' it is stored as true. Either way Remote ends up True and "True" is written back.
			If .Remote = CBool("-1") Then
				WriteToRegistry(APP_NAME, "Communications", "Remote", "True")
				.Remote = True
			End If

			.BaudRate = 110
			.DataBits = 8
			.Parity = "O"
			.StopBits = 2
			.ResetString = "ATZ"
			.InitString = "ATEQV1S7=135S9=3S10=255S0=0X&D2L1"

		End With


		' Create, Initialize, and Connect to the Unattended object
		gUnattended = CreateObject("Unattended.clsCommunication")
		gUnattended.Settings = Settings
		gUnattended.SetCallBack(CallbackObj)

		lReturn = gUnattended.CommStartup()
		If lReturn Then
			Err.Raise(-2147218704)
		End If


InitUnattendedMode_Resume:
		On Error Resume Next
		Settings = Nothing
		Exit Sub

InitUnattendedMode_Error:

		bError = True
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "InitUnattendedMode()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()

		Resume InitUnattendedMode_Resume

	End Sub

	' Does not work with full path file names
	Public Function ObtainUniqueFileName(ByRef sPath As String, ByRef sExtension As String, ByRef sFileName As String) As Int32
		Dim lReturn As Int32
		Dim lCounter As Int32
		Dim sBase As String
		Dim objLottery As clsLottery

		On Error GoTo ObtainUniqueFileName_Error

		objLottery = New clsLottery


		Do
			lReturn = objLottery.GetNextCounter(clsLottery.CounterNames.FID, lCounter)
			If lReturn Then
				Err.Raise(-2147218299)
			End If

			' Counters past eight digits wrap around. For example, 100000005 becomes 6, and the
			' name is "00000006" plus the extension.
			If lCounter > 99999999 Then
				lCounter = lCounter - 99999999
			End If

			sBase = VB6.Format(lCounter, "00000000")

			sFileName = sBase & "." & sExtension
		Loop While Dir(sPath & "\" & sFileName) <> ""

ObtainUniqueFileName_Resume:
		On Error Resume Next
		objLottery = Nothing
		Exit Function

ObtainUniqueFileName_Error:
		ObtainUniqueFileName = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ObtainUniqueFileName()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()

		Resume ObtainUniqueFileName_Resume
	End Function

	'Checks to see if the Expression only contains the chars listed in the ValidChars parameter
	Public Function IsValid(ByVal Expression As Object, ByVal ValidChars As String) As Boolean
		Dim CurrentChar As String
		Dim ValidChar As Boolean
		Dim i, j As Short

		On Error GoTo IsValid_Error

		For i = 1 To Len(Expression) 'for every char in the Expression
			ValidChar = False
			CurrentChar = Mid(Expression, i, 1)
			For j = 1 To Len(ValidChars) 'Check for validity
				If CurrentChar = Mid(ValidChars, j, 1) Then
					ValidChar = True
					Exit For
				End If
			Next
			If Not ValidChar Then Exit For
		Next
		IsValid = ValidChar

IsValid_Resume:
		On Error Resume Next
		Exit Function

IsValid_Error:
		IsValid = False

		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "IsValid()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		gErrObj.Clear()

		Resume IsValid_Resume

	End Function

	''' <summary>
	''' Accepts only the characters 0 to 9, so a sign, a space or a decimal point makes the result
	''' False. A bound of -1 means that bound is not checked, so -1 itself cannot be used as a
	''' limit. Example: IsNumber("300", 0, 255) is False. An empty string passes the digit loop and,
	''' with no bounds, returns True.
	''' </summary>
	Public Function IsNumber(ByVal szNumber As String, Optional ByRef lMinValue As Int32 = -1, Optional ByRef lMaxValue As Int32 = -1) As Boolean
		Dim i, j As Short
		Dim bValid As Boolean

		On Error Resume Next

		For i = 1 To Len(szNumber)
			bValid = False
			For j = 0 To 9
				If Mid(szNumber, i, 1) = CStr(j) Then
					bValid = True
					Exit For
				End If
			Next j
			If Not bValid Then
				IsNumber = False
				Exit Function
			End If
		Next i

		If lMinValue <> -1 Then
			If CInt(szNumber) < lMinValue Then
				IsNumber = False
				Exit Function
			End If
		End If

		If lMaxValue <> -1 Then
			If CInt(szNumber) > lMaxValue Then
				IsNumber = False
				Exit Function
			End If
		End If

		IsNumber = True
	End Function

	Public Function IsValidHost(ByVal sRemoteHost As String, Optional ByRef bAllowName As Boolean = True) As Int32
		Dim lLast As Short
		Dim szToken As String
		Dim lNext As Short
		Dim byCount As Byte
		Dim bNameAllowed As Boolean
		Dim lReturn As Int32

		On Error GoTo IsValidHost_Error

		If sRemoteHost <> "" Then

			If Right(sRemoteHost, 1) = "." Then
				Err.Raise(-2147218196)
			End If

			Do

				lNext = InStr(lLast + 1, sRemoteHost, ".")
				If lNext > 0 Then
					szToken = Mid(sRemoteHost, lLast + 1, lNext - lLast - 1)
					' byCount counts the dots passed so far. A valid four-part address ends with
					' byCount at 3.
					byCount = byCount + 1
					lLast = lNext
				Else
					szToken = Mid(sRemoteHost, lLast + 1)
				End If

				' Check for Numeric
				If IsNumber(szToken, -1, -1) Then
					' Test Legal Leadin
					If byCount = 0 Then
						Err.Raise(-2147218196)
					End If
					If byCount = 1 Then
						bNameAllowed = True
					End If
				Else
					If bNameAllowed Then
						Err.Raise(-2147218196)
					End If
				End If

				If bNameAllowed Then

					If Not IsNumber(szToken, 0, 255) Then
						Err.Raise(-2147218196)
					End If

				Else

					' Only the first part of a name is examined. The loop exits at once, and
					' byCount is forced to 3 to pass the final check. A name is refused where
					' names are not allowed.
					If bAllowName Then
						byCount = 3
						Exit Do
					Else
						Err.Raise(-2147218196)
					End If

				End If

			Loop While lNext > 0

			If byCount <> 3 Then
				Err.Raise(-2147218196)
			End If

		End If

		IsValidHost = 0

IsValidHost_Resume:
		On Error Resume Next
		Exit Function

IsValidHost_Error:
		lReturn = Err.Number
		IsValidHost = lReturn
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "IsValidHost()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		Resume IsValidHost_Resume

	End Function

	''' <summary>
	''' Shortens a path for display by replacing its first folder under the drive with "...".
	''' Example: "C:\A\B\C" becomes "C:\...\B\C". Each pass takes the last segment from ParsePath's
	''' FileName, which holds no extension, and moves one folder up until no backslash remains. A
	''' Source with no backslash gives an empty szPath, and the Mid below then raises, so that error
	''' number is returned.
	''' </summary>
	Public Function ReplaceDirWithDots(ByVal Source As String, ByRef Target As String) As Int32
		Dim szDrive, szPath, szFile As String
		Dim lPos As Short
		Dim szFiller As String

		On Error GoTo ReplaceDirWithDots_Error

		szFiller = New String(Chr(10), 4)

		Target = ""

		Do
			lPos = InStr(Source, "...\")
			If lPos > 0 Then
				' Each "...\" already in Source is overwritten with four line-feed characters.
				' That segment then has no backslash and is not split off as a folder of its own.
				Mid(Source, lPos, 4) = szFiller
			End If
		Loop While lPos > 0

		CleanPath(Source)

		Call ParsePath(Source, szPath, szFile, , szDrive)

		Source = Mid(szPath, 1, Len(szPath) - 1)

		Do While InStr(Source, "\") > 0
			Target = "\" & szFile & Target
			Call ParsePath(Source, szPath, szFile)
			Source = Mid(szPath, 1, Len(szPath) - 1) ' cut off trailing backslash
		Loop

		Target = szDrive & ":\..." & Target
		ReplaceDirWithDots = SUCCESS

ReplaceDirWithDots_Resume:
		On Error Resume Next
		Exit Function

ReplaceDirWithDots_Error:
		ReplaceDirWithDots = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ReplaceDirWithDots()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		Resume ReplaceDirWithDots_Resume
	End Function

	Public Sub CleanLockDirectory()
		On Error Resume Next
		' When gLockDir exists, each of its files that nothing holds is deleted; when it does not
		' exist, it is created. All errors are ignored.
		If Dir(gLockDir, FileAttribute.Directory) <> "" Then
			' Only files that no one holds open are deleted: a held file is a live lock.
			For Each szLockFile As String In System.IO.Directory.GetFiles(gLockDir)
				' The path is rebuilt as gLockDir & "\" & name. m_LockFiles compares paths as
				' exact strings, so a file held here is found only under the same spelling it was
				' opened with.
				szLockFile = gLockDir & "\" & System.IO.Path.GetFileName(szLockFile)
				If IsFileFree(szLockFile) Then Kill(szLockFile)
			Next
		Else
			MkDir(gLockDir)
		End If
	End Sub

	''' <summary>
	''' Returns True only when OpenLockFile can open and lock the file, and then closes it at once.
	''' Any error counts as held, whether this program holds the file (error 75) or another program
	''' does.
	''' </summary>
	Private Function IsFileFree(ByVal szFileName As String) As Boolean
		Dim iFileNumber As Integer = FreeFile()
		Try
			OpenLockFile(iFileNumber, szFileName)
			CloseLockFile(iFileNumber)
			Return True
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' The lock files this program holds open, by file number. Under Mono a file's share mode
	''' keeps out only other handles of this program; other programs are kept out by a byte-range
	''' lock, which is dropped when this program closes any handle on the file. So a held file is
	''' never opened again here.
	''' </summary>
	Private ReadOnly m_LockFiles As New Dictionary(Of Integer, String)

	''' <summary>
	''' Opens szFileName as a lock file: for writing, with no other writer allowed, and locked.
	''' Raises an error when this program or another one holds it.
	''' </summary>
	Public Sub OpenLockFile(ByVal iFileNumber As Integer, ByVal szFileName As String)
		' Checked before FileOpen so that a file this program already holds is not opened a second
		' time.
		SyncLock m_LockFiles
			If m_LockFiles.ContainsValue(szFileName) Then Err.Raise(75)
		End SyncLock
		FileOpen(iFileNumber, szFileName, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
		Try
			' Lock with no range locks the whole file. If it fails, the file number is closed so
			' nothing stays open, and the error goes on to the caller.
			Lock(iFileNumber)
		Catch
			FileClose(iFileNumber)
			Throw
		End Try
		SyncLock m_LockFiles
			' The file is recorded only after both the open and the lock have succeeded, so the
			' map lists only files actually held.
			m_LockFiles(iFileNumber) = szFileName
		End SyncLock
	End Sub

	''' <summary>Closes a file, which releases it when OpenLockFile opened it.</summary>
	Public Sub CloseLockFile(ByVal iFileNumber As Integer)
		SyncLock m_LockFiles
			m_LockFiles.Remove(iFileNumber)
		End SyncLock
		FileClose(iFileNumber)
	End Sub

	''' <summary>
	''' Reads the machine name into a 256-character buffer. On a result of 1 the text is cut at the
	''' first null. Empty or failed results become string 1098.
	''' </summary>
	Public Function ComputerName() As String
		Dim sTemp As String
		Dim dwSize As Int32
		Dim nPos As Int32

		On Error GoTo ComputerName_Error

		sTemp = Space(256)
		dwSize = 256
		nPos = GetComputerName(sTemp, dwSize)
		If nPos = 1 Then ' a successful return, then trim
			nPos = InStr(sTemp, Chr(0))
			If nPos > 0 Then
				sTemp = Left(sTemp, nPos - 1)
			End If
		End If

		sTemp = Trim(sTemp)
		If Len(sTemp) = 0 Then 'failure
			sTemp = GetMultiString(1098) 'none
		End If

		ComputerName = sTemp

ComputerName_Resume:
		On Error Resume Next
		Exit Function

ComputerName_Error:
		ComputerName = GetMultiString(1098) 'none
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ComputerName()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()
		Resume ComputerName_Resume
	End Function

	''' <summary>
	''' Doubles each single quote so the value can sit inside a quoted SQL literal. Example: "it's"
	''' has its quote at 3, so Mid(1,3) "it'" joined with Mid(3) "'s" gives "it''s". The next search
	''' starts at i + 2, past both quotes.
	''' </summary>
	Public Function SQL_String(ByVal szVal As String) As String
		Dim i As Short

		On Error GoTo SQL_String_Error

		SQL_String = szVal
		i = InStr(szVal, "'")
		Do While i > 0
			szVal = Mid(szVal, 1, i) & Mid(szVal, i)
			i = InStr(i + 2, szVal, "'")
		Loop
		SQL_String = szVal

SQL_String_Resume:
		On Error Resume Next
		Exit Function

SQL_String_Error:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SQL_String()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()

		Resume SQL_String_Resume
	End Function

	''' <summary>
	''' Returns the stored sort value for column Col. When Col is -1 it returns the whole array, and
	''' when Col is out of range it returns Default_Renamed. The defaults array has one entry per sd
	''' column, each set to Default_Renamed, and is used when nothing is stored. Errors also return
	''' Default_Renamed, which is assigned first for that reason.
	''' </summary>
	Public Function GetSortSetting(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal sd As IScreenData, ByVal Col As Short, Optional ByRef Default_Renamed As Short = 0) As Object
		Dim Setting As Object

		On Error GoTo GetSortSetting_Error

		GetSortSetting = Default_Renamed

		Dim defaults(sd.Cols - 1) As Short
		Dim i As Short
		For i = 0 To UBound(defaults)
			defaults(i) = Default_Renamed
		Next i
		Setting = GetSettingBufferI(lKey, szPath, szValue, defaults)
		If (Col >= LBound(Setting)) And (Col <= UBound(Setting)) Then
			GetSortSetting = Setting(Col)
		ElseIf Col = -1 Then
			GetSortSetting = Setting
		End If

GetSortSetting_Resume:
		On Error Resume Next
		Exit Function

GetSortSetting_Error:
		Resume GetSortSetting_Resume
	End Function

	''' <summary>
	''' Reads the full sort array (default 7 per column), changes column Col, copies it into a Short
	''' array and saves it with SaveSettingBufferI. An out-of-range Col saves nothing, and errors
	''' are ignored.
	''' </summary>
	Public Sub SaveSortSetting(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal sd As IScreenData, ByVal Col As Short, ByVal Sort As Short)
		Dim Setting As Object
		Dim iToSave() As Short
		Dim c As Short

		On Error GoTo SaveSortSetting_Error

		Setting = GetSortSetting(lKey, szPath, szValue, sd, -1, 7)

		If (Col >= LBound(Setting)) And (Col <= UBound(Setting)) Then

			Setting(Col) = Sort

			ReDim iToSave(UBound(Setting))
			For c = LBound(iToSave) To UBound(iToSave)
				iToSave(c) = Setting(c)
			Next c
			Call SaveSettingBufferI(lKey, szPath, szValue, iToSave)
		End If


SaveSortSetting_Resume:
		On Error Resume Next
		Exit Sub

SaveSortSetting_Error:
		Resume SaveSortSetting_Resume
	End Sub

	''' <summary>
	''' Works like GetSortSetting, but each column's default width comes from sd by column index. No
	''' default is assigned first, so an out-of-range Col, or an error, returns Nothing.
	''' </summary>
	Public Function GetWidthSetting(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal sd As IScreenData, ByVal Col As Short) As Object

		Dim Setting As Object

		On Error GoTo GetWidthSetting_Error

		Dim defaults(sd.Cols - 1) As Int32
		Dim i As Short
		For i = 0 To UBound(defaults)
			defaults(i) = sd(i)
		Next i
		Setting = GetSettingBufferL(lKey, szPath, szValue, defaults)
		If (Col >= LBound(Setting)) And (Col <= UBound(Setting)) Then
			GetWidthSetting = Setting(Col)
		ElseIf Col = -1 Then
			GetWidthSetting = Setting
		End If

GetWidthSetting_Resume:
		On Error Resume Next
		Exit Function

GetWidthSetting_Error:
		Resume GetWidthSetting_Resume
	End Function

	''' <summary>
	''' Reads every column width, replaces the width of column Col, and saves the whole array as
	''' Int32 values. An out-of-range Col saves nothing, and errors are ignored.
	''' </summary>
	Public Sub SaveWidthSetting(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal sd As IScreenData, ByVal Col As Short, ByVal Width As Int32)
		Dim Setting As Object
		Dim lToSave() As Int32
		Dim c As Short

		On Error GoTo SaveWidthSetting_Error


		Setting = GetWidthSetting(lKey, szPath, szValue, sd, -1)
		If (Col >= LBound(Setting)) And (Col <= UBound(Setting)) Then
			Setting(Col) = Width
			ReDim lToSave(UBound(Setting))
			For c = LBound(lToSave) To UBound(lToSave)
				'  save just the range of columns
				lToSave(c) = Setting(c)
			Next c
			Call SaveSettingBufferL(lKey, szPath, szValue, lToSave)
		End If


SaveWidthSetting_Resume:
		On Error Resume Next
		Exit Sub

SaveWidthSetting_Error:
		Resume SaveWidthSetting_Resume
	End Sub

	''' <summary>
	''' Reads key "&lt;SectionName&gt;_&lt;ColumnNo&gt;" from the APP_NAME section of the file
	''' gString.GetAppConfig names. Example: "Panel" and 2 look up "Panel_2". A missing or
	''' non-numeric value gives DefaultWidth.
	''' </summary>
	Public Function ColumnWidth(ByVal SectionName As String, ByVal ColumnNo As Int32, ByVal DefaultWidth As Int32) As Int32
		Dim lReturn As Int32
		Dim szWidth As String

		On Error GoTo ColumnWidth_Error

		ColumnWidth = DefaultWidth
		szWidth = Space(256)
		lReturn = GetPrivateProfileString(APP_NAME, SectionName & "_" & ColumnNo, DefaultWidth, szWidth, 256, gString.GetAppConfig)
		szWidth = Mid(szWidth, 1, lReturn)
		If IsNumeric(szWidth) Then
			ColumnWidth = CInt(szWidth)
		End If

ColumnWidth_Resume:
		On Error Resume Next
		Exit Function

ColumnWidth_Error:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ColumnWidth()", , , , , gWarningLevel)
		gErrObj.AddlText = "Section=" & SectionName & "; Column=" & CStr(ColumnNo)
		gErrObj.MsgBox_Renamed()
		gErrObj.LogError()
		gErrObj.Clear()

		Resume ColumnWidth_Resume

	End Function

	''' <summary>
	''' Returns a new GUID in braced form, 38 characters. Errors are logged at level 10 rather than
	''' at gWarningLevel.
	''' </summary>
	Public Function GetGUID(ByRef szNewGUID As String) As Int32


		On Error GoTo CreateGUID_Error

		GetGUID = FAILURE
		szNewGUID = System.Guid.NewGuid.ToString("B")
		GetGUID = SUCCESS

CreateGUID_Resume:
		On Error Resume Next
		Exit Function

CreateGUID_Error:

		GetGUID = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetGUID()", , , , , 10)
		gErrObj.AddlText = ""
		gErrObj.LogError()

		Resume CreateGUID_Resume
	End Function

	''' <summary>
	''' Formats a GUID structure through StringFromGUID2 into a pinned buffer and copies the result
	''' into szGUID. The pin is freed right after the call.
	''' </summary>
	Public Function GuidString(ByRef pguid As GUID, ByRef szGUID As String) As Int32
		Dim szBuffer As String
		Dim hglobal As System.Runtime.InteropServices.GCHandle
		Dim pstr As System.IntPtr

		On Error GoTo GuidString_Error

		' 38 characters hold the braced form: 32 hex digits, 4 dashes and 2 braces.
		szBuffer = New String(Chr(0), 38)

		' Get the string.
		hglobal = System.Runtime.InteropServices.GCHandle.Alloc(szBuffer, System.Runtime.InteropServices.GCHandleType.Pinned)

		' Get the address of the data array.
		pstr = hglobal.AddrOfPinnedObject()
		StringFromGUID2(pguid, pstr.ToInt32, 39)

		hglobal.Free()

		szGUID = szBuffer

		GuidString = SUCCESS

GuidString_Resume:
		On Error Resume Next
		Exit Function

GuidString_Error:
		GuidString = Err.Number
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GuidString()", , , , , 10)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		Resume GuidString_Resume
	End Function

	''' <summary>
	''' Creates gString on first use, so string lookups work even before InitApplicationVariables.
	''' Returns the base-language text for Index.
	''' </summary>
	Public Function GetMultiString(ByVal Index As Short) As String
		On Error GoTo GetMultiString_Error
		If gString Is Nothing Then
			gString = New NET_MultiString.clsMultiString

		End If

		If Not gString Is Nothing Then
			GetMultiString = gString.GetMultiStringBASE(Index)
		End If

GetMultiString_Resume:
		On Error Resume Next
		Exit Function

GetMultiString_Error:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetMultiString()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		Resume GetMultiString_Resume
	End Function

	''' <summary>
	''' Works like GetMultiString, but reads the SPECIAL string set.
	''' </summary>
	Public Function GetSpecialString(ByVal Index As Short) As String
		On Error GoTo GetSpecialString_Error
		If gString Is Nothing Then
			gString = New NET_MultiString.clsMultiString
		End If

		If Not gString Is Nothing Then
			GetSpecialString = gString.GetMultiStringSPECIAL(Index)
		End If

GetSpecialString_Resume:
		On Error Resume Next
		Exit Function

GetSpecialString_Error:
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetSpecialString()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		Resume GetSpecialString_Resume
	End Function
	''' <summary>
	''' Replaces every "%VariableName%" in Text with VariableValue. Example: "Panel %N% of %N%" with
	''' "N" and "3" gives "Panel 3 of 3". Each pass searches again from the start, so VariableValue
	''' must not contain the token itself. On error the original Text is returned.
	''' </summary>
	Public Function ReplaceVariable(ByVal Text As String, ByVal VariableName As String, ByVal VariableValue As String) As String
		Dim rTemp As String
		Dim lPos As Short

		On Error GoTo ReplaceVariable_Error

		rTemp = Text
		Do
			lPos = InStr(rTemp, "%" & VariableName & "%")
			If lPos > 0 Then
				' Len(VariableName) + 2 covers the name and both percent signs.
				rTemp = Mid(rTemp, 1, lPos - 1) & VariableValue & Mid(rTemp, lPos + Len(VariableName) + 2)
			End If
		Loop While lPos > 0
		ReplaceVariable = rTemp

ReplaceVariable_Resume:
		On Error Resume Next
		Exit Function

ReplaceVariable_Error:
		ReplaceVariable = Text
		gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ReplaceVariable()", , , , , gWarningLevel)
		gErrObj.AddlText = ""
		gErrObj.LogError()
		gErrObj.Clear()

		Resume ReplaceVariable_Resume

	End Function

	' hWnd is kept for backward compatibility only
	Public Sub ShowHelp(ByVal hWnd As Long)
		Dim lHelp As Int32

		On Error Resume Next

		If gHelpContextID = 0 Then
			lHelp = HH_DISPLAY_TOC
		Else
			lHelp = HH_HELP_CONTEXT
		End If

		Call HTMLHelp(0, gHelpFile, lHelp, gHelpContextID)
	End Sub

	''' <summary>
	''' Only calls ShowHelp; no return value is assigned, so it returns Nothing.
	''' </summary>
	Public Function DisplayHelpFile(ByVal hWnd As Long) As Object
		ShowHelp(hWnd)
	End Function

	' Modify the Audlogr location in Ini file to user path.
	' Return Error number or 0 for success
	Public Function ModifyAudlogr(ByVal szUserPath As String) As Int32
		Dim szPath As String
		Dim lReturn As Int32

		On Error GoTo ModifyAudlogr_Error

		'Check if the Passed in path has a backslash in the end of the Path
		'if yes ONLY then concatenate the filename to the Passed in path
		If Right(szUserPath, 1) = "\" Then
			szPath = ";DATABASE=" & szUserPath & "Auditlog.mdb"
		Else
			szPath = ";DATABASE=" & szUserPath & "\Auditlog.mdb"
		End If

		lReturn = WritePrivateProfileString("Attachments", "NetConnect", szPath, "Audlogr.ini")
		lReturn = WritePrivateProfileString("Attachments", "LocalConnect", szPath, "Audlogr.ini")

		'Initialize the error object to be used through out the application
		If Not gErrObj Is Nothing Then
			gErrObj = Nothing
		End If

		gErrObj = New ErrorObject.clsErrorObject

		'Fill the properties required by the Error Object
		gErrObj.AppName = APP_NAME
		gErrObj.AppVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart
		gErrObj.WarningLevel = 10
		gErrObj.AppErrorFile = "RPS.err"

ModifyAudlogr_Resume:
		On Error Resume Next
		Exit Function

ModifyAudlogr_Error:
		ModifyAudlogr = Err.Number

		If Not gErrObj Is Nothing Then
			gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ModifyAudlogr()", , , , , gWarningLevel)
			gErrObj.AddlText = ""
			gErrObj.MsgBox_Renamed()
			gErrObj.LogError()

		End If
		Resume ModifyAudlogr_Resume

	End Function

End Module
