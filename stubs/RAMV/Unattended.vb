' Stands in for the main program's communication object Unattended.clsCommunication (a
' NET_RpsTLB.IDSComm): the modem and, at the far end of the line, the panels. Neither can be had
' here, so both are files under <RPSPath>\Panels (RPSPath from HKLM\SOFTWARE\Ixdalin\RPS\Setup):
' - COM<CommPort>: the modem's port, held by one call or by the unattended listener at a time; the
'   modem commands sent are written to it.
' - <number>\: the panel that answers the data number (its digits): panel.dat, its programming (the
'   file format of NET_RpsTLB.clsPifFile); events.txt, its event log, one event a line
'   "yyyy-MM-dd HH:mm:ss<TAB>area<TAB>code<TAB>name<TAB>details"; events.ptr, how many of them were
'   read out; device.txt, its own settings as Account=, Datalock= and Key= lines; exchanged, written
'   at each exchange of data with RPS.
' Received data goes where the callers read it: <RPSPath>\tempdat.000, and data changed at the panel
' since the last exchange <RPSPath>\Ramv\Temp_IncrRecv.Dat. Refusals and faults are raised.
Imports System.IO
Imports System.Linq
Imports NET_RpsTLB

Namespace Unattended
    Public Class clsCommunication
        Implements IDSComm
        ' The callback's DSCommEvent event: the panel's own changes wait in Temp_IncrRecv.Dat.
        Private Const EV_INCREMENTAL_RECEIVE As Integer = 2
        Private mPort As FileStream
        Private mCallBack As Object
        Private mPanel As String

        Public Property Settings As ICommSettings Implements IDSComm.Settings

        Public Sub SetCallBack(CallBackObj As Object) Implements IDSComm.SetCallBack
            mCallBack = CallBackObj
        End Sub

        Private Shared Function RPSPath(ParamArray parts() As String) As String
            Dim s = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Ixdalin\RPS\Setup", "RPSPath", Nothing))
            Return Path.Combine({If(s = "", "c:\RPS", s)}.Concat(parts).ToArray())
        End Function

        Private Function PanelFile(sName As String) As String
            Return Path.Combine(mPanel, sName)
        End Function

        Private Sub Modem(sCommand As String)
            Dim b = Text.Encoding.ASCII.GetBytes(sCommand & vbCr)
            mPort.Write(b, 0, b.Length)
            mPort.Flush()
        End Sub

        ' Hangs up, then raises the reason.
        Private Sub Fail(sReason As String)
            CommShutdown()
            Err.Raise(vbObjectError + 1100, "Unattended", sReason)
        End Sub

        Private Sub CheckCall()
            If mPanel Is Nothing Then Err.Raise(vbObjectError + 1101, "Unattended", "No call to a panel is up.")
        End Sub

        ''' <summary>
        ''' Takes the port. With a panel in Settings it dials the panel's data number and logs on (the
        ''' panel checks the encryption key, its data lock and the passcode; the callback's
        ''' DSValidateAccount judges the account the panel reports: 0 same, 1 none stored, 3 another
        ''' panel, which the operator may accept), then hands on the panel's changes since the last
        ''' exchange. Without a panel it waits for calls. Returns 0.
        ''' </summary>
        Public Function CommStartup() As Integer Implements IDSComm.CommStartup
            Dim sPort As String = RPSPath("Panels", "COM" & Settings.CommPort)
            Directory.CreateDirectory(Path.GetDirectoryName(sPort))
            Try
                mPort = New FileStream(sPort, FileMode.Append, FileAccess.Write, FileShare.Read)
            Catch ex As IOException
                Err.Raise(vbObjectError + 1102, "Unattended", "COM" & Settings.CommPort & " is in use.")
            End Try
            Modem(Settings.ResetString)
            Modem(Settings.InitString)
            If Settings.szPanelGUID = "" Then
                Modem("ATS0=1")
                Return 0
            End If

            Dim sNumber As New String(("" & Settings.sDataPhone).Where(AddressOf Char.IsDigit).ToArray())
            Modem("ATDT" & sNumber & Settings.sPostDialString)
            mPanel = RPSPath("Panels", sNumber)
            If sNumber = "" OrElse Not File.Exists(PanelFile("panel.dat")) Then Fail("NO CARRIER: no panel answers the number '" & Settings.sDataPhone & "'.")
            Dim dev = Device()
            If dev("Key") <> "" AndAlso dev("Key") <> Settings.sEncryptionKey Then Fail("The panel does not answer to this account's encryption key.")
            If dev("Datalock") <> "" AndAlso Not Settings.DataLocks.Any(Function(l) CStr(l(3)) = dev("Datalock")) Then Fail("The panel is locked by a data lock that this account does not hold.")
            Dim pif As New clsPifFile
            pif.LoadPIF(PanelFile("panel.dat"))
            If pif.Passcode <> Settings.sTempPasscode Then Fail("The panel refused the passcode.")
            Select Case CInt(mCallBack.DSValidateAccount(dev("Account")))
                Case 0, 1
                Case 3
                    If mCallBack.ShowMsgBox("The panel reports account " & dev("Account") & ", another panel's. Connect anyway?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "RPS") <> MsgBoxResult.Yes Then Fail("The call was ended.")
                Case Else
                    Fail("The panel's account " & dev("Account") & " is not this account's; the call was refused.")
            End Select

            If File.Exists(PanelFile("exchanged")) AndAlso File.GetLastWriteTimeUtc(PanelFile("panel.dat")) > File.GetLastWriteTimeUtc(PanelFile("exchanged")) Then
                Directory.CreateDirectory(RPSPath("Ramv"))
                File.Copy(PanelFile("panel.dat"), RPSPath("Ramv", "Temp_IncrRecv.Dat"), True)
                Exchanged()
                mCallBack.DSCommEvent(EV_INCREMENTAL_RECEIVE, 0, "Unattended", Nothing)
            End If
            Return 0
        End Function

        ' device.txt; Account, Datalock and Key are "" when not given.
        Private Function Device() As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String) From {{"Account", ""}, {"Datalock", ""}, {"Key", ""}}
            If File.Exists(PanelFile("device.txt")) Then
                For Each s In File.ReadAllLines(PanelFile("device.txt"))
                    Dim i = s.IndexOf("="c)
                    If i > 0 Then d(s.Substring(0, i).Trim()) = s.Substring(i + 1).Trim()
                Next
            End If
            Return d
        End Function

        Private Sub Exchanged()
            File.WriteAllText(PanelFile("exchanged"), CStr(Now))
        End Sub

        Private Function Events() As String()
            If Not File.Exists(PanelFile("events.txt")) Then Return New String() {}
            Return File.ReadAllLines(PanelFile("events.txt")).Where(Function(s) s.Trim() <> "").ToArray()
        End Function

        ' Events read out before; a log shorter than that was cleared, so none.
        Private Function ReadCount() As Integer
            If File.Exists(PanelFile("events.ptr")) Then ReadCount = CInt(Val(File.ReadAllText(PanelFile("events.ptr"))))
            If ReadCount > Events().Length Then ReadCount = 0
        End Function

        ''' <summary>
        ''' The panel takes the account's data file (Settings.PIFDataFileName) and is read back: the
        ''' callback's AutoSyncComplete stores what the panel now holds, with the send time.
        ''' </summary>
        Public Function Send() As Integer Implements IDSComm.Send
            CheckCall()
            File.Copy(Settings.PIFDataFileName, PanelFile("panel.dat"), True)
            Receive()
            mCallBack.AutoSyncComplete(Now)
            Return 0
        End Function

        ''' <summary>The panel's data goes to &lt;RPSPath&gt;\tempdat.000.</summary>
        Public Function Receive() As Integer Implements IDSComm.Receive
            CheckCall()
            File.Copy(PanelFile("panel.dat"), RPSPath("tempdat.000"), True)
            Exchanged()
            Return 0
        End Function

        ''' <summary>The events not read out before, one a line (vbLf); from now on they count as read.</summary>
        Public Function GetHistory(ByRef EventBuffer As Object) As Integer Implements IDSComm.GetHistory
            CheckCall()
            Dim ev = Events()
            EventBuffer = String.Join(vbLf, ev.Skip(ReadCount()))
            File.WriteAllText(PanelFile("events.ptr"), CStr(ev.Length))
            Return 0
        End Function

        Public Function Diagnostics(ByRef Status As String) As Integer Implements IDSComm.Diagnostics
            CheckCall()
            Dim pif As New clsPifFile, dev = Device(), ev = Events()
            pif.LoadPIF(PanelFile("panel.dat"))
            Status = "Panel: " & pif.PanelName & " (type " & pif.PanelType & ")" & vbCrLf &
                "Account: " & If(dev("Account") = "", "none", dev("Account")) & vbCrLf &
                "Programmed: " & File.GetLastWriteTime(PanelFile("panel.dat")) & vbCrLf &
                "Events: " & ev.Length & ", not read out: " & ev.Length - ReadCount() & vbCrLf &
                "Data lock: " & If(dev("Datalock") = "", "off", "on") & vbCrLf &
                "Line: COM" & Settings.CommPort & ", " & Settings.BaudRate & " baud, " & Settings.DataBits & Settings.Parity & Settings.StopBits
            Return 0
        End Function

        ''' <summary>Hangs up and frees the port.</summary>
        Public Function CommShutdown() As Integer Implements IDSComm.CommShutdown
            If mPort IsNot Nothing Then
                Modem("ATH")
                mPort.Close()
            End If
            mPort = Nothing
            mPanel = Nothing
            Return 0
        End Function
    End Class
End Namespace
