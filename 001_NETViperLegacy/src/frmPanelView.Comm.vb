Option Strict Off
Option Explicit On

''' <summary>
''' The panel window's calls to the panel and its account notes. The call goes through SDI, the
''' communication object (a NET_RpsTLB.IDSComm made by ProgId), which calls the window back:
''' DSValidateAccount and ShowMsgBox while it logs on, DSCommEvent, AutoSyncComplete after a send.
''' </summary>
Partial Friend Class frmPanelView

    ' Events DSHistorySaveNET saved during one Get History.
    Private m_lHistorySaved As Integer

    ''' <summary>
    ''' Connect: the account's communication settings (InitCommSettings), then the call. The
    ''' unattended listener gives up the modem for it. On failure the window stays disconnected.
    ''' </summary>
    Private Sub Connect()
        Dim CSettings As NET_RpsTLB.ICommSettings
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        SetCommState(eCommStates.csCONNECTING)
        ' InitCommSettings shows its own error.
        If InitCommSettings(m_Panel, CSettings) <> 0 Then GoTo Failed
        If Not gUnattended Is Nothing Then
            gUnattended.CommShutdown()
            gUnattended = Nothing
        End If
        SDI = CreateObject("Unattended.clsCommunication")
        SDI.Settings = CSettings
        SDI.SetCallBack(Me)
        lErr = SDI.CommStartup()
        If lErr Then Err.Raise(lErr)
        SetCommState(eCommStates.csCONNECTED)
        WriteToActivity(eActivityTypesID.atidPANEL_CONNECTED, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
        Exit Sub

ErrorHandler:
        ShowCommError("Connect()")
        Resume Failed
Failed:
        WriteToActivity(eActivityTypesID.atidCONNECTION_FAILED, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
        Hangup()
    End Sub

    ''' <summary>
    ''' Send/Receive. Yes sends the window's data to the panel; the communication object then stores
    ''' what the panel holds through AutoSyncComplete. No receives the panel's data for the operator
    ''' to compare, save or cancel in frmPanelUpdate, whose closing ends the call (DSCommEvent).
    ''' </summary>
    Private Sub SendReceive()
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        Select Case MsgBox(GetMultiString(11004), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, GetMultiString(640))
            Case MsgBoxResult.Yes
                SetCommState(eCommStates.csBUSY)
                lErr = PEG.PIF.SavePIF(m_Panel.PIFDataFileName)
                If lErr Then Err.Raise(lErr)
                lErr = SDI.Send()
                If lErr Then Err.Raise(lErr)
                DirtyPanel = False
                WriteToActivity(eActivityTypesID.atidPANEL_SYNC, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
                SetCommState(eCommStates.csCONNECTED)
            Case MsgBoxResult.No
                SetCommState(eCommStates.csBUSY)
                lErr = SDI.Receive()
                If lErr Then Err.Raise(lErr)
                ShowUpdateChoices()
        End Select
        Exit Sub

ErrorHandler:
        ShowCommError("SendReceive()")
        Resume EndCall
EndCall:
        Hangup()
    End Sub

    ''' <summary>
    ''' Get History: the panel's new events go through the panel type's history handler
    ''' (WriteToHistory), which saves each one with DSHistorySaveNET; the count saved is shown.
    ''' </summary>
    Private Sub GetHistory()
        Dim vData As Object
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        SetCommState(eCommStates.csBUSY)
        lErr = SDI.GetHistory(vData)
        If lErr Then Err.Raise(lErr)
        m_lHistorySaved = 0
        WriteToHistory(m_Panel, PEG.PIF, vData, Me)
        WriteToActivity(eActivityTypesID.atidHIST_GET_CURRENT, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
        SetCommState(eCommStates.csCONNECTED)
        MsgBox(ReplaceVariable(GetMultiString(11005), "COUNT", CStr(m_lHistorySaved)), MsgBoxStyle.Information, GetMultiString(642))
        Exit Sub

ErrorHandler:
        ShowCommError("GetHistory()")
        Resume EndCall
EndCall:
        Hangup()
    End Sub

    ''' <summary>Diagnostics: the panel's status report, shown and logged.</summary>
    Private Sub Diagnose()
        Dim sStatus As String
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        lErr = SDI.Diagnostics(sStatus)
        If lErr Then Err.Raise(lErr)
        WriteToActivity(eActivityTypesID.atidDIAGNOSTICS, "RPS", sStatus, m_Panel.szGUID, m_Panel.sName)
        MsgBox(sStatus, MsgBoxStyle.Information, GetMultiString(643))
        Exit Sub

ErrorHandler:
        ShowCommError("Diagnose()")
        Resume EndCall
EndCall:
        Hangup()
    End Sub

    ''' <summary>Disconnect: ends the call.</summary>
    Private Sub Disconnect()
        Hangup()
        WriteToActivity(eActivityTypesID.atidPANEL_DISCONNECT, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
    End Sub

    ''' <summary>Ends the call, if one is up; the window is disconnected again.</summary>
    Private Sub Hangup()
        On Error Resume Next
        If Not SDI Is Nothing Then SDI.CommShutdown()
        SDI = Nothing
        SetCommState(eCommStates.csDISCONNECTED)
    End Sub

    Private Sub ShowCommError(ByVal sProc As String)
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, sProc, , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
    End Sub

    ''' <summary>Account Notes: the panel's account notes in their own window (closed by CloseAccountNotes).</summary>
    Private Sub ShowAccountNotes()
        If m_objAccountNotes Is Nothing Then m_objAccountNotes = New clsAccountNotes
        m_objAccountNotes.Display(m_Panel.szGUID, m_Panel.sName)
    End Sub

    ''' <summary>Closing the window ends its call and closes its account notes.</summary>
    Private Sub frmPanelView_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        CloseAccountNotes()
        If Not SDI Is Nothing Then SDI.CommShutdown()
        SDI = Nothing
    End Sub
End Class
