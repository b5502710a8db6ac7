' Stands in for the panels' history handler NET_History.dll, NET_History.clsHistory, which
' modRemoteMan.WriteToHistory loads by file name (PanelTypeInfo.txt names it per panel type). It
' decodes the event buffer a panel gave (one event a line: "yyyy-MM-dd HH:mm:ss", area, event code,
' event name, details, tab-separated) and hands each event to the callback's DSHistorySaveNET.
Imports System.Globalization
Imports NET_RpsTLB

Public Class clsHistory
    Public Pif As IPifDef
    Public PanelGUID As String
    Public PanelName As String
    Public PanelVersion As String
    Private mCallBack As Object

    Public Sub SetCallBack(CallBackObj As Object)
        mCallBack = CallBackObj
    End Sub

    ''' <summary>Setting the buffer saves its events, in order.</summary>
    Public WriteOnly Property EventBuffer As Object
        Set(Value As Object)
            For Each sLine In CStr(Value).Split(ControlChars.Lf)
                Dim f() As String = sLine.TrimEnd(ControlChars.Cr).Split(ControlChars.Tab)
                If f.Length >= 5 Then mCallBack.DSHistorySaveNET(New clsEvent(Me, f))
            Next
        End Set
    End Property

    Private Class clsEvent
        Implements IHistory
        Private ReadOnly mHistory As clsHistory, f() As String

        Public Sub New(History As clsHistory, Fields() As String)
            mHistory = History
            f = Fields
        End Sub

        Public ReadOnly Property PanelGUID As String Implements IHistory.PanelGUID
            Get
                Return mHistory.PanelGUID
            End Get
        End Property
        Public ReadOnly Property PanelName As String Implements IHistory.PanelName
            Get
                Return mHistory.PanelName
            End Get
        End Property
        Public ReadOnly Property AreaNo As Integer Implements IHistory.AreaNo
            Get
                Return CInt(Val(f(1)))
            End Get
        End Property
        Public Property AcctNo As String Implements IHistory.AcctNo
        Public ReadOnly Property EventDate As Date Implements IHistory.EventDate
            Get
                Return Date.ParseExact(f(0), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            End Get
        End Property
        Public ReadOnly Property EventCode As String Implements IHistory.EventCode
            Get
                Return f(2)
            End Get
        End Property
        Public ReadOnly Property EventName As String Implements IHistory.EventName
            Get
                Return f(3)
            End Get
        End Property
        Public ReadOnly Property Details As String Implements IHistory.Details
            Get
                Return f(4)
            End Get
        End Property
    End Class
End Class
