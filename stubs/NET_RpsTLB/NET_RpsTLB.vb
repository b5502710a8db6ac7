' Stands in for the RPS type library NET_RpsTLB: the interfaces the panel window and its dialogs
' talk to (panel data file, data objects, history, reports, communication) and the creatable
' communication-settings and string objects. Members are those the library calls.

''' <summary>A panel's data file: values addressed by (parameter, index, item).</summary>
Public Interface IPifDef
    Property PanelType As Integer
    Property PanelName As String
    ReadOnly Property Passcode As String
    ReadOnly Property Datfile As String
    ReadOnly Property PRSCheckCount As Short
    Function LoadPIF(FileName As String) As Integer
    Function SavePIF(FileName As String) As Integer
    Function GetParam(Param As Integer, Index As Integer, Item As Integer, ByRef Value As Object) As Integer
    Function SetParam(Param As Integer, Index As Integer, Item As Integer, Value As Object) As Integer
    Function PRSCheck(PageNo As Short, Pages As Collection, Params As Collection, Items As Collection, Entries As Collection) As Integer
    Sub Destroy()
End Interface

''' <summary>One value of a parameter as shown in a grid cell, with its editor.</summary>
Public Interface IDSObject
    Enum eDSObjTypes
        DS_CHECK = 0
        DS_NUMBER = 7
        DS_TEXT = 8
        DS_OSP = 9 ' a set of days of the year: Value is Boolean(365)
        DS_LIST = 10
    End Enum
    ReadOnly Property Key As String
    ReadOnly Property Value As Object
    Property DisplayValue As String
    ' Top / Left are screen twips of the cell, Width / Height its size in twips.
    Sub Click(Owner As Form, Top As Integer, Left As Integer, Width As Integer, Height As Integer)
    Sub DblClick(Owner As Form, Top As Integer, Left As Integer, Width As Integer, Height As Integer)
End Interface

Public Interface IHistory
    ReadOnly Property PanelGUID As String
    ReadOnly Property PanelName As String
    ReadOnly Property AreaNo As Integer
    Property AcctNo As String
    ReadOnly Property Details As String
    ReadOnly Property EventDate As Date
    ReadOnly Property EventCode As String
    ReadOnly Property EventName As String
End Interface

Public Interface IReports
    Property PanelGUID As String
    Sub CallBack(CallBackObj As Object)
    Function StartCompareReport(Grid As Object) As Integer
    Function StartPRSCheckReport(PanelName As String) As Integer
End Interface

''' <summary>
''' The communication object: a call to the panel in Settings, or with no panel in Settings the
''' unattended listener. It calls the callback object back (the panel window's DS* members).
''' </summary>
Public Interface IDSComm
    Property Settings As ICommSettings
    Sub SetCallBack(CallBackObj As Object)
    Function CommStartup() As Integer
    Function CommShutdown() As Integer
    Function Send() As Integer
    Function Receive() As Integer
    Function GetHistory(ByRef EventBuffer As Object) As Integer
    Function Diagnostics(ByRef Status As String) As Integer
End Interface

''' <summary>How to reach one panel: port, modem, phone numbers, keys and data locks.</summary>
Public Class ICommSettings
    Public Enum eEncryptionTypes
        eTwoFish
    End Enum
    Public CommPort As Short
    Public Remote As Boolean
    Public BaudRate As Integer
    Public DataBits As Short
    Public Parity As String
    Public StopBits As Short
    Public ResetString, InitString, sPostDialString As String
    Public szPanelGUID, PIFDataFileName, sHelpFileName, sPanelName As String
    Public lPanelType, ProductID As Integer
    Public sDataPhone, sVoicePhone, sRemoteHost, sRemotePort, sTimeOut As String
    Public sEncryptionKey, sOneTimeCode, sTempPasscode As String
    Public EncryptionType As eEncryptionTypes
    Public ZoneOffset As Short
    ''' <summary>Each entry: {ID, Name, Type, Value}.</summary>
    Public ReadOnly DataLocks As New List(Of Object())

    Public Sub AddDataLock(ID As Integer, Name As String, LockType As Integer, Value As String)
        DataLocks.Add(New Object() {ID, Name, LockType, Value})
    End Sub
End Class

Public Class IString
End Class
