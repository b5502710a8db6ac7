#Region "Imports"
Imports System.Math

Imports DAO.Recordset
Imports System.IO
Imports NET_ErrorObject.clsErrorHandling
Imports NET_RpsTLB.clsRPSAlarm
Imports NET_RpsTLB.clsWorkOrder
Imports NET_RpsTLB.clsRPSUsers.ePERMISSIONS
Imports vb = Microsoft.VisualBasic
#End Region

Partial Friend Class frmPanelView
    Inherits System.Windows.Forms.Form

#Region "Constants"
#End Region

#Region "Enums"
    Private Enum eCommModes
        cmLOCAL
        cmREMOTE
    End Enum

    Private Enum eCommStates
        csDISCONNECTED
        csCONNECTING
        csCONNECTED
        csRECIEVINGDATA
        csLOCALCONNECTED
        csSENDINGDATA
        csBUSY
        csBUSYDISCONNECTING
    End Enum
#End Region

#Region "Structures"
    Private Structure tPageHistory
        Dim PageKeys As Collection
        Dim PageNames As Collection
        Dim PageIndex As Short 'current index
    End Structure
#End Region

#Region "Variables"
#End Region

#Region "Controls"
#End Region

#Region "AutoSync"

    ''' <summary>
    ''' Called when an AutoSync finishes. The function never assigns a return value, so it always
    ''' returns Nothing. vinput and voutput carry the last send and receive times; Nothing or an
    ''' empty string leaves that time unchanged.
    ''' </summary>
    Function AutoSyncComplete(Optional ByRef vinput As Object = Nothing, Optional ByRef voutput As Object = Nothing)
        ''-----------------------------------------------------------------------
        ''  PURPOSE:  Handles what is supposed to happen when a AutoSync finishes
        ''            for this panel
        ''-----------------------------------------------------------------------
        On Error Resume Next

        'this should be from GP Info (User req #2-109)
        Dim sFileName As String = gRPSInstalledPath & "\tempdat.000"

        ' Errors are ignored here so that a missing target file does not stop the copy from the
        ' temp file. The target is deleted only when the temp file is there to take its place,
        ' and a failed copy goes to the handler.
        If Dir(sFileName) <> "" Then Kill(m_Panel.PIFDataFileName)

        'this is causing RPD error to be thrown 11/15/05
        On Error GoTo AddError1
        FileCopy(sFileName, m_Panel.PIFDataFileName)

        ' Its return value is not checked, unlike the reload further down.
        PEG.PIF.LoadPIF(m_Panel.PIFDataFileName)

        PEG.PIF.SavePIF(m_Panel.PIFDataFileName)

        Dim objDATHelper As New RAMV.DatFileIntegration.DatFileOperations

        'Update blank.dat file from dat file
        Call objDATHelper.UpdateDATFileInDatabase(m_Panel.szGUID, "temp_vl.dat")

        Dim objAcctNum As New clsAcctNumbers
        Dim vAcctNums, vPhone As Object
        Dim lError As Long

        ' The result is read later as vAcctNums(0), so it must come back indexable. Any nonzero
        ' return code is raised and goes to the handler.
        lError = PEG.PIF.GetParam(100, 0, 1, vAcctNums)
        If lError Then Err.Raise(lError)

        lError = GetPhoneNumber(PEG.PIF, vPhone)
        If lError Then Err.Raise(lError)

        lError = objAcctNum.UpdateAcctNumberDatabase(m_Panel.szGUID, vAcctNums, vPhone)
        If lError Then Err.Raise(lError)

        ' Errors are ignored only while the temp file is deleted, so a temp file that is already
        ' gone does not reach the handler.
        On Error Resume Next

        Kill(sFileName)

        On Error GoTo AddError1

        ' This reload runs after the database update, so PEG.PIF matches the file before the
        ' screen is refreshed.
        lError = PEG.PIF.LoadPIF(m_Panel.PIFDataFileName)
        If lError Then Err.Raise(lError)

        'refresh the panel screen
        Call SetPropertyPage(CStr(gPPCurrent.ID), -1, True)

        'set lblPanel.caption 
        Dim sMsg As String
        ' A blank first account number uses message 535 with only the panel name. Otherwise
        ' message 536 gets both the panel name and the account number.
        If Trim(vAcctNums(0)) = "" Then
            sMsg = GetMultiString(535)
            sMsg = ReplaceVariable(sMsg, "PANEL", m_Panel.sName)
        Else
            sMsg = GetMultiString(536)
            sMsg = ReplaceVariable(sMsg, "PANEL", m_Panel.sName)
            sMsg = ReplaceVariable(sMsg, "ACCOUNT", Trim(vAcctNums(0)))
        End If
        lblPanel.Text = sMsg

        'Set last receive
        If IsNothing(voutput) = False Then
            ' Each time is saved separately, so when both times are given the panel is saved
            ' twice.
            If voutput <> vbNullString Then
                m_Panel.dLastReceive = voutput
                m_Panel.Save(Nothing)
                lblLastReceive.Text = m_Panel.dLastReceive
            End If
        End If

        'set last send 
        If IsNothing(vinput) = False Then
            'Set last send 
            If vinput <> vbNullString Then
                m_Panel.dLastSend = vinput
                m_Panel.Save(Nothing)
                lblLastSend.Text = m_Panel.dLastSend
            End If
        End If

ExitHere:
        On Error Resume Next
        Exit Function
AddError1:
        With gErrObj
            .Add(Err.Number, , , , Today, TimeOfDay, , mcMODULE_NAME, "AutoSyncComplete()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume ExitHere
        Resume
    End Function
#End Region

#Region "Account Notes"

    Public Sub CloseAccountNotes()
        ''-----------------------------------------------------------------------
        ''  PURPOSE:  Closes the AcctNotes form if open
        ''    INPUT:  None
        ''   RETURN:  None
        ''-----------------------------------------------------------------------
        On Error GoTo AddError1
        ' The reference is cleared only after Terminate succeeds. A second call then does nothing,
        ' but if Terminate raises, the reference stays set.
        If m_objAccountNotes IsNot Nothing Then
            m_objAccountNotes.Terminate()
            m_objAccountNotes = Nothing
        End If
ExitHere:
        On Error Resume Next
        Exit Sub
AddError1:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "CloseAccountNotes()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox()
            .LogError()
            .Clear()
        End With
        Resume ExitHere
        Resume
    End Sub
#End Region

#Region "Column Width"

    Public Sub SaveColWidthChange()
        ''-----------------------------------------------------------------------
        ''  PURPOSE:  Handles the change of col width by user by saving the
        ''            col numbers and widths in the appropriate .PEG file
        ''-----------------------------------------------------------------------
        On Error GoTo AddError1

        ' The form is disabled during the save. ExitHere re-enables it under Resume Next, so it
        ' comes back on both the success path and the error path.
        Me.Enabled = False

        'handle the EZ300BR special case 
        Dim iReturn As Integer
        ' Panel type 59 with expert mode off saves to the fixed basic PEG file. Every other case
        ' saves to the panel's own PEG file.
        If (m_Panel.lPanelTypeID = ePanelType.pnlEz300) And (chkExpert.Checked = False) Then
            iReturn = PEG.SaveCol(gAppPath & "\PegDefs\" & "EZ300PRS_basic.peg")
        Else
            iReturn = PEG.SaveCol(m_Panel.PEGFileName)
        End If
        If iReturn Then Err.Raise(-2147218149)

        ' This is reached only after a successful save, so the dirty flag stays set when the save
        ' fails.
        m_bColWidthDirty = False

ExitHere:
        On Error Resume Next
        Me.Enabled = True

        Exit Sub
AddError1:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SaveColWidthChange()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox()
            .LogError()
            .Clear()
        End With
        Resume ExitHere
        Resume
    End Sub

#End Region

#Region "Incremental Receive"

    Private Sub DoIncrementalReceive()
        ''-----------------------------------------------------------------------
        ''  PURPOSE:  Does the incremental receive
        ''    INPUT:  none
        ''-----------------------------------------------------------------------
        Dim vInput(3), vAcctNums, vPhone As Object
        Dim sFileName As String
        Dim objAcctNum As clsAcctNumbers
        Dim sMsg As String
        Dim lError As Long

        On Error GoTo AddError1

        sFileName = gRPSInstalledPath & "\Ramv\Temp_IncrRecv.Dat"

        ' Errors are ignored only around the delete, which runs only when the temp file is there
        ' to take the data file's place. A failed copy goes to the handler.
        On Error Resume Next

        If Dir(sFileName) <> "" Then Kill(m_Panel.PIFDataFileName)

        On Error GoTo AddError1
        FileCopy(sFileName, m_Panel.PIFDataFileName)

        Dim objDATHelper As New RAMV.DatFileIntegration.DatFileOperations

        'Update blank.dat file from dat file
        Call objDATHelper.UpdateDATFileInDatabase(m_Panel.szGUID, "temp_vl.dat")

        ' This runs under the error handler, unlike in AutoSyncComplete. A missing temp file here
        ' skips the account, screen and time updates.
        Kill(sFileName)

        'this is causing RPD error to be thrown 11/15/05
        PEG.PIF.LoadPIF(m_Panel.PIFDataFileName)

        objAcctNum = New clsAcctNumbers

        lError = PEG.PIF.GetParam(100, 0, 1, vAcctNums)
        If lError Then Err.Raise(lError)

        lError = GetPhoneNumber(PEG.PIF, vPhone)
        If lError Then Err.Raise(lError)

        lError = objAcctNum.UpdateAcctNumberDatabase(m_Panel.szGUID, vAcctNums, vPhone)
        If lError Then Err.Raise(lError)

        lError = PEG.PIF.LoadPIF(m_Panel.PIFDataFileName)
        If lError Then Err.Raise(lError)

        'refresh the panel screen
        Call SetPropertyPage(CStr(gPPCurrent.ID), -1, True)

        If Trim(vAcctNums(0)) = vbNullString Then
            sMsg = GetMultiString(535)
            sMsg = ReplaceVariable(sMsg, "PANEL", m_Panel.sName)
        Else
            sMsg = GetMultiString(536)
            sMsg = ReplaceVariable(sMsg, "PANEL", m_Panel.sName)
            sMsg = ReplaceVariable(sMsg, "ACCOUNT", Trim(vAcctNums(0)))
        End If
        lblPanel.Text = sMsg

        'set lastreceive
        m_Panel.dLastReceive = Now
        m_Panel.Save(Nothing)

        lblLastReceive.Text = m_Panel.dLastReceive

        WriteToActivity(modDbConstants.eActivityTypesID.atGUIMessage _
            , "RPS" _
            , GetMultiString(11003) _
            , m_Panel.szGUID _
            , "" _
            , "" _
            )

ExitHere:
        On Error Resume Next
        Exit Sub
AddError1:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "DoIncrementalReceive()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox()
            .LogError()
            .Clear()
        End With
        Resume ExitHere
        Resume
    End Sub
#End Region

End Class
