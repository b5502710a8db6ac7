' Maps the panel form's toolbar button identifiers onto its toolstrip buttons. A property reads or
' sets each button's visibility. A builder rebuilds the toolstrip from an array of identifiers,
' filtered through the panel type's feature list and the operator's authority level. The click
' handler turns each clicked item's Tag back into an identifier for ButtonClick, or steps through
' the page history. The security and software identifiers share one button, obtnAuthorityLevel,
' and its caption decides which role it plays. Every routine reports errors through gErrObj by
' adding, showing, logging and clearing, then leaves by its exit label.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.MainMenu
Imports NET_ViperLegacy.frmPanelView

#End Region

Partial Friend Class frmPanelView
    Inherits System.Windows.Forms.Form

#Region " Private Constants "

#End Region

#Region " Private Members "

#End Region

#Region " Attributes Category "

    ''' <summary>
    ''' Gets or sets visibility by identifier; an identifier with no Case returns the default False
    ''' from the getter and changes nothing in the setter.
    ''' </summary>
    Private Property VisibleToolbarButton(ByVal BtnNo As Short) As Boolean
        Get

            On Error GoTo PROC_ERR

            Select Case BtnNo
                Case eToolbarButtons.tbBack
                    VisibleToolbarButton = obtnBack.Visible
                Case eToolbarButtons.tbForward
                    VisibleToolbarButton = obtnForward.Visible
                Case eToolbarButtons.tbCheck
                    VisibleToolbarButton = obtnCheck.Visible
                Case eToolbarButtons.tbCompare
                    VisibleToolbarButton = obtnCompare.Visible
                Case eToolbarButtons.tbFind
                    VisibleToolbarButton = obtnFindReplace.Visible
                Case eToolbarButtons.tbConnect
                    VisibleToolbarButton = obtnCall.Visible
                Case eToolbarButtons.tbSend
                    VisibleToolbarButton = obtnSendReceive.Visible
                Case eToolbarButtons.tbViewHistory
                    VisibleToolbarButton = obtnHistory.Visible
                Case eToolbarButtons.tbGetHistory
                    VisibleToolbarButton = obtnGetHistory.Visible
                Case eToolbarButtons.tbDiag
                    VisibleToolbarButton = obtnDiagnostics.Visible
                Case eToolbarButtons.tbStop
                    VisibleToolbarButton = obtnDisconnect.Visible
                Case eToolbarButtons.tbSecurity
                    VisibleToolbarButton = obtnAuthorityLevel.Visible
                ' tbSoftware reads the same obtnAuthorityLevel as tbSecurity, so the getter cannot
                ' tell which of the two roles is currently shown.
                Case eToolbarButtons.tbSoftware
                    VisibleToolbarButton = obtnAuthorityLevel.Visible
                Case eToolbarButtons.tbAccountNotes
                    VisibleToolbarButton = obtnAccountNotes.Visible
            End Select

PROC_EXIT:
            On Error Resume Next
            Exit Property

PROC_ERR:
            ' Log entries from this getter carry the label "VisibleCoolButton[Get]", not the
            ' property's name, so search logs by that label.
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , _
                        mcMODULE_NAME, "VisibleCoolButton[Get]", , , , , gWarningLevel)

            gErrObj.AddlText = ""

            gErrObj.MsgBox_Renamed()
            gErrObj.LogError()
            gErrObj.Clear()

            Resume PROC_EXIT
            Resume
        End Get
        Set(ByVal Value As Boolean)

            On Error GoTo PROC_ERR

            Select Case BtnNo
                Case eToolbarButtons.tbBack
                    obtnBack.Visible = Value
                Case eToolbarButtons.tbForward
                    obtnForward.Visible = Value
                Case eToolbarButtons.tbCheck
                    obtnCheck.Visible = Value
                Case eToolbarButtons.tbCompare
                    obtnCompare.Visible = Value
                Case eToolbarButtons.tbFind
                    obtnFindReplace.Visible = Value
                Case eToolbarButtons.tbConnect
                    obtnCall.Visible = Value
                Case eToolbarButtons.tbSend
                    obtnSendReceive.Visible = Value
                Case eToolbarButtons.tbViewHistory
                    obtnHistory.Visible = Value
                Case eToolbarButtons.tbGetHistory
                    obtnGetHistory.Visible = Value
                Case eToolbarButtons.tbDiag
                    obtnDiagnostics.Visible = Value
                Case eToolbarButtons.tbStop
                    obtnDisconnect.Visible = Value
                Case eToolbarButtons.tbSecurity
                    ' The caption is set before the visibility test, so it changes even when the
                    ' button ends up hidden; the click handler compares this caption with
                    ' GetMultiString(158) to route clicks to tbSecurity.
                    obtnAuthorityLevel.Text = GetMultiString(158)
                    If Value Then
                        ' Showing needs an authority level above 14: level 15 makes the button
                        ' visible, while level 14 keeps it hidden whatever Value asks. Hiding
                        ' (Value False) is always applied.
                        If (gOperator.iAuthorityLevel > 14) Then
                            obtnAuthorityLevel.Visible = Value
                        Else
                            obtnAuthorityLevel.Visible = False
                        End If
                    Else
                        obtnAuthorityLevel.Visible = Value
                    End If
                Case eToolbarButtons.tbSoftware
                    ' Same rules as the security case, but the caption is GetMultiString(645),
                    ' which makes later clicks route to tbSoftware.
                    obtnAuthorityLevel.Text = GetMultiString(645)
                    If Value Then
                        If (gOperator.iAuthorityLevel > 14) Then
                            obtnAuthorityLevel.Visible = Value
                        Else
                            obtnAuthorityLevel.Visible = False
                        End If
                    Else
                        obtnAuthorityLevel.Visible = Value
                    End If
                Case eToolbarButtons.tbAccountNotes
                    obtnAccountNotes.Visible = Value
            End Select

PROC_EXIT:
            On Error Resume Next
            Exit Property

PROC_ERR:
            ' The setter logs under "VisibleCoolButton[Let]".
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , _
                        mcMODULE_NAME, "VisibleCoolButton[Let]", , , , , gWarningLevel)

            gErrObj.AddlText = ""

            gErrObj.MsgBox_Renamed()
            gErrObj.LogError()
            gErrObj.Clear()

            Resume PROC_EXIT
            Resume
        End Set
    End Property

#End Region

#Region " Methods Category "

    ''' <summary>
    ''' btnArray holds toolbar identifiers, with -1 meaning "skip"; it is taken ByRef as Object and
    ''' changed in place, so the caller sees the filtered array afterwards.
    ''' </summary>
    Private Sub ViewToolButtons(ByRef btnArray As Object, Optional ByRef bVisible As Boolean = True)

        On Error GoTo PROC_ERR

        Dim itmX As Short
        Dim iButton As Short
        Dim i As Short
        Dim lErrNumber As Integer

        ' First pass: each live entry is checked against the feature list for m_Panel's panel
        ' type. bVisible is passed on and then tested, and when it comes back False the entry
        ' becomes -1. The same bVisible variable is used for every entry, so its value after one
        ' call is what the next call receives.
        For i = 0 To UBound(btnArray)
            If btnArray(i) <> -1 Then
                lErrNumber = CheckAvailableFeatureList((m_Panel.lPanelTypeID), btnArray(i), bVisible)
                ' A non-zero result is raised as an error, which jumps to PROC_ERR before the
                ' toolstrip is cleared, leaving the old buttons in place.
                If lErrNumber Then Err.Raise(lErrNumber)
                If bVisible = False Then
                    btnArray(i) = -1
                End If
            End If
        Next

        ' The toolstrip is emptied and refilled; Back and Forward are always added first, whatever
        ' the array holds.
        ToolBarDOTNET.Items.Clear()
        ToolBarDOTNET.Items.Add(obtnBack)
        ToolBarDOTNET.Items.Add(obtnForward)

        ' Buttons are added in array order: the inner loop only matches when iButton equals i
        ' within 0..tbAccountNotes, so other values add nothing. For example {tbFind, -1, tbCheck}
        ' gives Back, Forward, Find, Check.
        For itmX = 0 To UBound(btnArray)
            iButton = btnArray(itmX)
            For i = 0 To eToolbarButtons.tbAccountNotes
                If (iButton <> -1) And iButton = i Then
                    Select Case iButton
                        Case eToolbarButtons.tbCheck
                            obtnCheck.Enabled = True
                            obtnCheck.Visible = True
                            ToolBarDOTNET.Items.Add(obtnCheck)
                        Case eToolbarButtons.tbCompare
                            ' Compare is always added and shown, but enabled only when the
                            ' authority level reaches gFeatures(secCompare); level 10 against a
                            ' threshold of 12 shows it greyed out.
                            obtnCompare.Enabled = CBool(gOperator.iAuthorityLevel >= gFeatures(eSecurityFeatureID.secCompare))
                            obtnCompare.Visible = True
                            ToolBarDOTNET.Items.Add(obtnCompare)
                        Case eToolbarButtons.tbFind
                            obtnFindReplace.Enabled = True
                            obtnFindReplace.Visible = True
                            ToolBarDOTNET.Items.Add(obtnFindReplace)
                        Case eToolbarButtons.tbConnect
                            obtnCall.Enabled = True
                            obtnCall.Visible = True
                            ToolBarDOTNET.Items.Add(obtnCall)
                        Case eToolbarButtons.tbSend
                            obtnSendReceive.Enabled = True
                            obtnSendReceive.Visible = True
                            ToolBarDOTNET.Items.Add(obtnSendReceive)
                        Case eToolbarButtons.tbViewHistory
                            ' View History and Get History both use the secHistory threshold, so
                            ' they are enabled or disabled together.
                            obtnHistory.Enabled = CBool(gOperator.iAuthorityLevel >= gFeatures(eSecurityFeatureID.secHistory))
                            obtnHistory.Visible = True
                            ToolBarDOTNET.Items.Add(obtnHistory)
                        Case eToolbarButtons.tbGetHistory
                            obtnGetHistory.Enabled = CBool(gOperator.iAuthorityLevel >= gFeatures(eSecurityFeatureID.secHistory))
                            obtnGetHistory.Visible = True
                            ToolBarDOTNET.Items.Add(obtnGetHistory)
                        Case eToolbarButtons.tbDiag
                            obtnDiagnostics.Enabled = CBool(gOperator.iAuthorityLevel >= gFeatures(eSecurityFeatureID.secDiagnostics))
                            obtnDiagnostics.Visible = True
                            ToolBarDOTNET.Items.Add(obtnDiagnostics)
                        Case eToolbarButtons.tbStop
                            obtnDisconnect.Enabled = True
                            obtnDisconnect.Visible = True
                            ToolBarDOTNET.Items.Add(obtnDisconnect)
                        Case eToolbarButtons.tbSecurity
                            ' Unlike Compare, this button is left off the toolstrip entirely at
                            ' level 14 or below, rather than added disabled.
                            If gOperator.iAuthorityLevel > 14 Then
                                obtnAuthorityLevel.Enabled = True
                                obtnAuthorityLevel.Visible = True
                                ToolBarDOTNET.Items.Add(obtnAuthorityLevel)
                            End If
                        Case eToolbarButtons.tbSoftware
                            If gOperator.iAuthorityLevel > 14 Then
                                obtnAuthorityLevel.Enabled = True
                                obtnAuthorityLevel.Visible = True
                                ToolBarDOTNET.Items.Add(obtnAuthorityLevel)
                            End If
                        Case eToolbarButtons.tbAccountNotes
                            obtnAccountNotes.Enabled = True
                            obtnAccountNotes.Visible = True
                            ToolBarDOTNET.Items.Add(obtnAccountNotes)

                    End Select
                End If
            Next i
        Next itmX

        ' Repaints the toolstrip after its items have been replaced.
        ToolBarDOTNET.Refresh()

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , _
                    mcMODULE_NAME, "ViewToolButtons", , , , , gWarningLevel)

        gErrObj.AddlText = ""

        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume PROC_EXIT
        Resume
    End Sub

    ''' <summary>
    ''' Buttons from Check to Account Notes go straight to ButtonClick by identifier; Back and
    ''' Forward only work out a target page index, which is acted on after the Select.
    ''' </summary>
    Private Sub ToolBarDOTNET_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolBarDOTNET.ItemClicked

        On Error GoTo PROC_ERR

        Dim node As System.Windows.Forms.TreeNode
        Dim iPageIndex As Short


        ' -1 marks "no navigation", so clicks other than Back or Forward skip the page-history
        ' block below.
        iPageIndex = -1


        Select Case e.ClickedItem.Tag
            Case "BtnBack"
                iPageIndex = m_PageHistory.PageIndex - 1
            Case "BtnForward"
                iPageIndex = m_PageHistory.PageIndex + 1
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
                ' Both roles share the BtnSecurity tag, so the caption set by VisibleToolbarButton
                ' decides the identifier: text equal to GetMultiString(158) means security,
                ' anything else means software.
                If e.ClickedItem.Text = GetMultiString(158) Then
                    ButtonClick(eToolbarButtons.tbSecurity)
                Else
                    ButtonClick(eToolbarButtons.tbSoftware)
                End If
            Case "BtnAccountNotes"
                ButtonClick(eToolbarButtons.tbAccountNotes)
        End Select

        ' Only non-negative indices navigate: Back with PageIndex 0 works out -1 and does nothing.
        If iPageIndex >= 0 Then
            ' The stored page name is looked up as a tree node; if no node matches, the click is
            ' silently ignored.
            node = GetTreeNode(CStr(m_PageHistory.PageNames(iPageIndex)))
            If Not node Is Nothing Then

                ' m_bAllowPPSet is False only while the tree selection and its node-click handler
                ' run, so anything they gate on it sees False. It is raised again before the
                ' explicit SetPropertyPage call below.
                m_bAllowPPSet = False

                TreeView1.SelectedNode = node
                TreeView1_NodeClick(TreeView1, New System.Windows.Forms.TreeViewEventArgs(node))

                m_bAllowPPSet = True

                ' The property page name is the eProperty.PropertyPage field of the node's
                ' ";"-separated Tag, and it is passed with the history index and False.
                SetPropertyPage(fieldx(CStr(node.Tag), eProperty.PropertyPage, ";"), iPageIndex, False)

            End If
        End If

PROC_EXIT:
        On Error Resume Next
        ' The exit path drops the node reference on both normal and error exits.
        node = Nothing

        Exit Sub

PROC_ERR:
        ' Errors here are logged as "tbrNav_ButtonClick".
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , _
                    mcMODULE_NAME, "tbrNav_ButtonClick", , , , , gWarningLevel)

        gErrObj.AddlText = ""

        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        Resume PROC_EXIT
        Resume

    End Sub

    ''' <summary>
    ''' Only releases hMutex through ReleaseMutex; the handle is neither closed nor cleared here.
    ''' </summary>
    Public Sub CloseRPSMutex()
        ReleaseMutex(hMutex)
    End Sub

#End Region

    ''' <summary>
    ''' Owner-drawn status bar: only StatusBarPanel1 is painted, with the form's ForeColor and Font
    ''' at the top-left of its bounds; the Using block disposes the brush after each draw.
    ''' </summary>
    Private Sub StatusBar1_DrawItem(ByVal sender As System.Object, ByVal sbdevent As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles StatusBar1.DrawItem

        If sbdevent.Panel Is StatusBarPanel1 Then
            Using brush As New System.Drawing.SolidBrush(Me.ForeColor)
                sbdevent.Graphics.DrawString(StatusBarPanel1.Text, Font, brush, sbdevent.Bounds.X, sbdevent.Bounds.Y)
            End Using
        End If

    End Sub

End Class
