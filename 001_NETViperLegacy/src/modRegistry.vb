Option Strict Off
Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' Settings under HKEY_LOCAL_MACHINE\SOFTWARE\Ixdalin\&lt;app&gt;\&lt;section&gt;, e.g. RPS\Setup, the key the
''' service pack reads too. Values are strings.
''' </summary>
Module modRegistry
	Private Const REG_ROOT As String = "SOFTWARE\Ixdalin\"

	''' <summary>
	''' Returns the value, or sDefault when the key or the value does not exist.
	''' </summary>
	Public Function ReadFromRegistry(ByVal sApp As String, ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
		Dim oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(REG_ROOT & sApp & "\" & sSection)
		If oKey Is Nothing Then Return sDefault
		ReadFromRegistry = CStr(oKey.GetValue(sKey, sDefault))
		oKey.Close()
	End Function

	''' <summary>
	''' Writes the value, creating the key when needed.
	''' </summary>
	Public Sub WriteToRegistry(ByVal sApp As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
		Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(REG_ROOT & sApp & "\" & sSection)
		oKey.SetValue(sKey, sValue)
		oKey.Close()
	End Sub

	''' <summary>
	''' Per-column settings kept as one comma-separated value under szPath in the hive that lKey
	''' names (HKEY_LOCAL_MACHINE or, otherwise, HKEY_CURRENT_USER). A missing value gives the
	''' defaults.
	''' </summary>
	Public Function GetSettingBufferI(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal defaults() As Short) As Object
		Dim sValue As String = ReadSettingBuffer(lKey, szPath, szValue)
		If sValue = "" Then Return defaults
		Return Array.ConvertAll(sValue.Split(","c), Function(s) CShort(s))
	End Function

	Public Function GetSettingBufferL(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal defaults() As Int32) As Object
		Dim sValue As String = ReadSettingBuffer(lKey, szPath, szValue)
		If sValue = "" Then Return defaults
		Return Array.ConvertAll(sValue.Split(","c), Function(s) CInt(s))
	End Function

	Public Sub SaveSettingBufferI(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal values() As Short)
		HiveKey(lKey).CreateSubKey(szPath).SetValue(szValue, String.Join(",", values))
	End Sub

	Public Sub SaveSettingBufferL(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String, ByVal values() As Int32)
		HiveKey(lKey).CreateSubKey(szPath).SetValue(szValue, String.Join(",", values))
	End Sub

	Private Function ReadSettingBuffer(ByVal lKey As Int32, ByVal szPath As String, ByVal szValue As String) As String
		Dim oKey As RegistryKey = HiveKey(lKey).OpenSubKey(szPath)
		If oKey Is Nothing Then Return ""
		ReadSettingBuffer = CStr(oKey.GetValue(szValue, ""))
		oKey.Close()
	End Function

	Private Function HiveKey(ByVal lKey As Int32) As RegistryKey
		If lKey = &H80000002 Then Return Registry.LocalMachine
		Return Registry.CurrentUser
	End Function
End Module
