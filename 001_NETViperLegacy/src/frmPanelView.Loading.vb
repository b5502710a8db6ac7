' This part of the panel view form loads a panel's PEG definition and its property pages, sets
' which toolbar buttons show for each communication state, and handles clicks on the navigation
' toolbar. LoadPanel resets the PEG, loads a definition file and fills the speed index list.
' LoadPEG then loads any page not yet loaded behind a progress form and gives every page the
' form's grid. Most routines send errors to a handler that returns Err.Number, reports and logs it
' through gErrObj, and resumes at a cleanup label, so zero means success. Back and Forward clicks
' step through m_PageHistory and reselect the matching tree node.
Partial Friend Class frmPanelView
    Inherits System.Windows.Forms.Form

    '   This type is used to store the page history for the navigation bar

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' LoadPEG
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Private Function LoadPEG() As Integer

        ' Any failure, including a nonzero page-load code raised below, jumps to ErrorHandler,
        ' which still runs the cleanup at ErrorExit.
        On Error GoTo ErrorHandler

        Dim ObjProgress As System.Windows.Forms.Form
        Dim rc As Integer
        Dim ProgBar As System.Windows.Forms.ProgressBar
        Dim PPage As PEGDLL.clsPropertyPage
        Dim sText As String

        ' Pages are loaded once per PEG; if it is already loaded, nothing is shown and 0 is
        ' returned.
        If Not PEG.Loaded Then

            PEG.IsViperLegacyParent = True

            ObjProgress = New frmProgress
            ProgBar = CType(ObjProgress, frmProgress).ProgressBar1
            ' The bar gets one step per page, so with 12 pages Maximum is 12 and Value reaches 12
            ' after the last page.
            ProgBar.Maximum = PEG.PropertyPages.Count
            ProgBar.Value = 0

            Cursor = System.Windows.Forms.Cursors.WaitCursor
            ObjProgress.Show()
            ObjProgress.TopMost = True
            ObjProgress.Text = GetMultiString(632) 'Loading Pages
            For Each PPage In PEG.PropertyPages
                ' DoEvents lets the progress form repaint between page loads.
                System.Windows.Forms.Application.DoEvents()
                ProgBar.Value = ProgBar.Value + 1
                If Not PPage.Loaded Then
                    rc = PEG.LoadPropertyPage(PPage.ID)
                    ' A nonzero load code is raised so the handler reports it and the function
                    ' returns that code; pages after the failing one are not loaded.
                    If rc Then
                        Err.Raise(rc)
                    End If
                End If

                '   Set the progress text
                sText = GetMultiString(633) 'Preparing
                ' The localized "Preparing" text has its PAGE variable filled with the current
                ' page's caption.
                sText = ReplaceVariable(sText, "PAGE", PPage.Text)
                CType(ObjProgress, frmProgress).lblActivity.Text = sText

                '   Make sure our grid is the same
                PPage.Grid = vsfGrid

            Next

        End If

        LoadPEG = 0

ErrorExit:
        ' This cleanup runs on success and after an error; Resume Next keeps a failing step here
        ' from raising again.
        On Error Resume Next

        ObjProgress.Close()
        ObjProgress = Nothing
        ProgBar = Nothing
        PPage = Nothing
        Cursor = System.Windows.Forms.Cursors.Default

        Exit Function

ErrorHandler:
        ' The error number becomes the return value so callers can test for nonzero.
        LoadPEG = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "LoadPEG()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume ErrorExit

    End Function

    ''' <summary>
    ''' Asks RequestInfo for point pt and sets the ByRef bAllowed. The Check button needs element 5
    ''' of the returned info, and both history buttons need element 6. Every other button is
    ''' allowed. Returns 0, or the error number if anything fails.
    ''' </summary>
    Private Function CheckAvailableFeatureList(ByRef pt As Integer, ByRef currButton As Object, ByRef bAllowed As Boolean) As Integer

        On Error GoTo ErrorHandler

        Dim vInfo As Object
        Dim rc As Integer

        '   Get the list of available properties
        rc = RequestInfo(pt, vInfo)
        Select Case currButton

            Case btnCheck      '   Update parameters
                ' And does not short-circuit, so vInfo(5) is read even when rc is nonzero; an
                ' error there goes to the handler and leaves bAllowed as it was.
                bAllowed = (rc = 0) And vInfo(5)

            Case btnHistory, btnGetHistory   '   Get history & extract history
                bAllowed = (rc = 0) And vInfo(6)

            Case Else   '   default all other buttons
                bAllowed = True

        End Select

        CheckAvailableFeatureList = 0

ErrorExit:
        On Error Resume Next

        Exit Function

ErrorHandler:
        CheckAvailableFeatureList = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "CheckAvailbleFeatureList()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume ErrorExit

    End Function

    ''' <summary>
    ''' Picks the button set for the new state and stores the state. csBUSY passes an empty set.
    ''' Nothing is assigned on success, so the result is 0 unless the handler sets it.
    ''' </summary>
    Private Function SetCommState(ByVal NewState As eCommStates) As Integer

        On Error GoTo ErrorHandler

        Dim btnMask As Object

        Select Case NewState

            Case eCommStates.csCONNECTING
                btnMask = New Object() {btnCheck, btnCompare, btnFindReplace, btnAL, btnAccountNotes}

                ' The previous state chooses the message. Coming from DISCONNECTED shows none, an
                ' already-connecting state shows one localized notice, and any other state shows
                ' another. The state change goes ahead in every case.
                Select Case mComState
                    Case eCommStates.csDISCONNECTED
                    Case eCommStates.csCONNECTING
                        MsgBox(GetMultiString(634), MsgBoxStyle.Information, "RPS")
                    Case Else
                        MsgBox(GetMultiString(635), MsgBoxStyle.OkOnly)
                End Select

            Case eCommStates.csCONNECTED

                btnMask = New Object() {btnCheck, btnCompare, btnFindReplace, btnAL, btnSendReceive, btnHistory, btnGetHistory, btnDiagnostics, btnDisconnect, btnAccountNotes}

            Case eCommStates.csDISCONNECTED

                btnMask = New Object() {btnCheck, btnCompare, btnFindReplace, btnAL, btnCall, btnHistory, btnAccountNotes}
                ' With no call up, the unattended listener (when the registry turns it on) has the modem.
                If gUnattended Is Nothing Then InitUnattendedMode(Me, "UnattendedMode")

            Case eCommStates.csBUSY

                btnMask = New Object() {}

            Case eCommStates.csLOCALCONNECTED

                btnMask = New Object() {btnCheck, btnCompare, btnFindReplace, btnAL, btnDisconnect, btnHistory, btnAccountNotes}

        End Select

        ' mComState is stored before the buttons change, so the next call compares against this
        ' state.
        mComState = NewState

        ViewToolButtons(btnMask, True)

ErrorExit:
        On Error Resume Next

        Exit Function

ErrorHandler:
        SetCommState = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SetCommState", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume ErrorExit

    End Function

    ''' <summary>
    ''' LoadPanel has no error handler, so a failed reset (vbObjectError + 3359) or a failed load
    ''' (vbObjectError + 3360) goes up to the caller. The reset must succeed before a definition is
    ''' loaded.
    ''' </summary>
    Private Function LoadPanel() As Integer

        Dim I As Integer
        Dim strPEGFileName As String

        I = PEG.Reset_Renamed
        If I Then
            Err.Raise(vbObjectError + 3359)
        End If

        'EZ Peg name display will differ for basic and expert, however
        'whether a panel is EZ or not is determined by its datatable name and
        'not the PEG name selected on the property sheet.

        If ((m_Panel.lPanelTypeID = ePanelType.pnlEz300) And (Not chkExpert.Checked)) Then
            strPEGFileName = gAppPath & "\PegDefs\EZ300PRS_basic.peg"
            I = PEG.Load(strPEGFileName)
        Else
            I = PEG.Load(m_Panel.PEGFileName)
        End If

        If I Then
            Err.Raise(vbObjectError + 3360)
        End If

        ' Clearing first keeps a reload from adding the speed indexes twice.
        listSpeedIndex.Items.Clear()

        Dim vItem As Object
        For Each vItem In PEG.SpeedIndexes
            listSpeedIndex.Items.Add(vItem)
        Next

        LoadPanel = 0

    End Function
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' ShowMsgBox
    ''' </summary>
    ''' <remarks>
    ''' The PEG needs to be able to call the MessageDialog in a specifc way so we 
    ''' provide this wrapper for it.
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Function ShowMsgBox(ByRef Prompt As Object, Optional ByRef Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef Title As Object = Nothing, Optional ByRef HelpFile As Object = Nothing, Optional ByRef Context As Object = Nothing) As MsgBoxResult

        ' Any error from MsgBox is ignored, and the function then returns the default
        ' MsgBoxResult.
        On Error Resume Next
        ShowMsgBox = MsgBox(Prompt, Buttons, Title)

    End Function

    ''' <summary>
    ''' Searches siblings from aNode depth-first for the first node whose PropertyPage field of its
    ''' ";"-separated Tag is not "0". That value goes into Tag_Renamed, and the node's Index within
    ''' its own parent is returned. The caller must pass "0" in Tag_Renamed, or the search stops at
    ''' the first leaf. For example, with A(field "0") holding child B(field "5"), Tag_Renamed
    ''' becomes "5" and B.Index is returned.
    ''' </summary>
    Private Function GetNodeIndex(ByVal aNode As System.Windows.Forms.TreeNode, ByRef Tag_Renamed As Object) As Integer

        On Error GoTo ErrorHandler

        Dim strLoc As String

        If Not aNode Is Nothing Then
            Do
                strLoc = fieldx(aNode.Tag, eProperty.PropertyPage, ";")
                If strLoc <> "0" Then
                    Tag_Renamed = strLoc
                    GetNodeIndex = aNode.Index
                    Exit Do
                Else
                    ' The recursion returns with Tag_Renamed still "0" when the subtree has no
                    ' page, and the loop then moves to the next sibling.
                    GetNodeIndex = GetNodeIndex(aNode.FirstNode, Tag_Renamed)
                    If Tag_Renamed = "0" Then
                        aNode = aNode.NextNode
                    Else
                        Exit Do
                    End If
                End If
            Loop Until aNode Is Nothing
        End If

ErrorExit:
        On Error Resume Next

        Exit Function

ErrorHandler:
        GetNodeIndex = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetNodeIndex", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume ErrorExit

    End Function

    ''' <summary>
    ''' Shows the update form for the current PEG and panel. Unlike the functions, this handler
    ''' calls Clear on gErrObj after logging.
    ''' </summary>
    Private Sub ShowUpdateChoices()

        Dim frmPanelUpdateLoc As frmPanelUpdate

        On Error GoTo ErrorHandler

        frmPanelUpdateLoc = New frmPanelUpdate

        frmPanelUpdateLoc.Display(PEG, m_Panel)

        frmPanelUpdateLoc = Nothing
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

ErrorExit:
        On Error Resume Next

        frmPanelUpdateLoc = Nothing
        Exit Sub

ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ShowUpdateChoices", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume ErrorExit

    End Sub

    ' The DirtyPanel property flag indicates if the display is currently in a scenario
    ' where there is a potential for the data to be modified and need to saved. This property
    ' will enable or disable the save button.
    Private Property DirtyPanel() As Boolean
        Get
            DirtyPanel = m_bPanelDirty
        End Get
        Set(ByVal bStatus As Boolean)
            m_bPanelDirty = bStatus
            cmdSave.Enabled = bStatus
        End Set
    End Property

    ' Expert Mode
    Public Property ExpertMode() As Boolean
        Get

            Return m_bExpertMode

        End Get

        Set(ByVal Value As Boolean)

            ' Setting this only stores the flag; LoadPanel chooses the definition from
            ' chkExpert.Checked, not from this value.
            m_bExpertMode = Value

        End Set
    End Property

#Region "Menu Button Events"
    ''' <summary>
    ''' Back and Forward compute a history index. Every other key is passed to ButtonClick as its
    ''' enum value and leaves nIndex at -1, which skips the navigation block.
    ''' </summary>
    Private Sub tbrNav_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As AxComctlLib.IToolbarEvents_ButtonClickEvent)

        On Error GoTo ErrorHandler

        Dim N As System.Windows.Forms.TreeNode
        Dim nIndex As Short = -1

        Select Case eventArgs.button.Key

            Case "BtnBack"

                '- Back
                nIndex = m_PageHistory.PageIndex - 1

            Case "BtnForward"

                '- Forward
                nIndex = m_PageHistory.PageIndex + 1

            Case "BtnCheck"
                ButtonClick(eToolbarButtons.tbCheck)

            Case "BtnCompare"
                ButtonClick(eToolbarButtons.tbCompare)

            Case "BtnFind"
                ButtonClick(eToolbarButtons.tbFind)

            Case "BtnConnect"
                ButtonClick(eToolbarButtons.tbConnect)

            Case "BtnSend"
                ButtonClick(eToolbarButtons.tbSend)

            Case "BtnViewHistory"
                ButtonClick(eToolbarButtons.tbViewHistory)

            Case "BtnGetHistory"
                ButtonClick(eToolbarButtons.tbGetHistory)

            Case "BtnDiag"
                ButtonClick(eToolbarButtons.tbDiag)

            Case "BtnStop"
                ButtonClick(eToolbarButtons.tbStop)

            Case "BtnSecurity"
                ' One button serves both Security and Software; a caption equal to localized
                ' string 158 selects Security.
                If eventArgs.button.Caption = GetMultiString(158) Then
                    ButtonClick(eToolbarButtons.tbSecurity)
                Else
                    ButtonClick(eToolbarButtons.tbSoftware)
                End If

            Case "BtnAccountNotes"
                ButtonClick(eToolbarButtons.tbAccountNotes)

        End Select

        ' Back from history index 0 gives -1 and is ignored. From PageIndex 3, Back selects the
        ' node named by PageNames(2).
        If nIndex >= 0 Then
            N = TreeView1.Nodes.Item(m_PageHistory.PageNames(nIndex))
            If Not N Is Nothing Then
                TreeView1.SelectedNode = N

                ' m_bAllowPPSet is false only while the node-click handler runs. The property page
                ' is then set here from the node's Tag, with the history index and False.
                m_bAllowPPSet = False
                TreeView1_NodeClick(TreeView1, New TreeViewEventArgs(N))
                m_bAllowPPSet = True

                SetPropertyPage(fieldx(N.Tag, eProperty.PropertyPage, ";"), nIndex, False)
            End If
        End If

ErrorExit:
        On Error Resume Next

        N = Nothing

        Exit Sub

ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "tbrNav_ButtonClick", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume ErrorExit

    End Sub

#End Region


End Class
