Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports RPSFont
Partial Friend Class frmAuthorityLevels
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmAuthorityLevels
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmAuthorityLevels
        Get
            ' A disposed default instance is replaced with a new one, so callers never get a
            ' closed form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag lets the constructor register the new form as the default instance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmAuthorityLevels
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmAuthorityLevels)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ' used to set module name in error handler
    Private Const mcMODULE_NAME As String = "frmAuthorityLevels"

    ' form return status
    Private m_iStatus As Short

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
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
        ' This must come after InitializeComponent, which creates the combo boxes it fills.
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Returns 0 when the user confirms and 2 when the user cancels. vl and el must be 1 to 15; any
    ''' other value fails when it is set as the selected index, so the dialog is never shown.
    ''' </summary>
    Function Display(ByRef vl As Short, ByRef el As Short, ByVal sTitle As String) As Integer

        On Error GoTo LocalErr

        ' set the title
        txtTitle.Text = VB.Trim(sTitle)

        ' set view and edit levels
        cboViewLevel.SelectedIndex = vl - 1
        ' Index i holds level i + 1, so level 1 is index 0 and level 15 is index 14.
        cboEditLevel.SelectedIndex = el - 1

        ' display form
        Me.ShowDialog()

        ' set pass by reference variables
        If m_iStatus = 1 Then

            ' save new view and edit levels
            vl = CShort(cboViewLevel.SelectedIndex + 1)
            el = CShort(cboEditLevel.SelectedIndex + 1)

            ' Reset so a confirmed call returns 0, and so a later call on the same instance does
            ' not report a stale confirmation. The form is only hidden, so its fields keep their
            ' values between calls.
            m_iStatus = 0

        End If

LocalExit:

        On Error Resume Next

        ' return status, or the error number that LocalErr set
        If Display = 0 Then Display = m_iStatus

        Exit Function

LocalErr:

        Display = Err.Number

        ' set error information
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Display()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()

        ' resume at exit point
        Resume LocalExit
        Resume

    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error GoTo LocalErr

        ' set status
        m_iStatus = 2

        ' hide the form
        Me.Hide()

LocalExit:

        On Error Resume Next

        Exit Sub

LocalErr:

        ' set error information
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , 0)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        ' resume at exit point
        Resume LocalExit
        Resume

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        On Error GoTo LocalErr

        Dim sTemp As String

        '   verify valid selections
        If cboViewLevel.SelectedIndex + 1 > cboEditLevel.SelectedIndex + 1 Then

            sTemp = GetMultiString(123)
            sTemp = ReplaceVariable(sTemp, "EDIT_LEVEL", CStr(cboEditLevel.SelectedIndex + 1))
            sTemp = ReplaceVariable(sTemp, "VIEW_LEVEL", CStr(cboViewLevel.SelectedIndex + 1))

            MsgBox(sTemp, MsgBoxStyle.OkOnly, GetMultiString(126))

        Else

            ' save data
            m_iStatus = 1

            ' end the dialog (under Mono, Hide would leave the owner window disabled)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        End If

LocalExit:

        On Error Resume Next

        Exit Sub

LocalErr:

        ' set error information
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOk_Click()", , , , , 0)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        ' resume the exit point
        Resume LocalExit
        Resume

    End Sub

    Private Sub Form_Initialize_Renamed()

        On Error GoTo LocalErr

        Dim iLevel As Short

        ' populate view and edit levels
        With cboEditLevel
            .Items.Clear()
            ' Both lists must hold exactly levels 1 to 15 in order, because Display and the OK
            ' check convert between level and index by adding or subtracting 1.
            For iLevel = 1 To 15
                .Items.Add(CStr(iLevel))
            Next iLevel
        End With

        With cboViewLevel
            .Items.Clear()
            For iLevel = 1 To 15
                .Items.Add(CStr(iLevel))
            Next iLevel
        End With

LocalExit:

        On Error Resume Next

        Exit Sub

LocalErr:

        ' set error information
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Initialize()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        ' resume at the exit point
        Resume LocalExit
        Resume

    End Sub

    Private Sub frmAuthorityLevels_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo LocalErr

        Dim fBase As clsFont

        ' create a font object
        fBase = New clsFont

        ' set the font
        fBase.SetFont(Me.Controls)

        ' set the form's caption
        VBLM_SetProperties()

        CenterForm(Me)

        Me.Icon = New System.Drawing.Icon(App_Icon)

LocalExit:

        On Error Resume Next

        Exit Sub

LocalErr:

        ' set values in error object
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
        gErrObj.AddlText = ""
        gErrObj.MsgBox_Renamed()
        gErrObj.LogError()
        gErrObj.Clear()

        ' resume at the exit point
        Resume LocalExit
        Resume

    End Sub

    Private Sub VBLM_SetProperties()

        ' set the form's caption
        On Error Resume Next
        ' With errors ignored, a failed lookup leaves that control with its designer text.
        Me.Text = GetMultiString(118)
        cmdCancel.Text = GetMultiString(119)
        cmdOk.Text = GetMultiString(101)
        _Label1_2.Text = GetMultiString(120)
        _Label1_1.Text = GetMultiString(121)
        _Label1_0.Text = GetMultiString(122)
        On Error GoTo 0

    End Sub
End Class
