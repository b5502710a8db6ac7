' Lists the panels of one type from the Panel table in a grid, shows itself as a modal dialog, and
' hands back the chosen panel's GUID, its name and the path of a temporary dat file. GetPanelGUID
' drives the whole exchange: it fills the grid, then blocks in ShowDialog. The Open button and a
' grid double-click store the selection in the public sz_ fields, set m_iStatus to 1 and hide the
' form, which returns control to GetPanelGUID. Cancel and closing the window set m_iStatus to 2.
' GetPanelGUID copies the fields to its ByRef arguments only when the status is 1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmSelectPanel
	Inherits System.Windows.Forms.Form
	
	'This form will let the user select a panel for downloads to SDU's
	
	Private Enum eColID
		''' <summary>
		''' Grid column indexes, in the same order that GetPanelGUID writes its tab-separated
		''' fields, so TextMatrix reads with these values land on the matching data.
		''' </summary>
		colID = 0
		colPIFDATFILE
		colNAME
		colDESCRIPTION
		colTYPE
	End Enum
	
	''' <summary>
	''' 1 means a panel was chosen; 2 means cancel or close. The handlers set it before Hide, and
	''' GetPanelGUID reads it after ShowDialog returns.
	''' </summary>
	Private m_iStatus As Short 'contains the return status of this window
	
	Const mcMODULE_NAME As String = "frmSelectPanel"
	''' <summary>
	''' Filled by the Open and double-click handlers, then copied out by GetPanelGUID.
	''' </summary>
	Public sz_GUID As String 
	Public sz_PanelName As String 
	''' <summary>
	''' Holds the path returned by CreateTempDat, not the PIFDataFile grid value.
	''' </summary>
	Public sz_PifFile As String
	
    Public Function GetPanelGUID(ByVal lPanelType As Integer, ByRef szGUID As String, ByRef szPanelName As String, ByRef szPifFile As String) As Integer
        'NOTE: lPanelType1 must be of value: 0 - touch panels.. 1 - scdu panels
        '                        and the return string szGUID_ must in turn will be either
        '                        a) Empty String - The user chose to do no GUID (PanelType1 = SCDU)
        '                        b) An actual GUID - Either of a touch panel or Legacy SCDU type
        '      szName and Description are the panels Name and Description

        Dim rs As DAO.Recordset
        Dim db As DAO.Database

        On Error GoTo ERR_HANDLER

        Dim nStatus As Integer
        ' The default result of 2 stays when the user cancels or closes, and the ByRef arguments
        ' are then left untouched. Only a pick changes it to 0; an error replaces it with
        ' Err.Number.
        GetPanelGUID = 2
        Dim sDBName As String = "Panel" ' GET THE DBNAME FROM THE CORRESPONDING TABLE NAME
        Dim SQL As String
        Dim sType As String
        Dim bAccessMode As Boolean = False

        ' A nonzero status from OpenSecureDB is raised as an error, so control jumps to
        ' ERR_HANDLER.
        nStatus = OpenSecureDB(sDBName, db, bAccessMode)
        If nStatus <> 0 Then Err.Raise(nStatus)

        'IF lpaneltype = 0 THEN IT IS A GOT PANEL ELSE A SCC PANEL
        SQL = "SELECT * FROM [Panel] WHERE [PanelType] = " & CStr(lPanelType) & " ORDER BY Name ASC"

        ' Opens a read-only dynaset; a failure is reported as vbObjectError + 2602.
        nStatus = gDbObj.CreateDynaWise(db, rs, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "Panel", DAO.RecordsetOptionEnum.dbReadOnly)
        If nStatus <> 0 Then Err.Raise(vbObjectError + 2602)

        'Fill the inkwell grid with the requested panel information
        ' No panel of this type leaves the grid empty.
        If Not rs.EOF Then rs.MoveFirst()
        Do While rs.EOF = False
            'IF GOT PANEL CAT IS U, U IS FOR USER. IF SCC PANEL CAT IS T, T IS FOR TRAINING. ELSE NONE
            If rs.Fields("Category").Value = "U" Then
                sType = GetMultiString(246)
            Else
                If rs.Fields("Category").Value = "T" Then
                    sType = GetMultiString(461)
                Else
                    sType = ""
                End If
            End If
            ' The field order here must match eColID, because the handlers read the GUID from
            ' column 0 and the name from column 2.
            vsfPanels.AddItem(rs.Fields("GUID").Value & vbTab & rs.Fields("PIFDataFile").Value & vbTab & rs.Fields("Name").Value & vbTab & rs.Fields("Description").Value & vbTab & sType)
            rs.MoveNext()
        Loop
        ' The recordset and database are closed before the dialog opens, so neither is held while
        ' the user chooses. PROC_EXIT closes them again under Resume Next, which ignores any
        ' errors from that repeat.
        rs.Close()
        db.Close()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        'TTS 4142
        vsfPanels.SelectionMode = VSFlex8U.SelModeSettings.flexSelectionByRow
        ' Row 0 is the header, so row 1 is the first panel; selecting it lets Open work without a
        ' click first.
        If vsfPanels.Rows >= 1 Then vsfPanels.RowSel = 1
        ' Blocks until a handler hides the form or the window is closed.
        Me.ShowDialog()


        If m_iStatus = 1 Then
            szGUID = sz_GUID
            szPanelName = sz_PanelName
            szPifFile = sz_PifFile
            GetPanelGUID = 0
        End If

' Reached both after the normal path and, through Resume PROC_EXIT, after an error.
PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        rs.Close()
        db.Close()

        rs = Nothing
        db = Nothing

        Exit Function

ERR_HANDLER:
        ' The caller gets the raw error number as the result.
        GetPanelGUID = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetPanelGUID()", , , , , 10)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With

        Resume PROC_EXIT
        Resume

    End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error GoTo ERR_HANDLER

		' Status 2 keeps GetPanelGUID at its default result of 2.
		m_iStatus = 2
		' Hiding ends the modal ShowDialog in GetPanelGUID.
		Me.Hide()

PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdCancel_Click()", , , , , 0)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		
		Resume PROC_EXIT
		Resume
		
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim oDatFileApp As RAMV.DatFileIntegration.DatFileOperations
	
		On Error GoTo ERR_HANDLER
		
        With vsfPanels
            ' Reads from RowSel, the selected row, whereas the double-click handler reads from
            ' Row.
            sz_GUID = .get_TextMatrix(.RowSel, eColID.colID)
            sz_PanelName = .get_TextMatrix(.RowSel, eColID.colNAME)
            oDatFileApp = New RAMV.DatFileIntegration.DatFileOperations
            ' If CreateTempDat fails, ERR_HANDLER runs before m_iStatus is set, so the dialog
            ' stays open and nothing is returned.
            sz_PifFile = oDatFileApp.CreateTempDat(sz_GUID, "temp_cmpr.dat")

        End With

		' Set only after all three fields are filled, so a status of 1 always comes with a
		' complete selection.
		m_iStatus = 1
		Me.Hide()

PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "cmdOpen_Click()", , , , , 0)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		
		Resume PROC_EXIT
		Resume
		
	End Sub
	
	Private Sub frmSelectPanel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
	
		On Error GoTo ERR_HANDLER
		
		' Pairs with the set_top_most(Me, 0) call in the Closed handler.
		set_top_most(Me, -1)
		
PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Activate()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		
		Resume PROC_EXIT
		Resume
		
	End Sub
	
    Private Sub Form_Initialize_Renamed()
        On Error GoTo ERR_HANDLER

        ' One entry per column, in eColID order. The GUID and PIF columns have no visible width.
        Dim vHdr As Object = New Object() {"GUID", "", GetMultiString(196), GetMultiString(681), GetMultiString(195)}
        Dim vHdrWidth As Object = New Object() {0, 0, 1635, 3675, 945}
        Dim vHdrAlign As Object = New Object() {VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignGeneral, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignLeftCenter, VSFlex8U.AlignmentSettings.flexAlignGeneral}
        Dim iLoop As Short

        With vsfPanels

            ' Columns 0 and 1 get width 0, so the GUID and PIF values stay in the grid for the
            ' handlers but are not shown.
            For iLoop = eColID.colID To eColID.colPIFDATFILE
                .set_TextMatrix(0, iLoop, vHdr(iLoop))
                .set_ColAlignment(iLoop, vHdrAlign(iLoop))
                .set_ColWidth(iLoop, 0)
            Next iLoop

            For iLoop = eColID.colNAME To eColID.colTYPE
                .set_TextMatrix(0, iLoop, vHdr(iLoop))
                .set_ColAlignment(iLoop, vHdrAlign(iLoop))
                ' ColumnWidth is keyed by "CompareTo" with a zero-based index of iLoop - 1, and
                ' vHdrWidth supplies the default. For example, the Name column (2) passes index 1
                ' with a default of 1635.
                .set_ColWidth(iLoop, ColumnWidth("CompareTo", iLoop - 1, vHdrWidth(iLoop)))
            Next iLoop

        End With

PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Initialize()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With

        Resume PROC_EXIT
        Resume

    End Sub

    Private Sub frmSelectPanel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo ERR_HANDLER

        Dim FormFont As New RPSFont.clsFont

        ' Applies the shared font to every control on the form.
        FormFont.SetFont(Controls)

        VBLM_SetProperties()

        ' Centers the form on the primary screen by subtracting the form size from the screen size
        ' in twips, halving it and converting back to pixels. For example, a 600-pixel-wide form
        ' on a 1920-pixel screen gets a left edge of 660. Only X and Y are changed.
        Me.SetBounds((VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), (VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
        Me.Icon = New System.Drawing.Icon(App_Icon)

PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Load()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With

        Resume PROC_EXIT
        Resume

    End Sub
	
	Private Sub frmSelectPanel_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
	
		On Error GoTo ERR_HANDLER
		
		' Closing the window counts as a cancel, so GetPanelGUID returns 2.
		m_iStatus = 2
		set_top_most(Me, 0)
		
PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Form_Unload()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		
		Resume PROC_EXIT
		Resume
		
	End Sub
	
	Private Sub vsfPanels_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vsfPanels.DblClick

        Dim oDatFileApp As RAMV.DatFileIntegration.DatFileOperations
	
		On Error GoTo ERR_HANDLER
		
        With vsfPanels
            ' Row is the current row under the double-click, which may differ from RowSel.
            sz_GUID = .get_TextMatrix(.Row, eColID.colID)
            sz_PanelName = .get_TextMatrix(.Row, eColID.colNAME)
            oDatFileApp = New RAMV.DatFileIntegration.DatFileOperations
            sz_PifFile = oDatFileApp.CreateTempDat(sz_GUID, "temp_cmpr.dat")
        End With

		m_iStatus = 1
		Me.Hide()

PROC_EXIT:
        On Error Resume Next 'If error HERE, IGNORE.

        Exit Sub

ERR_HANDLER:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "vsfPanels_DblClick()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
			.Clear()
		End With
		
		Resume PROC_EXIT
		Resume
		
	End Sub
	
    Private Sub VBLM_SetProperties()

        On Error Resume Next

        Me.Text = GetMultiString(680)
        cmdCancel.Text = GetMultiString(119) ' "&Cancel"
        cmdOpen.Text = GetMultiString(274) ' "&Open"

        On Error GoTo 0

    End Sub

#Region "UPGRADE_WARNING_APP_STARTUP"

    ''' <summary>
    ''' Single shared instance; the getter creates a new form when none exists or the previous one
    ''' has been disposed.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmSelectPanel
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmSelectPanel
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSelectPanel
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSelectPanel)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region

End Class
