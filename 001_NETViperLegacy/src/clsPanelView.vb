Option Strict Off
Option Explicit On

''' <summary>
''' The library's start, called by the host program: starts the library once, loads the operator
''' and takes their licence lock, takes the panel's lock (which loads the panel) and opens the
''' panel window for it.
''' </summary>
Public Class clsPanelView
	Private Const mcMODULE_NAME As String = "clsPanelView"
	Private Shared bStarted As Boolean

	''' <summary>
	''' Shows the panel window and returns when it closes, releasing the operator's lock. Returns 0
	''' or the error number.
	''' </summary>
	Public Function Display(ByVal szOperatorGUID As String, ByVal szPanelGUID As String) As Integer
		Dim frm As frmPanelView = Nothing

		Display = Open(szOperatorGUID, szPanelGUID, frm)
		If Display = 0 Then
			frm.ShowDialog()
			gOperator.LockRecord(False)
		End If
	End Function

	''' <summary>
	''' Everything up to showing the window: returns it, set up for the panel, in frm.
	''' </summary>
	Friend Function Open(ByVal szOperatorGUID As String, ByVal szPanelGUID As String, ByRef frm As frmPanelView) As Integer
		Dim lErr As Integer
		Dim Panel As clsPanel

		If Not bStarted Then
			Main()
			lErr = InitApplicationVariables()
			If lErr Then Return lErr
			lErr = LoadFeatures()
			If lErr Then Return lErr
			bStarted = True
		End If

		On Error GoTo ErrorHandler

		gOperator.szGUID = szOperatorGUID
		lErr = gOperator.Load()
		If lErr Then Err.Raise(lErr)
		lErr = gOperator.LockRecord(True)
		If lErr Then Err.Raise(lErr)

		' LockRecord reports a panel that another operator holds itself.
		Panel = New clsPanel
		Panel.szGUID = szPanelGUID
		lErr = Panel.Load()
		If lErr Then Err.Raise(lErr)
		lErr = Panel.LockRecord(True, gOperator)
		If lErr Then
			gOperator.LockRecord(False)
			Return lErr
		End If

		frm = frmPanelView.DefInstance
		lErr = frm.ShowPanel(Panel)
		If lErr Then
			Panel.LockRecord(False)
			Err.Raise(lErr)
		End If
		Exit Function

ErrorHandler:
		Open = Err.Number
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Open()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		gOperator.LockRecord(False)
	End Function
End Class
