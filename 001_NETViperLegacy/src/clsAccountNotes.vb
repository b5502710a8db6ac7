Option Strict Off
Option Explicit On

''' <summary>
''' A panel's account notes window (frmPanelView's m_objAccountNotes): the panel's PanelNotes rows
''' with NoteTypeID 2, each note's header above its text, shown beside the panel window until
''' Terminate.
''' </summary>
Friend Class clsAccountNotes
    Private Const mcMODULE_NAME As String = "clsAccountNotes"
    Friend frmNotes As Form
    Friend txtNotes As TextBox

    ''' <summary>Shows the panel's account notes. Returns 0 or the error number.</summary>
    Public Function Display(ByVal szPanelGUID As String, ByVal szPanelName As String) As Integer
        Dim db As DAO.Database
        Dim rs As DAO.Recordset
        Dim sNotes As String = ""

        On Error GoTo ErrHandler

        Display = OpenSecureDB("PanelNotes", db, True)
        If Display Then Err.Raise(Display)
        If gDbObj.CreateDynaWise(db, rs, "PanelNotes", DAO.RecordsetTypeEnum.dbOpenDynaset, "PanelNotes", DAO.RecordsetOptionEnum.dbReadOnly) Then Err.Raise(-2147218902)
        Do Until rs.EOF
            ' The fields are joined to "" so a Null compares as an empty string, and Val turns a
            ' Null type into 0; only this panel's account-type notes pass.
            If "" & rs.Fields("PanelGUID").Value = szPanelGUID And Val("" & rs.Fields("NoteTypeID").Value) = eNoteTypeID.ntidACCOUNT_NOTES Then
                ' Two notes give "H1, newline, M1, blank line, H2, newline, M2, blank line"; with
                ' none the box ends up empty.
                sNotes &= rs.Fields("NoteHeader").Value & vbCrLf & rs.Fields("Memo").Value & vbCrLf & vbCrLf
            End If
            rs.MoveNext()
        Loop

        ' The window is built once and reused, and rebuilt only after Terminate or after the
        ' operator closed it.
        If frmNotes Is Nothing OrElse frmNotes.IsDisposed Then
            frmNotes = New Form With {.Width = 420, .Height = 320, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen}
            txtNotes = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
            frmNotes.Controls.Add(txtNotes)
        End If
        frmNotes.Text = GetMultiString(401) & " - " & szPanelName
        txtNotes.Text = sNotes
        frmNotes.Show()
        frmNotes.Activate()
        ' The caret goes to the start so the text is not left selected.
        txtNotes.Select(0, 0)

ErrExit:
        ' Cleanup ignores errors, so it also runs when the recordset or database was never opened.
        On Error Resume Next
        rs.Close()
        db.Close()
        Exit Function

ErrHandler:
        Display = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Display()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        ' Resuming clears the error state and still closes the recordset and database.
        Resume ErrExit
    End Function

    ''' <summary>Closes the notes window.</summary>
    Public Sub Terminate()
        If Not frmNotes Is Nothing Then frmNotes.Close()
        ' The next Display builds a new window.
        frmNotes = Nothing
    End Sub
End Class
