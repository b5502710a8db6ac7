' Panel-side routines of frmPanelView that save panel events into the History table, move the
' property grid to a chosen page, and fill a communication settings object for a panel from the
' registry and database tables. Each routine turns a nonzero code from OpenSecureDB or the gDbObj
' helpers into Err.Raise. The error goes to an ErrHandler that logs through gErrObj and resumes at
' ExitRoutine. ExitRoutine closes whatever is still open under On Error Resume Next. The two
' LastHistoryEvent fields keep their values from one DSHistorySaveNET call to the next, which lets
' events with the same timestamp be spread over following seconds.
Option Strict Off
Option Explicit On

Partial Friend Class frmPanelView
	Inherits System.Windows.Forms.Form
#Region "Variable Declaration"
	
	'****************************************************************************
	'   Window : frmPanelView
    '********************************************************************************/
#End Region
	''' <summary>
	''' Used by InitCommSettings only when tblEncryptionKey has no row for the panel's key ID.
	''' </summary>
	Private Const DEFAULT_ENCRYPTION_KEY As String = "01020304050607080910111213141516"
	
	''' <summary>
	''' The event date text of the last dated event saved. It is cleared when an undated event is
	''' saved, so the next dated event starts a new run.
	''' </summary>
	Private LastHistoryEventDate As String
	''' <summary>
	''' Number of seconds added to the event time for repeated saves of the same event date. It is 0
	''' for the first event of a run.
	''' </summary>
	Private LastHistoryEventDateIncrement As Integer

	''' <summary>
	''' Inserts one row into History for the given event. It first sets obj.AcctNo from tPnlActs, so
	''' the caller's object is changed. If a recordset is passed in, it is used only to read the
	''' Details column size and is then closed. Each successful insert increments m_lHistorySaved.
	''' </summary>
	Public Sub DSHistorySaveNET(ByRef obj As NET_RpsTLB.IHistory, Optional ByRef rs As DAO.Recordset = Nothing)
		
		Dim ErrNum As Integer
		On Error GoTo ErrHandler
		
		Dim lGUID As String
		
		
		' A new GUID for the History row. Failure stops the save before any database work.
		ErrNum = GetGUID(lGUID)
        If ErrNum <> 0 Then
            Err.Raise(ErrNum)
        End If
		
		Dim GrpName As String = "tPnlActs"
		
		Dim hstRS As DAO.Recordset
		Dim lastRS As DAO.Recordset
		
		Dim strSQL As String
        Dim sItemSize As Short
		Dim DetailString, EventDate As String
        Dim DateIncrement As String
		
        Dim db As DAO.Database

        ErrNum = OpenSecureDB(GrpName, db, False)
        If ErrNum <> 0 Then
            Err.Raise(ErrNum)
        End If

        ' Doubling single quotes keeps a PanelGUID that contains an apostrophe inside the SQL
        ' string literal.
        strSQL = "SELECT * FROM tPnlActs WHERE PanelGUID = '" & Replace(obj.PanelGUID, "'", "''") & "'"

        ErrNum = gDbObj.CreateDynaWise(db, lastRS, strSQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "tPnlActs", DAO.RecordsetOptionEnum.dbReadOnly)
        If ErrNum <> 0 Then
            Err.Raise(-2147218902)
        End If

        ' The account comes from the row for this area. Without one it comes from the current row,
        ' and with no account there or no rows for the panel it is "0000".
        If lastRS.RecordCount > 0 Then
            ' The area lookup runs only when the panel has rows, so FindFirst never runs on an
            ' empty recordset.
            lastRS.FindFirst("[AreaNumber] = " & obj.AreaNo)
            If Not lastRS.NoMatch Then
                obj.AcctNo = lastRS.Fields("AccountID").Value
            Else
                obj.AcctNo = "" & lastRS.Fields("AccountID").Value
                If obj.AcctNo = "" Then obj.AcctNo = "0000"
            End If
        Else
            obj.AcctNo = "0000"
        End If

        lastRS.Close()

        If rs Is Nothing Then
            ' The table is opened only to read the declared size of its Details field.
            ErrNum = gDbObj.CreateDynaWise(db, hstRS, "History", DAO.RecordsetTypeEnum.dbOpenDynaset, "History", DAO.RecordsetOptionEnum.dbReadOnly)
            If ErrNum <> 0 Then
                Err.Raise(-2147218902)
            End If
        Else
            hstRS = rs
        End If
		
		With obj
			
			sItemSize = hstRS.Fields("Details").Size
			
            ' Details longer than the column are cut to the column size, so the insert does not
            ' overflow the field. For example, a size of 255 keeps characters 1 to 255.
            If Len(.Details) > sItemSize Then
                DetailString = Mid(.Details, 1, sItemSize)
            Else
                DetailString = .Details
            End If
			
            hstRS.Close()
			
			' This fixed sentinel date means the event has no date, so EventDate becomes empty.
			If .EventDate = DateTime.FromOADate(-100) Then
				EventDate = ""
			Else
				EventDate = CStr(.EventDate)
			End If

            ' Repeated events with the same date text get increasing seconds in EventTime. For
            ' three saves stamped 10:00:00, EventTime is 10:00:00, then 10:00:01, then 10:00:02. A
            ' different date resets the count to 0.
            If EventDate <> "" Then
                If LastHistoryEventDate = CStr(.EventDate) Then
                    LastHistoryEventDateIncrement = LastHistoryEventDateIncrement + 1
                    DateIncrement = DateAdd("s", LastHistoryEventDateIncrement, EventDate)
                Else
                    LastHistoryEventDateIncrement = 0
                    LastHistoryEventDate = .EventDate
                    DateIncrement = .EventDate
                End If
            Else
                LastHistoryEventDate = ""
            End If
			
            ' CreateDate is the save time, not the event time. Each value goes through SQL_String
            ' and is quoted as text, AreaNum included.
            strSQL = "INSERT INTO History ([CreateDate],[GUID],[EventID],[EventDate],[EventTime],[PanelGUID],[AccountNum],[EventName],[PanelName],[AreaNum],[Details]) VALUES ('" & SQL_String(Now) & "', '" & SQL_String(lGUID) & "', '" & SQL_String(.EventCode) & "', '" & SQL_String(EventDate) & "','" & SQL_String(DateIncrement) & "', '" & SQL_String(obj.PanelGUID) & "', '" & SQL_String(obj.AcctNo) & "', '" & SQL_String(.EventName) & "', '" & SQL_String(.PanelName) & "', '" & SQL_String(obj.AreaNo) & "', '" & SQL_String(DetailString) & "')"
		End With
		
		Dim lRecsAff As Integer
		
		ErrNum = gDbObj.ExecuteDbWise(db, 2, "", strSQL, lRecsAff, 0)
		
		If ErrNum <> 0 Then
			Err.Raise(-2147218903)
		End If
		' Reached only when the insert reported success.
		m_lHistorySaved = m_lHistorySaved + 1
		
ExitRoutine: 
		
		' Cleanup runs on both the success and the error path. Resume Next lets Close on
		' recordsets that are already closed or never opened pass without error.
		On Error Resume Next
		
        hstRS.Close()
        lastRS.Close()
        db.Close()

        hstRS = Nothing
        lastRS = Nothing
        db = Nothing
		
		Exit Sub
		
ErrHandler: 
        With gErrObj
            ' The error is shown and logged but not rethrown, so the caller cannot tell that no
            ' row was written.
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "DSHistorySaveNET()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
		
        Resume ExitRoutine
        Resume
		
	End Sub
	
	''' <summary>
	''' Shows property page szPageID in vsfGrid. If the page is "0", it uses the first descendant of
	''' the selected node that has a real page. It selects a top-level tree node that carries the
	''' page and updates the button history. Nothing happens while m_bAllowPPSet is False.
	''' </summary>
	Public Sub SetPropertyPage(ByVal szPageID As String, Optional ByRef iPageIndex As Short = - 1, Optional ByRef bForceRefresh As Boolean = False)
		Dim tmpNode, SelNode As TreeNode
		Dim ErrNum As Integer
        Dim bNeedsUpdate As Boolean
		
        On Error GoTo ErrHandler

        If Not m_bAllowPPSet Then
            Exit Sub
        End If

        ' The grid stays hidden while the page is rebuilt. ExitRoutine shows it again on every
        ' path that gets past the gate above.
        vsfGrid.Visible = False
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		' Captured before the selection may change below, so the history entry uses the node the
		' user clicked.
		SelNode = TreeView1.SelectedNode
        FirstDisplayNode = Nothing

        '    Declared here in order to avoid compile the call as ambiguous, M20070104
        Dim i As Integer

        If szPageID = "0" Then
            '        Added here the condition to avoid to point on a wrong
            '        page. In case of a presentation block, the page "0" was selected
            '        automatically. In this case we search if a child of the node has a
            '        Page ID and select this page id instead. Solve problem of editing
            '        the system description, which is in fact solve by this troubleshoot
            '        since a default properties were edited instead.
            '        Edited Wednesday M20070104
            '
            '        Start of code modification 20070104
            TreeNodeList.Clear()
            RecurseTreeNodes(TreeView1.SelectedNode.Nodes)

            ' The descendants are checked in TreeNodeList order. The first one whose tag holds a
            ' page other than "0" supplies szPageID and becomes FirstDisplayNode.
            For i = 0 To TreeNodeList.Count - 1
                szPageID = fieldx(TreeNodeList.Item(i).Tag, eProperty.PropertyPage, ";")

                If szPageID <> "0" Then
                    FirstDisplayNode = TreeNodeList.Item(i)

                    Exit For
                End If
            Next

            ' No descendant has a page, so nothing is redrawn.
            If szPageID = "0" Then
                GoTo ExitRoutine
            End If
            '    End of code modification.
        End If
		
		bNeedsUpdate = False
		' The first test reads as (m_lLastPropPageID = Val(szPageID)) = False, meaning the page
		' changed. A forced refresh or a pending chk_basic_ext also rebuilds the same page.
		If m_lLastPropPageID = Val(szPageID) = False Or bForceRefresh = True Or chk_basic_ext = True Then
            bNeedsUpdate = True
        End If
		
		If bNeedsUpdate = True Then
			
			chk_basic_ext = False
			
			m_lLastPropPageID = CInt(Val(szPageID))
            ppCurrent = PEG.PropertyPages.Item(szPageID)

            ' From here bNeedsUpdate means something else: the tree selection has to move because
            ' the selected node's tag names another page. Only top-level nodes are searched.
            If TreeView1.SelectedNode Is Nothing Then
                bNeedsUpdate = True
            Else
                If fieldx(TreeView1.SelectedNode.Tag, eProperty.PropertyPage, ";") <> szPageID Then
                    bNeedsUpdate = True
                Else
                    bNeedsUpdate = False
                End If
            End If

            If bNeedsUpdate Then
                For Each tmpNode In TreeView1.Nodes
                    If fieldx(tmpNode.Tag, eProperty.PropertyPage, ";") = szPageID Then
                        TreeView1.SelectedNode = tmpNode
                        Exit For
                    End If
                Next
            End If
			
			If Not ppCurrent Is Nothing Then
				
				If Not ppCurrent.Loaded Then
					
					' Pages are loaded on first use. A load error is raised to the handler, so the
					' grid is not bound to an unloaded page.
					ErrNum = PEG.LoadPropertyPage(ppCurrent.ID)
					
					If ErrNum <> 0 Then
						Err.Raise(ErrNum)
					End If
					
				End If
				
				ppCurrent.Grid = vsfGrid
                ppCurrent.CurrentAuthority = gOperator.iAuthorityLevel

				'Must first set cols
                If ppCurrent.TempPivot = True Then
                    chkPivot.CheckState = System.Windows.Forms.CheckState.Unchecked
                    chkPivot.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkPivot.CheckState = System.Windows.Forms.CheckState.Checked
                    chkPivot.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                ' Assigning an unchanged CheckState raises no event, so the handler is called
                ' directly when the state already matches.
                If chkColor.CheckState = gPropertyPageColors Then
                    chkColor_CheckStateChanged(chkColor, New System.EventArgs())
                Else
                    chkColor.CheckState = gPropertyPageColors
                End If
            End If
			
			' From here errors are ignored, including a Nothing ppCurrent. Out-of-range grid cells
			' leave prmCurrent and dsoCurrent as they were.
			On Error Resume Next
            If vsfGrid.Row >= 1 And vsfGrid.Row <= ppCurrent.ParameterCount Then
                ' Grid row n maps to parameter n, and grid column n maps to sub-object n of that
                ' parameter.
                prmCurrent = ppCurrent.PEGParameters.Item(vsfGrid.Row)
            End If

            If vsfGrid.Col >= 1 And vsfGrid.Col <= ppCurrent.SubItemCount Then
                dsoCurrent = prmCurrent.DSObjects.Item(vsfGrid.Col)
            End If
			
			gPPCurrent = ppCurrent
			gHelpContextID = ppCurrent.HelpContextID
			
			'UPGRADE_WARNING: Un objet de ppCurrent peut ne pas avoir été initialisé avant d'être utilisé. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			UpdateCoolButtonHistory(ppCurrent.Text, SelNode.Text, iPageIndex)
			
		End If
		
ExitRoutine: 
		
        On Error Resume Next
        tmpNode = Nothing
        SelNode = Nothing

        vsfGrid.Visible = True

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub
		
ErrHandler: 
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SetPropertyPage()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            ' Unlike the other handlers, this one clears the error object after logging.
            .Clear()
        End With

        Resume ExitRoutine
        Resume
	End Sub
	
	
	''' <summary>
	''' Creates a new settings object in CSettings and fills it from the registry, from CPanel and
	''' from the PanelTypes, tblEncryptionKey, ModemProps and ModemStrings tables. It returns 0 on
	''' success, because an Integer function that is never assigned returns 0. On error it returns
	''' the error number.
	''' </summary>
	Public Function InitCommSettings(ByRef CPanel As clsPanel, ByRef CSettings As NET_RpsTLB.ICommSettings) As Integer
		
		Dim ErrNum As Integer
		
		On Error GoTo ErrHandler
		
		Dim SQL As String
        Dim db As DAO.Database
        Dim rs As DAO.Recordset
		Dim procStr As String
		
        ' procStr names the current step. The handler puts it in the logged error text.
        procStr = "New clsCommsettings"
		CSettings = New NET_RpsTLB.ICommSettings
		
		'***********************
        procStr = "registry comport"
        'UPGRADE_WARNING: Voici la valeur par défaut de la propriété non spécifiée. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        CSettings.CommPort = ReadFromRegistry("RPS", "Communications", "Commport", "-1")
		' "-1" marks a missing registry value. The default is written back so later reads find it.
		' Port 2, post-dial "R" and Remote True are the defaults used.
		If CSettings.CommPort = -1 Then
            WriteToRegistry("RPS", "Communications", "Commport", "2")
            CSettings.CommPort = 2
		End If
		
		'***********************
		procStr = "registry PostDataString"
		'UPGRADE_WARNING: Voici la valeur par défaut de la propriété non spécifiée. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		CSettings.sPostDialString = ReadFromRegistry("RPS", "Communications", "PostDataString", "-1")
        If CSettings.sPostDialString = "-1" Then
            WriteToRegistry("RPS", "Communications", "PostDataString", "R")
            CSettings.sPostDialString = "R"
        End If

        '***********************
        procStr = "registry remote"
        'UPGRADE_WARNING: Voici la valeur par défaut de la propriété non spécifiée. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        CSettings.Remote = ReadFromRegistry("RPS", "Communications", "Remote", "-1")
        If CSettings.Remote = "-1" Then
            WriteToRegistry("RPS", "Communications", "Remote", CStr(True))
            CSettings.Remote = True
        End If

        '***********************
        procStr = "add datalocks"

        ' The same connection serves the data locks, PanelTypes, tblEncryptionKey and ModemProps.
        ' It is closed before ModemStrings is opened.
        ErrNum = OpenSecureDB("tblDataLock", db, False)
        If ErrNum <> 0 Then
            Err.Raise(ErrNum)
        End If

        'Unlock all datalocks for this account except for the site record, starting with login
        ErrNum = AddDatalocks(db, CSettings, CPanel)
        If ErrNum <> 0 Then
            Err.Raise(ErrNum)
        End If

        procStr = "set comsettings"

        With CSettings
            .szPanelGUID = CPanel.szGUID
            .lPanelType = CPanel.lPanelTypeID
            .PIFDataFileName = CPanel.PIFDataFileName
            .sHelpFileName = CPanel.HelpFileName
            .sDataPhone = CPanel.sDataPhone
            .sVoicePhone = CPanel.sVoicePhone
            .sRemoteHost = CPanel.sRemoteHost
            .sRemotePort = CPanel.sRemotePort
            .sTimeOut = CPanel.sTimeOut
            .sEncryptionKey = CPanel.sTwoFishKey
            .EncryptionType = CPanel.EncryptionType
            .ZoneOffset = CPanel.iZoneOffset
            .sOneTimeCode = CPanel.iConnectionType
            ' A failing passcode read only leaves sTempPasscode unset. The error handler is
            ' restored right after.
            On Error Resume Next
            .sTempPasscode = PEG.PIF.Passcode
            On Error GoTo ErrHandler
        End With

        procStr = "open paneltype table"

        SQL = "SELECT * FROM [PanelTypes] WHERE [PanelTypeID] = " & CPanel.lPanelTypeID

        ErrNum = gDbObj.CreateDynaWise(db, rs, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelTypes", DAO.RecordsetOptionEnum.dbReadOnly)
        If ErrNum <> 0 Then
            Err.Raise(-2147218902)
        End If

        Dim panGroupID As Long

        procStr = "read paneltype"

        ' With no PanelTypes row, ProductID and the name stay unset and panGroupID stays 0, so
        ' ModemStrings is looked up with ID 0.
        If Not rs.EOF Then
            With CSettings
                .ProductID = rs.Fields("ProductID").Value
                .sPanelName = rs.Fields("Name").Value

                panGroupID = rs.Fields("GroupID").Value
            End With
        End If

        rs.Close()

        '***********************

        procStr = "open tblEncryptionKey table"

        SQL = "SELECT * FROM [tblEncryptionKey] WHERE [ID] = " & CPanel.iEncryptionKeyID

        ErrNum = gDbObj.CreateDynaWise(db, rs, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "tblEncryptionKey", DAO.RecordsetOptionEnum.dbReadOnly)
        If ErrNum <> 0 Then
            Err.Raise(-2147218902)
        End If


        procStr = "read tblEncryptionKey"

        ' The key from CPanel is replaced in two cases. A key row with a non-null Value is
        ' decrypted through a late-bound COM object. A missing row gives the default constant. A
        ' row with a null Value keeps CPanel's key.
        If Not rs.EOF Then
            Dim Decrypt
            Decrypt = CreateObject("RAMV.Encryption.CCrypt")

            If Not IsDBNull(rs.Fields("Value").Value) Then CSettings.sEncryptionKey = Decrypt.DecryptString(rs.Fields("Value").Value)
        Else
            CSettings.sEncryptionKey = DEFAULT_ENCRYPTION_KEY
        End If

        rs.Close()

        '***********************
        procStr = "open ModemProps table"

        ' ModemProps is keyed by the panel type ID. Null columns leave the new object's defaults
        ' in place.
        SQL = "SELECT * FROM [ModemProps] WHERE [ID] = " & CPanel.lPanelTypeID
        ErrNum = gDbObj.CreateDynaWise(db, rs, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "ModemProps", DAO.RecordsetOptionEnum.dbReadOnly)
        If ErrNum <> 0 Then
            Err.Raise(-2147218902)
        End If

        procStr = "read modemprops"

        If Not rs.EOF Then
            With CSettings
                If Not IsDBNull(rs.Fields("BaudRate").Value) Then .BaudRate = rs.Fields("BaudRate").Value
                If Not IsDBNull(rs.Fields("Parity").Value) Then .Parity = rs.Fields("Parity").Value
                If Not IsDBNull(rs.Fields("DataBits").Value) Then .DataBits = rs.Fields("DataBits").Value
                If Not IsDBNull(rs.Fields("StopBits").Value) Then .StopBits = rs.Fields("StopBits").Value
            End With
        End If

        rs.Close()
        db.Close()

        '***********************
        'UPGRADE_WARNING: L'objet rs peut ne pas être libéré en attendant que d'autres références à l'objet soient nettes. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'

        procStr = "open secure database"

        ErrNum = OpenSecureDB("ModemStrings", db, False)
        If ErrNum <> 0 Then
            Err.Raise(ErrNum)
        End If

        procStr = "open ModemStrings table"

        ' ModemStrings is keyed by the GroupID read from PanelTypes, not by the panel type.
        SQL = "SELECT * FROM ModemStrings WHERE [ID] = " & panGroupID

        ErrNum = gDbObj.CreateDynaWise(db, rs, SQL, DAO.RecordsetTypeEnum.dbOpenDynaset, "ModemStrings", DAO.RecordsetOptionEnum.dbReadOnly)
        If ErrNum <> 0 Then
            Err.Raise(-2147218902)
        End If

        procStr = "read ModemStrings"

        If Not rs.EOF Then

            If Not IsDBNull(rs.Fields("ResetString").Value) Then CSettings.ResetString = rs.Fields("ResetString").Value
            If Not IsDBNull(rs.Fields("InitString").Value) Then CSettings.InitString = rs.Fields("InitString").Value

        End If

ExitRoutine: 
		
		On Error Resume Next
		
		'UPGRADE_NOTE: L'objet recordset ne sera pas libéré tant que la classe incluse ne sera pas libérée. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        rs.Close()
        db.Close()

        rs = Nothing
        db = Nothing

        Exit Function
		
ErrHandler: 
		
		'UPGRADE_WARNING: Err.Number a un nouveau comportement. Cliquez ici pour en savoir plus: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		InitCommSettings = Err.Number
        ' The error is logged and shown here. It reaches the caller only through the return value.
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "InitCommSettings()", , , , , gWarningLevel)
            .AddlText = procStr
            .MsgBox_Renamed()
            .LogError()
        End With
		
		Resume ExitRoutine
		Resume
		
	End Function
End Class
