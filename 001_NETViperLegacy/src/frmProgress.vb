' Shows a progress window with an activity label that callers set through a write-only property,
' reached through a shared default instance that is created on demand. Loading applies fonts,
' centres the form on the primary screen and sets its icon. Activation calls set_top_most with -1
' and closing calls it with 0. Each event handler sends any error to the shared gErrObj, then
' exits normally.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports NET_RpsTLB
Friend Class frmProgress
	Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Shared default instance, rebuilt whenever it is missing or disposed.
  ''' </summary>
  Private Shared m_vb6FormDefInstance As frmProgress
  ''' <summary>
  ''' True only while DefInstance is constructing a new form.
  ''' </summary>
  Private Shared m_InitializingDefInstance As Boolean
  Private Const mcMODULE_NAME As String = "frmProgress"

  Public Shared Property DefInstance() As frmProgress
    Get
      ' Once a form is closed it is disposed, so the next read builds a fresh window instead of
      ' returning the dead one.
      If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
        m_InitializingDefInstance = True
        m_vb6FormDefInstance = New frmProgress()
        m_InitializingDefInstance = False
      End If
      Return m_vb6FormDefInstance
    End Get
    Set(ByVal Value As frmProgress)
      m_vb6FormDefInstance = Value
    End Set
  End Property

  ''' <summary>
  ''' Callers can change the label through this property but cannot read it back.
  ''' </summary>
  Public WriteOnly Property ActivityCaption() As String
    Set(ByVal Value As String)

      lblActivity.Text = Value

    End Set
  End Property

	Private Sub frmProgress_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		On Error GoTo ErrHandler

    set_top_most((Me), -1)

ExitRoutine:
		On Error Resume Next
Exit Sub

ErrHandler: 

		' Records the error with this module and routine name, then displays, logs and clears it
		' in that order, and resumes at ExitRoutine so nothing propagates to the caller.
		With gErrObj
			.Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Activate()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ExitRoutine
		Resume
  End Sub

	Private Sub frmProgress_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Dim lclFontClass As New RPSFont.clsFont

    'set font
    lclFontClass.SetFont(Me.Controls)

		On Error GoTo ErrHandler

    'make all Forms centered on primary screen
    Me.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)

    'set icon path (can be called from any PRM)
    Me.Icon = New System.Drawing.Icon(App_Icon)

ExitRoutine:
		On Error Resume Next
Exit Sub

ErrHandler: 

		With gErrObj
			.Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ExitRoutine
		Resume
	End Sub

	Private Sub frmProgress_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		On Error GoTo ErrHandler


    ' Counterpart of the -1 call made on activation.
    set_top_most((Me), 0)

ExitRoutine:
		On Error Resume Next
Exit Sub

ErrHandler: 

		With gErrObj
			.Add(Err.Number.ToString(), , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		Resume ExitRoutine
		Resume
	End Sub

End Class
