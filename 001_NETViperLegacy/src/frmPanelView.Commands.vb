Option Strict Off
Option Explicit On

''' <summary>
''' The panel window's toolbar dispatch, page history and OK / Save / Cancel buttons.
''' </summary>
Partial Friend Class frmPanelView

    ''' <summary>
    ''' Sets the window up for a loaded and locked panel (clsPanelView): the PEG with the panel's
    ''' data file, the page tree and speed index, the toolbar and captions, then shows the first
    ''' page. Returns 0 or the error number.
    ''' </summary>
    Friend Function ShowPanel(ByVal Panel As clsPanel) As Integer
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        m_Panel = Panel
        giPanelType = m_Panel.lPanelTypeID
        bPanelEditable = m_Panel.Locked
        btnAL = eToolbarButtons.tbSecurity
        m_szPIFDataFile = m_Panel.PIFDataFileName
        PEG = New PEGDLL.clsPEG
        PEGHook = PEG
        PEG.TREE = TreeView1
        PEG.PIF = CreateObject(m_Panel.PDName)
        lErr = PEG.PIF.LoadPIF(m_szPIFDataFile)
        If lErr Then Err.Raise(lErr)

        InitializeImageList()
        InitializeViperToolbar()
        lErr = LoadPanel()
        If lErr Then Err.Raise(lErr)
        lErr = LoadPEG()
        If lErr Then Err.Raise(lErr)
        VBLM_SetProperties()
        Me.Text = m_Panel.sName
        lblPanel.Text = ReplaceVariable(lblPanel.Text, "PANEL", m_Panel.sName)
        lblLastReceive.Text = m_Panel.dLastReceive
        lblLastSend.Text = m_Panel.dLastSend
        lblLastModified.Text = m_Panel.dLastModified
        SetCommState(eCommStates.csDISCONNECTED)

        m_bAllowPPSet = True
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        Exit Function

ErrorHandler:
        ShowPanel = Err.Number
    End Function

    ''' <summary>An edit in the grid makes the panel dirty, so Save is offered.</summary>
    Private Sub PEGHook_DataChanged() Handles PEGHook.DataChanged
        DirtyPanel = True
    End Sub

    ''' <summary>Toolbar buttons in toolbar order; ButtonClick takes them.</summary>
    Friend Enum eToolbarButtons As Short
        tbBack = 0
        tbForward = 1
        tbCheck = 2
        tbCompare = 3
        tbFind = 4
        tbConnect = 5
        tbSend = 6
        tbViewHistory = 7
        tbGetHistory = 8
        tbDiag = 9
        tbStop = 10
        tbSecurity = 11
        tbSoftware = 12
        tbAccountNotes = 13
    End Enum

    ''' <summary>Fields of a tree node's Tag, "key;page id".</summary>
    Private Enum eProperty As Short
        Key = 1
        PropertyPage = 2
    End Enum

    ''' <summary>
    ''' Keeps the Back / Forward history: iPageIndex -1 adds the page after the current one,
    ''' dropping the pages ahead of it; otherwise the page was reached by Back or Forward and
    ''' iPageIndex is its position.
    ''' </summary>
    Private Sub UpdateCoolButtonHistory(ByVal sPageKey As String, ByVal sPageName As String, ByVal iPageIndex As Short)
        With m_PageHistory
            If iPageIndex >= 0 Then
                .PageIndex = iPageIndex
            Else
                Do While .PageNames.Count > .PageIndex
                    .PageKeys.Remove(.PageKeys.Count)
                    .PageNames.Remove(.PageNames.Count)
                Loop
                .PageKeys.Add(sPageKey)
                .PageNames.Add(sPageName)
                .PageIndex = .PageNames.Count
            End If
            obtnBack.Enabled = .PageIndex > 1
            obtnForward.Enabled = .PageIndex < .PageNames.Count
        End With
    End Sub

    Private Sub ButtonClick(ByVal iButton As eToolbarButtons)
        Dim szGUID, szName, szPifFile As String

        On Error GoTo ErrorHandler

        Select Case iButton
            Case eToolbarButtons.tbCheck
                Call New frmPRSCheck().Display(PEG.PIF, m_Panel.sName, m_Panel.szGUID)
                ' Mono leaves this window disabled after a dialog that ends by hiding itself.
                Enabled = True
            Case eToolbarButtons.tbCompare
                If New frmSelectPanel().GetPanelGUID(m_Panel.lPanelTypeID, szGUID, szName, szPifFile) = 0 And szGUID <> "" Then
                    Call New frmCompare().Display(PEG, m_Panel.PDName, m_Panel.PIFDataFileName, m_Panel.sName, m_Panel.szGUID, szPifFile, szName, szGUID)
                End If
                Enabled = True
            Case eToolbarButtons.tbFind
                If FReplace Is Nothing OrElse FReplace.IsDisposed Then FReplace = New frmReplace
                FReplace.Display(Me, bPanelEditable)
            Case eToolbarButtons.tbViewHistory
                Call New frmUnitHistory().Display(m_Panel.szGUID, m_Panel.sName)
            Case eToolbarButtons.tbSecurity
                SetAuthorityLevel()
            Case eToolbarButtons.tbSoftware
                If PEG.SaveLevels(IIf(m_Panel.lPanelTypeID = ePanelType.pnlEz300 And Not chkExpert.Checked, gAppPath & "\PegDefs\EZ300PRS_basic.peg", m_Panel.PEGFileName)) Then Err.Raise(-2147218149)
                btnAL = eToolbarButtons.tbSecurity
                VisibleToolbarButton(btnAL) = True
            Case eToolbarButtons.tbConnect
                Connect()
            Case eToolbarButtons.tbSend
                SendReceive()
            Case eToolbarButtons.tbGetHistory
                GetHistory()
            Case eToolbarButtons.tbDiag
                Diagnose()
            Case eToolbarButtons.tbStop
                Disconnect()
            Case eToolbarButtons.tbAccountNotes
                ShowAccountNotes()
        End Select
        Exit Sub

ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ButtonClick()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
    End Sub

    ''' <summary>
    ''' F5 or the Security button, at authority level 15: the view and edit levels of the parameter
    ''' under the grid cursor. A change shows at once, and the button becomes Accept (tbSoftware),
    ''' which writes the levels into the PEG file the page came from.
    ''' </summary>
    Private Sub SetAuthorityLevel()
        Dim frm As frmAuthorityLevels
        Dim prm As PEGDLL.clsPEGParameter
        Dim iRow, vl, el As Short

        On Error GoTo ErrorHandler

        If gOperator.iAuthorityLevel < 15 Or ppCurrent Is Nothing Then Exit Sub
        iRow = IIf(chkPivot.CheckState = CheckState.Checked, vsfGrid.Col, vsfGrid.Row)
        If iRow < 1 Or iRow > ppCurrent.ParameterCount Then Exit Sub
        prm = ppCurrent.PEGParameters.Item(iRow)
        vl = prm.ViewLevel
        el = prm.EditLevel
        frm = New frmAuthorityLevels
        If frm.Display(vl, el, prm.Text) = 0 Then
            prm.ViewLevel = vl
            prm.EditLevel = el
            ppCurrent.Refresh(gOperator.iAuthorityLevel)
            btnAL = eToolbarButtons.tbSoftware
            VisibleToolbarButton(btnAL) = True
        End If
        frm.Dispose()
        Exit Sub

ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SetAuthorityLevel()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
    End Sub

    ''' <summary>
    ''' Writes the grid's values to the panel's data file, stores it with the panel, saves the Panel
    ''' row and logs the change. Returns 0 or the error number.
    ''' </summary>
    Private Function SavePanel() As Integer
        Dim lErr As Integer

        On Error GoTo ErrorHandler

        lErr = PEG.PIF.SavePIF(m_Panel.PIFDataFileName)
        If lErr Then Err.Raise(lErr)
        Call New RAMV.DatFileIntegration.DatFileOperations().UpdateDATFileInDatabase(m_Panel.szGUID, "temp_vl.dat")
        m_Panel.dLastModified = Now
        lblLastModified.Text = m_Panel.dLastModified
        lErr = m_Panel.Save(Nothing)
        If lErr Then Err.Raise(lErr)
        WriteToActivity(eActivityTypesID.atidACCT_CHANGE, "RPS", m_Panel.sName, m_Panel.szGUID, m_Panel.sName)
        DirtyPanel = False
        Exit Function

ErrorHandler:
        SavePanel = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SavePanel()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
    End Function

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        SavePanel()
    End Sub

    ''' <summary>Saves unsaved changes, then closes the window.</summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If DirtyPanel Then
            If SavePanel() <> 0 Then Exit Sub
        End If
        CloseWindow()
    End Sub

    ''' <summary>
    ''' Communication events for this panel. eApplicationProbableCause means the application ended
    ''' the session (the received-data window closed): the call ends. eIncrementalReceive: the
    ''' panel's own changes are waiting to be taken in.
    ''' </summary>
    Public Sub DSCommEvent(ByVal lEvent As Integer, ByVal lCode As Integer, ByVal sSource As String, ByVal oData As Object)
        If lEvent = eApplicationProbableCause Then Hangup()
        If lEvent = eIncrementalReceive Then DoIncrementalReceive()
    End Sub

    ''' <summary>Closes the window without saving.</summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        CloseWindow()
    End Sub

    ''' <summary>
    ''' Keeps the column widths the operator dragged in the PEG, releases the panel's lock and lets
    ''' the window close.
    ''' </summary>
    Private Sub CloseWindow()
        If m_bColWidthDirty Then SaveColWidthChange()
        m_Panel.LockRecord(False)
        bOkToClose = True
        Me.Close()
    End Sub
End Class
