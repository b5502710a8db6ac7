' Stands in for the panel editor engine PEGDLL: reads a plain .peg definition into a tree of
' property pages whose parameters show, and edit, the values of the PEG's PIF in a grid.
' A .peg file has one item per line, fields separated by "|"; blank lines and ";" lines are skipped:
'   NODE|key|parent key|text|description                       a tree folder (no page)
'   PAGE|id|parent key|text|description|help id|pivot 0/1|column widths|sub-item captions
'   PARAM|label|pif param|pif index|pif item|type|view level|edit level|read-only 0/1|help id|choices|description
'   INDEX|text                                                 a speed index (text of a top-level child)
' PARAM lines belong to the PAGE above them. Sub-item j of a parameter is the PIF value
' (param, index + j - 1, item). Type is an IDSObject.eDSObjTypes name or number; choices (LIST) and
' the sub-item captions are comma-separated; column widths are twips, comma-separated, by column.
' A page's tree node has the Tag "key;page id", a folder's "key;0".
Imports System.IO
Imports AxVSFlex8U
Imports NET_RpsTLB

Public Class clsPEG
    Public PIF As IPifDef
    Public TREE As TreeView
    Public IsViperLegacyParent As Boolean
    ''' <summary>The key that starts an edit through IDSObject.Click.</summary>
    Public KeyPress As String
    Public ReadOnly PropertyPages As New Collection
    Public ReadOnly SpeedIndexes As New List(Of String)
    ''' <summary>Raised after an editor has written a value into the PIF.</summary>
    Public Event DataChanged()

    Public ReadOnly Property Loaded As Boolean
        Get
            For Each p As clsPropertyPage In PropertyPages
                If Not p.Loaded Then Return False
            Next
            Return True
        End Get
    End Property

    Public Function Reset_Renamed() As Integer
        PropertyPages.Clear()
        SpeedIndexes.Clear()
        If TREE IsNot Nothing Then TREE.Nodes.Clear()
        Return 0
    End Function

    ''' <summary>Reads the tree, pages and speed indexes; parameters are read by LoadPropertyPage.</summary>
    Public Function Load(FileName As String) As Integer
        Try
            If Not File.Exists(FileName) Then Return 53
            Reset_Renamed()
            Dim nodes As New Dictionary(Of String, TreeNode)
            Dim page As clsPropertyPage = Nothing
            For Each s In File.ReadAllLines(FileName)
                Dim f = s.Split("|"c)
                Select Case f(0)
                    Case "NODE", "PAGE"
                        Dim n As New TreeNode(f(3)) With {.Tag = f(1) & ";" & If(f(0) = "PAGE", f(1), "0"), .ToolTipText = f(4)}
                        nodes(f(1)) = n
                        If f(2) = "" Then
                            If TREE IsNot Nothing Then TREE.Nodes.Add(n)
                        Else
                            nodes(f(2)).Nodes.Add(n)
                        End If
                        If f(0) = "PAGE" Then
                            page = New clsPropertyPage(Me, f)
                            PropertyPages.Add(page, page.ID)
                        End If
                    Case "PARAM" : page.mLines.Add(f)
                    Case "INDEX" : SpeedIndexes.Add(f(1))
                End Select
            Next
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    Public Function LoadPropertyPage(ID As String) As Integer
        Try
            CType(PropertyPages(ID), clsPropertyPage).LoadParameters()
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    ''' <summary>Writes the pages' column widths back into the PAGE lines of a .peg file.</summary>
    Public Function SaveCol(FileName As String) As Integer
        Try
            Dim lines = File.ReadAllLines(FileName)
            For i = 0 To lines.Length - 1
                Dim f = lines(i).Split("|"c)
                If f(0) <> "PAGE" Then Continue For
                For Each p As clsPropertyPage In PropertyPages
                    If p.ID = f(1) Then f(7) = p.WidthList()
                Next
                lines(i) = String.Join("|", f)
            Next
            File.WriteAllLines(FileName, lines)
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    ''' <summary>Writes the view and edit levels of the loaded pages' parameters into the PARAM lines of a .peg file.</summary>
    Public Function SaveLevels(FileName As String) As Integer
        Try
            Dim lines = File.ReadAllLines(FileName)
            Dim page As clsPropertyPage = Nothing, n As Integer
            For i = 0 To lines.Length - 1
                Dim f = lines(i).Split("|"c)
                If f(0) = "PAGE" Then page = PropertyPages(f(1)) : n = 0
                If f(0) <> "PARAM" OrElse Not page.Loaded Then Continue For
                n += 1
                Dim prm As clsPEGParameter = page.PEGParameters(n)
                f(6) = CStr(prm.ViewLevel) : f(7) = CStr(prm.EditLevel)
                lines(i) = String.Join("|", f)
            Next
            File.WriteAllLines(FileName, lines)
            Return 0
        Catch
            Return Err.Number
        End Try
    End Function

    Public Sub Destroy()
        Reset_Renamed()
        TREE = Nothing
    End Sub

    Friend Sub OnDataChanged()
        RaiseEvent DataChanged()
    End Sub
End Class

Public Class clsSubItem
    Public Value As String
End Class

Public Class clsPropertyPage
    Friend ReadOnly mPeg As clsPEG
    Friend ReadOnly mLines As New List(Of String())
    Private ReadOnly mSubItems() As String
    Private ReadOnly mWidths As New Dictionary(Of Integer, Integer)
    Private mGrid As AxVSFlexGrid
    Public ReadOnly ID, Text As String
    Public ReadOnly HelpContextID As Integer
    Public ReadOnly PEGParameters As New Collection
    Public TempPivot, ShowColor, LicenseType As Boolean
    Public CurrentAuthority As Short
    Private mLoaded, mPivoted As Boolean

    Friend Sub New(peg As clsPEG, f() As String)
        mPeg = peg : ID = f(1) : Text = f(3)
        HelpContextID = CInt(Val(f(5)))
        TempPivot = f(6) = "1"
        Dim w = f(7).Split(","c)
        For c = 0 To w.Length - 1
            If w(c) <> "" Then mWidths(c) = CInt(w(c))
        Next
        mSubItems = f(8).Split(","c)
    End Sub

    Friend Sub LoadParameters()
        If mLoaded Then Return
        For Each f In mLines
            PEGParameters.Add(New clsPEGParameter(Me, f))
        Next
        mLoaded = True
    End Sub

    Friend Function WidthList() As String
        Dim w(SubItemCount) As String
        For Each kv In mWidths
            If kv.Key <= SubItemCount Then w(kv.Key) = CStr(kv.Value)
        Next
        Return String.Join(",", w)
    End Function

    Public ReadOnly Property Loaded As Boolean
        Get
            Return mLoaded
        End Get
    End Property

    Public ReadOnly Property Pivoted As Boolean
        Get
            Return mPivoted
        End Get
    End Property

    Public ReadOnly Property ParameterCount As Integer
        Get
            Return PEGParameters.Count
        End Get
    End Property

    Public ReadOnly Property SubItemCount As Integer
        Get
            Return mSubItems.Length
        End Get
    End Property

    ''' <summary>The caption of sub-item i; "ERROR" when the page has no such sub-item.</summary>
    Public ReadOnly Property SubItemText(i As Integer) As clsSubItem
        Get
            Return New clsSubItem With {.Value = If(i >= 1 AndAlso i <= SubItemCount, mSubItems(i - 1), "ERROR")}
        End Get
    End Property

    Public Property Grid As Object
        Get
            Return mGrid
        End Get
        Set(v As Object)
            mGrid = v
        End Set
    End Property

    ''' <summary>Column widths (twips) of the unpivoted layout; a pivoted page keeps them unchanged.</summary>
    Public Property ColWidth(col As Integer) As Integer
        Get
            Dim w As Integer
            Return If(mWidths.TryGetValue(col, w), w, If(col = 0, 2400, 1500))
        End Get
        Set(v As Integer)
            If Not mPivoted Then mWidths(col) = v
        End Set
    End Property

    ''' <summary>Shows parameters across (True) or down (False) the grid.</summary>
    Public Sub Pivot(b As Boolean)
        mPivoted = b : TempPivot = b
        Refresh(CurrentAuthority)
    End Sub

    ''' <summary>Fills the bound grid: labels in column (row) 0, sub-item captions in row (column) 0.</summary>
    Public Sub Refresh(Level As Short)
        CurrentAuthority = Level
        If mGrid Is Nothing Then Return
        LoadParameters()
        With mGrid
            .FixedRows = 1 : .FixedCols = 1
            .Rows = 1 + If(mPivoted, SubItemCount, ParameterCount)
            .Cols = 1 + If(mPivoted, ParameterCount, SubItemCount)
            .TextMatrix(0, 0) = ""
            For c = 0 To .Cols - 1
                .ColWidth(c) = If(mPivoted, 1500, ColWidth(c))
            Next
        End With
        For j = 1 To SubItemCount
            SetCell(0, j, mSubItems(j - 1), Color.Empty)
        Next
        For p = 1 To ParameterCount
            SetCell(p, 0, CType(PEGParameters(p), clsPEGParameter).Text, Color.Empty)
            For j = 1 To SubItemCount
                RefreshItem(p, j, Level)
            Next
        Next
    End Sub

    ''' <summary>Redraws one value; values above the operator's view level show as stars.</summary>
    Public Sub RefreshItem(Param As Short, Item As Short, Level As Short)
        If mGrid Is Nothing Then Return
        Dim prm As clsPEGParameter = PEGParameters(Param)
        Dim back = Color.Empty
        If ShowColor Then back = If(prm.ReadOnly_Renamed OrElse Level < prm.EditLevel, Color.Gainsboro, Color.LightYellow)
        SetCell(Param, Item, If(Level >= prm.ViewLevel, CType(prm.DSObjects(Item), IDSObject).DisplayValue, "*****"), back)
    End Sub

    Private Sub SetCell(p As Integer, j As Integer, s As String, back As Color)
        Dim r = If(mPivoted, j, p), c = If(mPivoted, p, j)
        mGrid.TextMatrix(r, c) = s
        mGrid.CellBackColor(r, c) = back
    End Sub
End Class

Public Class clsPEGParameter
    Friend ReadOnly Page As clsPropertyPage
    Friend ReadOnly Param, Index, Item As Integer
    Friend ReadOnly Choices() As String
    Public ReadOnly Text, Description As String
    Public ReadOnly ParamType As IDSObject.eDSObjTypes
    Public ViewLevel, EditLevel As Short
    Public ReadOnly ReadOnly_Renamed As Boolean
    Public ReadOnly HelpContextID As Integer
    Public ReadOnly DSObjects As New Collection

    Friend Sub New(pg As clsPropertyPage, f() As String)
        Page = pg : Text = f(1)
        Param = CInt(f(2)) : Index = CInt(f(3)) : Item = CInt(f(4))
        ParamType = CType([Enum].Parse(GetType(IDSObject.eDSObjTypes), f(5), True), IDSObject.eDSObjTypes)
        ViewLevel = CShort(f(6)) : EditLevel = CShort(f(7))
        ReadOnly_Renamed = f(8) = "1"
        HelpContextID = CInt(Val(f(9)))
        If f(10) <> "" Then Choices = f(10).Split(","c)
        Description = f(11)
        For j = 1 To pg.SubItemCount
            DSObjects.Add(New clsDSObject(Me, j))
        Next
    End Sub
End Class
