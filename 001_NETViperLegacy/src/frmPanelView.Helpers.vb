' Helpers for the panel form: toolbar clicks, toolbar teardown, account checks, %name% text
' substitution, apostrophe escaping, localized captions, tree searching, grid resizing and the
' close guard. Most routines jump to ErrHandler on failure, report through gErrObj and then resume
' at Exit_Routine for cleanup. DSValidateAccount runs SQL_String on the GUID it searches for.
' GetTreeNode depends on RecurseTreeNodes filling the shared TreeNodeList field, which it clears
' first. Closing is cancelled and routed to cmdOK_Click until bOkToClose is set.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form



    'used to search for treenodes

    Private Sub tbrLinks_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As AxComctlLib.IToolbarEvents_ButtonClickEvent)

        On Error GoTo ErrHandler

        ' FieldX takes the eProperty.PropertyPage entry from the button's ';'-delimited Tag, and
        ' that page is then opened through SetPropertyPage.
        SetPropertyPage(FieldX(eventArgs.button.Tag, eProperty.PropertyPage, ";"), -1, False)

Exit_Routine:
        On Error Resume Next
        Exit Sub

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "tbrLinks_ButtonClick", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Sub

    Private Sub UnloadToolbar()

        On Error GoTo ErrHandler

        ' The image list is detached before the items and images are cleared.
        ToolBarDOTNET.ImageList = Nothing
        ToolBarDOTNET.Items.Clear()
        ImageListDOTNETTool.Images.Clear()

Exit_Routine:
        On Error Resume Next
        Exit Sub

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "UnloadCoolBar", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Sub

    Public Function DSValidateAccount(ByRef strAcctID As String) As Integer

        On Error GoTo ErrHandler

        Dim lErr As Integer
        Dim strPanelAcctID As String
        Dim sGuid As String
        Dim dbMain As DAO.Database
        Dim rsRecordSet As DAO.Recordset
        Dim strSql As String

        ' This starts the result at 0 (False), but every path overwrites it with lErr at
        ' Exit_Routine.
        DSValidateAccount = False

        lErr = 0

        sGuid = SDI.Settings.szPanelGUID

        lErr = OpenSecureDB("Panel", dbMain, False)
        If lErr <> 0 Then Err.Raise(lErr)

        lErr = gDbObj.CreateDynaWise(dbMain, rsRecordSet, "SELECT AccountID,GUID FROM Panel", DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel", DAO.RecordsetOptionEnum.dbReadOnly)
        ' A failed query raises a fixed code, so the handler returns that code as the result.
        If lErr <> 0 Then Err.Raise(-2147218902)

        ' SQL_String doubles any apostrophes in the GUID so it stays inside the quoted literal.
        rsRecordSet.FindFirst("[GUID] = '" & SQL_String(sGuid) & "'")

        ' With no matching row, strPanelAcctID stays Nothing, which VB string comparison treats
        ' as equal to "".
        If rsRecordSet.NoMatch = False Then
            If IsDBNull(rsRecordSet.Fields("AccountID").Value) = False Then
                strPanelAcctID = rsRecordSet.Fields("AccountID").Value

            Else
                strPanelAcctID = ""

            End If
        End If

        ' The result is 0 when the IDs match, 1 when the panel has no account, 2 when the company
        ' part differs, and 3 when the company part matches but the rest differs.
        If strAcctID = strPanelAcctID Then
            lErr = 0

        Else
            If strPanelAcctID = "" Then
                lErr = 1
            Else
                'Check to see if companies match
                If VB.Left(strAcctID, InStr(strAcctID & ",", ",") - 1) <> VB.Left(strPanelAcctID, InStr(strPanelAcctID & ",", ",") - 1) Then
                    lErr = 2

                Else
                    lErr = 3
                End If
            End If
        End If

Exit_Routine:

        On Error Resume Next

        ' Resume Next lets cleanup go on even when the recordset or the database was never opened.
        rsRecordSet.Close()
        dbMain.Close()
        rsRecordSet = Nothing
        dbMain = Nothing

        ' The result is assigned here so both the success path and the error path return lErr.
        DSValidateAccount = lErr

        Exit Function

ErrHandler:
        ' The error number becomes the return value. This handler only logs; it shows no message
        ' box.
        lErr = Err.Number

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , Name, "DSValidateAccount()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume Exit_Routine

    End Function

    Private Sub VBLM_SetProperties()

        On Error Resume Next

        ' Each number selects a localized caption. Resume Next lets a failed lookup leave the
        ' other captions to be set.
        lblPanel.Text = GetMultiString(535)
        lblSpdIndex.Text = GetMultiString(540)
        lblLastSendLabel.Text = GetMultiString(503)
        lblLastReceiveLabel.Text = GetMultiString(502)
        lblLastModifiedLabel.Text = GetMultiString(471)

        ' Twips are converted to pixels so the checkbox keeps its width in the .NET layout.
        chkColor.Width = CInt(VB6.TwipsToPixelsX(1400))
        chkColor.Text = GetMultiString(541)
        chkExpert.Text = GetMultiString(10972)


        cmdOK.Text = GetMultiString(101)
        cmdSave.Text = GetMultiString(542)
        cmdCancel.Text = GetMultiString(119)

        chkPivot.Text = GetMultiString(543)

        StatusBarPanel1.Text = GetMultiString(544)

        On Error GoTo 0

    End Sub

    Public Function ReplaceVariable(ByVal Text_Renamed As String, ByVal VariableName As String, ByVal VariableValue As String) As String

        On Error GoTo ErrHandler


        Dim YStart As Short
        Dim sTemp As String


        sTemp = Text_Renamed
        Do 
            ' Each pass searches again from the start of sTemp. For "Hi %N%!" with N = "Bob",
            ' YStart is 4, so Mid(1,3) = "Hi ", then "Bob", then Mid from 4+1+2 = 7 = "!", giving
            ' "Hi Bob!".
            YStart = InStr(sTemp, "%" & VariableName & "%")
            If YStart > 0 Then
                sTemp = Mid(sTemp, 1, YStart - 1) & VariableValue & Mid(sTemp, YStart + Len(VariableName) + 2)
            End If
        Loop While YStart > 0

        ReplaceVariable = sTemp

Exit_Routine:

        On Error Resume Next
        Exit Function

ErrHandler:

        ' On any failure the caller gets the input text back unchanged.
        ReplaceVariable = Text_Renamed

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ReplaceVariable()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Function

    Public Function GetSpecialString(ByVal Index As Short) As String

        On Error GoTo ErrHandler

        ' The shared gString object is created on first use. If creation fails, the result stays
        ' Nothing.
        If gString Is Nothing Then
            gString = New NET_MultiString.clsMultiString
        End If


        If Not gString Is Nothing Then
            GetSpecialString = gString.GetMultiStringSPECIAL(Index)


        End If


Exit_Routine:

        On Error Resume Next
        Exit Function

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetSpecialString()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume Exit_Routine

    End Function

    Public Function SQL_String(ByVal szVal As String) As String

        On Error GoTo ErrHandler


        Dim nPos As Short

        SQL_String = szVal

        nPos = InStr(szVal, "'")

        While nPos > 0
            ' Each apostrophe is doubled. For "O'Neil", nPos is 2, and "O'" & "'Neil" gives
            ' "O''Neil". The next search starts at nPos + 2 so it skips past the pair just made.
            szVal = Mid(szVal, 1, nPos) & Mid(szVal, nPos)
            nPos = InStr(nPos + 2, szVal, "'")
        End While

        SQL_String = szVal

Exit_Routine:

        On Error Resume Next
        Exit Function

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SQL_String()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Function

    Private Sub frmPanelView_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        On Error GoTo ErrHandler

        ' The mutex is closed before the bOkToClose check, so it also runs when the close is
        ' cancelled.
        CloseRPSMutex()

        If Not bOkToClose Then
            e.Cancel = True
            ' Pending messages are processed before the OK handler runs in place of the close.
            Application.DoEvents()
            cmdOK_Click(cmdOK, New System.EventArgs())
        Else
            e.Cancel = False

            'Unload the ProppageManager
            On Error Resume Next
            PEG.PIF.Destroy()
            PEG.Destroy()

            On Error GoTo ErrHandler
            If Not FReplace Is Nothing Then
                FReplace.Close()
                FReplace = Nothing
            End If

            m_ProxyManager = Nothing
        End If

Exit_Routine:

        On Error Resume Next
        Exit Sub

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Sub

    'Get all treenodes which have text the same as InputString
    Private Function GetTreeNode(ByVal InputString As String) As TreeNode

        Dim Node As TreeNode

        ' TreeNodeList is shared with RecurseTreeNodes and is cleared so no earlier search results
        ' remain.
        TreeNodeList.Clear()

        ' Call the recursive routine
        RecurseTreeNodes(TreeView1.Nodes)

        ' Check for Text exact matches (case-sensitive)
        For Each Node In TreeNodeList
            ' There is no Exit For, so the last match in depth-first order is returned, or Nothing
            ' if no node matches.
            If Node.Text = InputString Then
                GetTreeNode = Node
            End If
        Next Node

    End Function


    Private Function RecurseTreeNodes(ByVal NodeCol As TreeNodeCollection) As TreeNode
        ' Nodes are added parent-first, before their children. The return value is only the last
        ' node at this level, and GetTreeNode ignores it.
        Dim Node As TreeNode
        For Each Node In NodeCol
            RecurseTreeNodes = Node
            TreeNodeList.Add(Node)
            If Node.Nodes.Count > 0 Then
                RecurseTreeNodes(Node.Nodes)
            End If
        Next Node
    End Function

    Private Sub vsfGrid_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex8U._IVSFlexGridEvents_AfterUserResizeEvent) Handles vsfGrid.AfterUserResize

        On Error GoTo ErrHandler

        'Did the column width change via UI?

        m_bColWidthDirty = True

        ' The dirty flag is set before this check, so a resize is recorded even when no page is
        ' current.
        If ppCurrent Is Nothing Then Exit Sub


        ' The new width is copied into the current page's ColWidth for the resized column.
        ppCurrent.ColWidth(e.col) = vsfGrid.ColWidth(e.col)

Exit_Routine:

        On Error Resume Next

        Exit Sub

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "vsfGrid_UserResized", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Routine

    End Sub

End Class
