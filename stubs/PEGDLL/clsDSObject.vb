' Part of the PEGDLL stand-in: one value of a parameter (a grid cell) read from and written to the
' PEG's current PIF, with its editor.
Imports NET_RpsTLB
Imports eDSObjTypes = NET_RpsTLB.IDSObject.eDSObjTypes

Public Class clsDSObject
    Implements IDSObject
    Private ReadOnly mPrm As clsPEGParameter
    Private ReadOnly mItem As Integer

    Friend Sub New(prm As clsPEGParameter, item As Integer)
        mPrm = prm : mItem = item
    End Sub

    ''' <summary>The sub-item number.</summary>
    Public ReadOnly Property Key As String Implements IDSObject.Key
        Get
            Return CStr(mItem)
        End Get
    End Property

    Private Property Raw As String
        Get
            Dim v As Object = Nothing
            mPrm.Page.mPeg.PIF.GetParam(mPrm.Param, mPrm.Index + mItem - 1, mPrm.Item, v)
            Return CStr(v)
        End Get
        Set(v As String)
            mPrm.Page.mPeg.PIF.SetParam(mPrm.Param, mPrm.Index + mItem - 1, mPrm.Item, v)
        End Set
    End Property

    ''' <summary>The stored text; for DS_OSP (days listed as "0,358", 0 = Jan 1) a Boolean(365).</summary>
    Public ReadOnly Property Value As Object Implements IDSObject.Value
        Get
            If mPrm.ParamType <> eDSObjTypes.DS_OSP Then Return Raw
            Dim days(365) As Boolean
            For Each d In Raw.Split(","c)
                If IsNumeric(d) AndAlso Val(d) >= 0 AndAlso Val(d) <= 365 Then days(CInt(d)) = True
            Next
            Return days
        End Get
    End Property

    ''' <summary>As shown: a check as Yes / No, a list value (stored as its 0-based number) as its choice.</summary>
    Public Property DisplayValue As String Implements IDSObject.DisplayValue
        Get
            Dim s = Raw
            If mPrm.ParamType = eDSObjTypes.DS_CHECK Then Return If(s = "1", "Yes", "No")
            If mPrm.ParamType = eDSObjTypes.DS_LIST AndAlso IsNumeric(s) AndAlso Val(s) >= 0 AndAlso Val(s) < mPrm.Choices.Length Then Return mPrm.Choices(CInt(s))
            Return s
        End Get
        Set(v As String)
            If mPrm.ParamType = eDSObjTypes.DS_CHECK Then v = If(v = "1" OrElse UCase(v) = "YES", "1", "0")
            If mPrm.ParamType = eDSObjTypes.DS_LIST AndAlso Array.IndexOf(mPrm.Choices, v) >= 0 Then v = CStr(Array.IndexOf(mPrm.Choices, v))
            Raw = v
            mPrm.Page.mPeg.OnDataChanged()
        End Set
    End Property

    Public Sub Click(Owner As Form, Top As Integer, Left As Integer, Width As Integer, Height As Integer) Implements IDSObject.Click
        Edit(Owner, Top, Left, Width, mPrm.Page.mPeg.KeyPress)
    End Sub

    Public Sub DblClick(Owner As Form, Top As Integer, Left As Integer, Width As Integer, Height As Integer) Implements IDSObject.DblClick
        Edit(Owner, Top, Left, Width, "")
    End Sub

    ' A check toggles; other types open a one-line editor at the cell, started with the typed key if any.
    Private Sub Edit(owner As Form, top As Integer, left As Integer, width As Integer, key As String)
        If mPrm.ParamType = eDSObjTypes.DS_CHECK Then
            DisplayValue = If(Raw = "1", "0", "1")
            Return
        End If
        Dim s = DisplayValue
        If key <> "" AndAlso AscW(key) >= 32 AndAlso mPrm.Choices Is Nothing Then s = key
        Using f As New frmEdit(mPrm.Text, s, mPrm.Choices)
            f.Bounds = New Rectangle(left \ 15, top \ 15, Math.Max(width \ 15, 160), f.Height)
            If f.ShowDialog(owner) <> DialogResult.OK Then Return
            s = f.Answer
        End Using
        If mPrm.ParamType = eDSObjTypes.DS_NUMBER AndAlso Not IsNumeric(s) Then
            Beep()
        Else
            DisplayValue = s
        End If
    End Sub
End Class

''' <summary>The editor: a text box, or a drop-down list for choices. Enter keeps, Esc cancels.</summary>
Friend Class frmEdit
    Inherits Form
    Private ReadOnly mBox As Control

    Friend Sub New(title As String, text As String, choices() As String)
        Me.Text = title
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False : KeyPreview = True
        If choices Is Nothing Then
            mBox = New TextBox With {.Text = text}
        Else
            Dim c As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            c.Items.AddRange(choices)
            c.SelectedItem = text
            mBox = c
        End If
        mBox.Dock = DockStyle.Fill
        Controls.Add(mBox)
        ClientSize = New Size(160, mBox.PreferredSize.Height)
    End Sub

    Friend ReadOnly Property Answer As String
        Get
            Return mBox.Text
        End Get
    End Property

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        mBox.Focus()
        If TypeOf mBox Is TextBox Then CType(mBox, TextBox).Select(mBox.Text.Length, 0)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter Then DialogResult = DialogResult.OK
        If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
    End Sub
End Class
