' Shows a prompt for a panel's received data file, kept as tempdat.000 in the install folder, with
' three choices: compare it with the stored panel file, save it over the stored file, or cancel
' and delete it. Display must run first: it stores the PEG and panel in fields that every button
' handler reads, fills the labels and shows the form without blocking. While the form is painted,
' a timer beeps until a choice is made. Each click handler stops the timer and hides the form.
' Save and Cancel end by closing the form, which notifies the shared panel view, while Compare
' shows the prompt again.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmPanelUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An instance becomes the shared default in two cases: when it is built from inside the
    ''' DefInstance getter, where the flag is set, or when this form type declares the assembly's
    ''' entry point. Any exception from the reflection check is swallowed, and the instance is then
    ''' simply not the default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmPanelUpdate
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Builds a new form when none is stored or the stored one is disposed. Closing a form opened
    ''' with Show disposes it, so the first access after a close yields a fresh instance. The flag
    ''' around New lets the constructor adopt the new instance.
    ''' </summary>
    Public Shared Property DefInstance() As frmPanelUpdate
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmPanelUpdate()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmPanelUpdate)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Const mcMODULE_NAME As String = "frmPanelUpdate"

    ''' <summary>
    ''' These three fields are set only by Display. A click handler that runs before Display meets
    ''' Nothing in mPanel and ends in its error handler.
    ''' </summary>
    Private mPeg As PEGDLL.clsPEG
    Private mPanel As clsPanel
    Private mTargetFile As String

    ''' <summary>
    ''' The form is shown non-modally, so this returns at once and the outcome arrives later through
    ''' the click handlers. The ByRef arguments are only read and kept, never reassigned.
    ''' </summary>
    Public Sub Display(ByRef CurrentPeg As PEGDLL.clsPEG, ByRef CurrentPanel As clsPanel)
        '---------------------------------------------------------------------------------
        ' Purpose : Display comparison options for the passed panel
        ' Inputs  : Peg object -- panel is connected
        '           Panel object
        ' Outputs : None
        '---------------------------------------------------------------------------------
        Dim sBuf As String

        On Error GoTo PROC_ERR

        mPeg = CurrentPeg
        mPanel = CurrentPanel

        ' Each label gets two looked-up strings joined by a line feed. In the second string, the
        ' APP_NAME placeholder is replaced with "RPS".
        sBuf = GetMultiString(528)
        sBuf = ReplaceVariable(sBuf, "APP_NAME", "RPS")
        lblCompare.Text = GetMultiString(527) & vbLf & sBuf

        sBuf = GetMultiString(531)
        sBuf = ReplaceVariable(sBuf, "APP_NAME", "RPS")
        lblSave.Text = GetMultiString(530) & vbLf & sBuf

        sBuf = GetMultiString(533)
        sBuf = ReplaceVariable(sBuf, "APP_NAME", "RPS")
        lblCancel.Text = GetMultiString(532) & vbLf & sBuf

        ' Compare passes this path as the comparison target, Save copies from it, and Cancel
        ' deletes it.
        mTargetFile = gRPSInstalledPath & "\" & "tempdat.000"

        set_top_most(Me, True)
        Me.Show()
        Me.TopMost = True
Exit_Prozedure:
        On Error Resume Next
        Exit Sub

' Every handler in the form follows the same pattern. It records the error number, time, module
' and procedure name with a warning level, shows the message, logs it, clears it, and then resumes
' at Exit_Prozedure so the sub ends normally.
PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Display()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' The beep stops before the form hides, so no sound continues after the choice. If deleting
    ''' the received file fails, the error is reported, and Close still runs because it sits after
    ''' the Exit_Prozedure label that both paths reach.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error GoTo PROC_ERR

        tmrBeep.Enabled = False

        Me.Hide()

        Kill(Me.mTargetFile)
Exit_Prozedure:

        On Error Resume Next

        Me.Close()
        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    Private Sub cmdCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        ' The VB6-style values are computed from the event, and then the handler only moves focus
        ' to the button under the pointer.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdCancel.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' Works on the panel view's shared expert mode. The handler saves the current mode, may force
    ''' it on for the compare, and afterwards turns it off again only if it had been off before.
    ''' </summary>
    Private Sub cmdCompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCompare.Click

        Dim lRetVal As Integer

        On Error GoTo PROC_ERR

        Dim objFileCompare As New frmCompare
        ' This is read before any change, so the reset further down can tell a user-chosen expert
        ' mode from one this handler forced.
        Dim bWasExpert As Boolean = frmPanelView.DefInstance.ExpertMode

        tmrBeep.Enabled = False

        Me.Hide()

        'special code to set expert mode on for example panel
        If mPanel.lPanelTypeID = modDbConstants.eePanelTypes.eXX02_BCA Or mPanel.lPanelTypeID = modDbConstants.eePanelTypes.eXX03_BCA Then
            If frmPanelView.DefInstance.chkExpert.Checked = False Then
                frmPanelView.DefInstance.chkExpert.Checked = True
                frmPanelView.DefInstance.ExpertMode = True
            End If
        End If

        ' A nonzero return is an error number. It is raised only after the expert-mode reset
        ' below, so a failed comparison does not leave the mode switched on.
        lRetVal = objFileCompare.Display(mPeg, mPanel.PDName, mPanel.PIFDataFileName, mPanel.sName, mPanel.szGUID, mTargetFile,
                                         GetMultiString(534), "0")

        'reset the expert mode to off, unless it was on before
        If frmPanelView.DefInstance.ExpertMode = True And Not bWasExpert Then
            frmPanelView.DefInstance.ExpertMode = False
            If frmPanelView.DefInstance.chkExpert.Checked = True Then
                frmPanelView.DefInstance.chkExpert.Checked = False
            End If
        End If

        If lRetVal Then Err.Raise(lRetVal)

        'set cursor back to normal
        System.Windows.Forms.Cursor.Current = Cursors.Default

        'force screen to repaint before returning to calling procedure
        'this line is required so that the cursor reversion action above will work
        System.Windows.Forms.Application.DoEvents()

        objFileCompare = Nothing

        ' Showing the form again repaints it, and the Paint handler then re-enables the beep
        ' timer, so the user is prompted again to save or cancel.
        Me.Show()

Exit_Prozedure:

        On Error Resume Next
        ' A failed compare also brings the choice back.
        Me.Show()

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCompare_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    Private Sub cmdCompare_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdCompare.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdCompare.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCompare_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' The order matters. The received file replaces the panel's PIF file; it is loaded and written
    ''' back, the DAT data and account and phone numbers go to the database, the received file is
    ''' removed, and then the view is refreshed. Any nonzero return along the way is raised, which
    ''' skips the remaining steps and closes the form.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        Dim lRetVal As Integer
        Dim sPanelLabel As String
        Dim objAcct As clsAcctNumbers
        Dim AcctArray As Object, PhoneArray As Object
        Dim oDATModifier As RAMV.DatFileIntegration.DatFileOperations

        On Error GoTo PROC_ERR

        tmrBeep.Enabled = False

        Me.Hide()

        ' Panels of these three types keep their stored PIF file, and only the steps after the
        ' copy run for them.
        If Not mPanel.lPanelTypeID = modDbConstants.eePanelTypes.eXX02_BCA And Not mPanel.lPanelTypeID = modDbConstants.eePanelTypes.eXX03_BCA And Not mPanel.lPanelTypeID = modDbConstants.eePanelTypes.eXX04_BCA Then
            On Error Resume Next
            ' A missing stored file does not stop the copy. The stored file is deleted only when
            ' the received file is there to take its place, and a failed copy goes to PROC_ERR.
            If Dir(mTargetFile) <> "" Then Kill(mPanel.PIFDataFileName)
            On Error GoTo PROC_ERR
            ' A failed copy jumps to PROC_ERR, so no database update follows a file that was not
            ' replaced.
            FileCopy(mTargetFile, mPanel.PIFDataFileName)
        End If
        On Error GoTo PROC_ERR

        ' The file is read into the panel view's shared PIF object and written back to the same
        ' path before any database step reads from that object.
        frmPanelView.DefInstance.PEG.PIF.LoadPIF(mPanel.PIFDataFileName)
        frmPanelView.DefInstance.PEG.PIF.SavePIF(mPanel.PIFDataFileName)

        oDATModifier = New RAMV.DatFileIntegration.DatFileOperations()

        oDATModifier.UpdateDATFileInDatabase(mPanel.szGUID, "temp_vl.dat")


        objAcct = New clsAcctNumbers

        ' The call fills AcctArray from the loaded PIF object. A nonzero result is raised, so
        ' neither the account numbers nor the phone numbers are written.
        lRetVal = frmPanelView.DefInstance.PEG.PIF.GetParam(100, 0, 1, AcctArray)

        If lRetVal Then Err.Raise(lRetVal)
        lRetVal = modPhoneNumbers.GetPhoneNumber(frmPanelView.DefInstance.PEG.PIF, PhoneArray)
        If lRetVal Then Err.Raise(lRetVal)

        lRetVal = objAcct.UpdateAcctNumberDatabase(mPanel.szGUID, AcctArray, PhoneArray)

        If lRetVal Then Err.Raise(lRetVal)

        ' The received file is deleted only after the account database update succeeded. A failed
        ' delete is ignored and does not undo the save.
        On Error Resume Next
        Kill(mTargetFile)
        On Error GoTo PROC_ERR

        ' Reloading from the saved file lets the current property page be refreshed from the data
        ' that was just stored.
        lRetVal = frmPanelView.DefInstance.PEG.PIF.LoadPIF(mPanel.PIFDataFileName)
        If lRetVal Then Err.Raise(lRetVal)
        frmPanelView.DefInstance.SetPropertyPage(gPPCurrent.ID, -1, True)

        ' The first account entry decides the panel label. If it is blank after trimming, only
        ' PANEL is filled in. For an entry of " 1234 ", ACCOUNT becomes "1234" and PANEL becomes
        ' the panel name.
        If Trim(AcctArray(0)) = "" Then
            sPanelLabel = GetMultiString(535)
            sPanelLabel = ReplaceVariable(sPanelLabel, "PANEL", mPanel.sName)
        Else
            sPanelLabel = GetMultiString(536)
            sPanelLabel = ReplaceVariable(sPanelLabel, "PANEL", mPanel.sName)
            sPanelLabel = ReplaceVariable(sPanelLabel, "ACCOUNT", Trim(AcctArray(0)))
        End If

        frmPanelView.DefInstance.lblPanel.Text = sPanelLabel
        ' The same timestamp is stored on the panel, saved, and shown through CStr, so the label
        ' matches the saved value.
        mPanel.dLastReceive = Now
        mPanel.Save(Nothing)
        frmPanelView.DefInstance.lblLastReceive.Text = CStr(mPanel.dLastReceive)

        ' A category of "T" is logged as panel activity, and any other category is logged as PIF
        ' activity.
        If mPanel.sCategory = "T" Then
            WriteToActivity(modDbConstants.eePANELACT, "RPS", GetMultiString(537), mPanel.szGUID, "", "")
        Else
            WriteToActivity(modDbConstants.eePIFACT, "RPS", GetMultiString(538), mPanel.szGUID, "", "")
        End If
Exit_Prozedure:
        On Error Resume Next

        Me.Close()

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdSave_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub

    Private Sub cmdSave_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdSave.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdSave.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdSave_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' Applies the font helper to all controls, sets the caption, centers the form and loads the
    ''' icon. An error at any step skips the steps after it.
    ''' </summary>
    Private Sub frmPanelUpdate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo PROC_ERR

        Dim oFont As New RPSFont.clsFont
        oFont.SetFont(Me.Controls)

        Call VBLM_SetProperties()


        CenterForm(Me)

        Me.Icon = New System.Drawing.Icon(App_Icon)

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' This runs on every repaint, not only the first, so each Show after a hide starts the beeping
    ''' again. With an interval of 1500 milliseconds, a beep sounds every one and a half seconds
    ''' until a handler disables the timer.
    ''' </summary>
    Private Sub frmPanelUpdate_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        On Error GoTo PROC_ERR

        ' start the beep alternation
        tmrBeep.Enabled = True
        tmrBeep.Interval = 1500

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Paint()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' Runs on every way the form closes, including the closes that follow an error in Save or
    ''' Cancel, so the panel view is always told the prompt has ended.
    ''' </summary>
    Private Sub frmPanelUpdate_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        On Error GoTo PROC_ERR

        frmPanelView.DefInstance.DSCommEvent(eApplicationProbableCause, 0, "RPS", Nothing)

Exit_Prozedure:
        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub

    ''' <summary>
    ''' The label forwards its click to the matching button handler. That handler traps its own
    ''' errors, so this handler's trap sees only a failure of the call itself.
    ''' </summary>
    Private Sub lblCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCancel.Click

        On Error GoTo PROC_ERR

        cmdCancel_Click(cmdCancel, New System.EventArgs())

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblCancel_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' Hovering over the label gives focus to the button it describes.
    ''' </summary>
    Private Sub lblCancel_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblCancel.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdCancel.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblCancel_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' The label forwards its click to the Compare handler, so both controls take the same path.
    ''' </summary>
    Private Sub lblCompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblCompare.Click

        On Error GoTo PROC_ERR

        cmdCompare_Click(cmdCompare, New System.EventArgs())

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblCompare_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' Hovering over the label gives focus to the Compare button.
    ''' </summary>
    Private Sub lblCompare_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblCompare.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdCompare.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblCompare_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' The label forwards its click to the Save handler, so both controls take the same path.
    ''' </summary>
    Private Sub lblSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSave.Click

        On Error GoTo PROC_ERR

        cmdSave_Click(cmdSave, New System.EventArgs())

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblSave_Click()", , , , , 0)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' Hovering over the label gives focus to the Save button.
    ''' </summary>
    Private Sub lblSave_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblSave.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo PROC_ERR

        cmdSave.Focus()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "lblSave_MouseMove()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume
    End Sub
    ''' <summary>
    ''' Each tick sounds one beep. The timer stops only when a click handler disables it.
    ''' </summary>
    Private Sub tmrBeep_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrBeep.Tick

        On Error GoTo PROC_ERR

        Beep()

Exit_Prozedure:

        On Error Resume Next

        Exit Sub

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "tmrBeep_Timer()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Exit_Prozedure
        Resume

    End Sub
    ''' <summary>
    ''' Errors are ignored here, so a failed lookup leaves the caption unchanged. GoTo 0 then
    ''' restores default error handling for the rest of the sub.
    ''' </summary>
    Private Sub VBLM_SetProperties()
        On Error Resume Next
        Me.Text = modRemoteMan.GetMultiString(526)
        On Error GoTo 0
    End Sub
End Class
