' Stands in for the VSFlexGrid 8 ActiveX control as wrapped for WinForms (AxVSFlex8U.AxVSFlexGrid):
' an owner-drawn grid with the members and events the forms use. Widths and cell positions are in
' twips (15 to a pixel), as on the control. There is no ActiveX state: OcxState is accepted and ignored.
' Rows start at 1 (a header row), columns at 0; writing a cell past the edge grows the grid.
Imports System.ComponentModel
Imports VSFlex8U

Namespace AxVSFlex8U
    ''' <summary>
    ''' An owner-drawn grid keeps its cells as string rows, with per-column twip widths, alignment
    ''' and merge flags, and one background colour per cell. Changing Rows, Cols, widths, TopRow or
    ''' the control size runs Changed, which clamps the cursor and scroll position, lays out the two
    ''' scroll bars and repaints. Moving the cursor goes through SetCell, which scrolls the cell
    ''' into view and raises RowColChange and EnterCell. Mouse and key input are repackaged into the
    ''' event classes at the top, with positions converted from pixels to twips.
    ''' </summary>
    Public Class _IVSFlexGridEvents_KeyPressEvent
        Public keyAscii As Short
    End Class
    Public Class _IVSFlexGridEvents_KeyUpEvent
        Public keyCode As Short
        Public shift As Short
    End Class
    Public Class _IVSFlexGridEvents_MouseMoveEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single
    End Class
    Public Class _IVSFlexGridEvents_AfterUserResizeEvent
        Public row As Integer
        Public col As Integer
    End Class

    ''' <summary>The grid, with its indexed members in the get_X / set_X call style.</summary>
    Public Class VSFlexGridBase
        Inherits Control
        Protected Const TPP As Integer = 15
        Private mCells As New List(Of List(Of String))
        Private mWidth As New List(Of Integer), mAlign As New List(Of AlignmentSettings), mMerge As New List(Of Boolean)
        Private mBack As New Dictionary(Of Point, Color)
        Private mCols, mRow, mCol, mTop, mLeft, mAreaW, mAreaH As Integer
        Private mSizing As Integer = -1, mBusy As Boolean
        Private WithEvents VBar As New VScrollBar, HBar As New HScrollBar
        Public MergeCells As MergeSettings
        Public HighLight As ShowSelSettings
        Public SelectionMode As SelModeSettings
        Public DataSource As Object
        ' Set these before Rows / Cols, which lay the grid out.
        Public FixedRows As Integer = 1, FixedCols As Integer
        Public RowSel As Integer

        Public Event ClickEvent(sender As Object, e As EventArgs)
        Public Event DblClick(sender As Object, e As EventArgs)
        Public Event EnterCell(sender As Object, e As EventArgs)
        Public Event RowColChange(sender As Object, e As EventArgs)
        Public Event KeyPressEvent(sender As Object, e As _IVSFlexGridEvents_KeyPressEvent)
        Public Event KeyUpEvent(sender As Object, e As _IVSFlexGridEvents_KeyUpEvent)
        Public Event MouseMoveEvent(sender As Object, e As _IVSFlexGridEvents_MouseMoveEvent)
        Public Event AfterUserResize(sender As Object, e As _IVSFlexGridEvents_AfterUserResizeEvent)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            VBar.Visible = False : HBar.Visible = False
            Controls.Add(VBar) : Controls.Add(HBar)
            Rows = 1
        End Sub

        Public Property Rows As Integer
            Get
                Return mCells.Count
            End Get
            Set(v As Integer)
                Do While mCells.Count < v
                    Dim r As New List(Of String)
                    Fit(r, mCols, "")
                    mCells.Add(r)
                Loop
                If v < mCells.Count Then mCells.RemoveRange(v, mCells.Count - v)
                Changed()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols
            End Get
            Set(v As Integer)
                For Each r In mCells
                    Fit(r, v, "")
                Next
                Fit(mWidth, v, 1200) : Fit(mAlign, v, AlignmentSettings.flexAlignGeneral) : Fit(mMerge, v, False)
                mCols = v
                Changed()
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(v As Integer)
                SetCell(v, mCol)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(v As Integer)
                SetCell(mRow, v)
            End Set
        End Property

        Public Property TopRow As Integer
            Get
                Return mTop
            End Get
            Set(v As Integer)
                mTop = v : Changed()
            End Set
        End Property

        Public ReadOnly Property MouseRow As Integer
        Public ReadOnly Property MouseCol As Integer

        ' Reading a cell position first scrolls the current cell into view, as the control does.
        Public ReadOnly Property CellTop As Integer
            Get
                Return CurrentRect().Top * TPP
            End Get
        End Property
        Public ReadOnly Property CellLeft As Integer
            Get
                Return CurrentRect().Left * TPP
            End Get
        End Property
        Public ReadOnly Property CellWidth As Integer
            Get
                Return CurrentRect().Width * TPP
            End Get
        End Property
        Public ReadOnly Property CellHeight As Integer
            Get
                Return CurrentRect().Height * TPP
            End Get
        End Property

        Public Property CellBackColor(r As Integer, c As Integer) As Color
            Get
                Dim v As Color = Color.Empty
                mBack.TryGetValue(New Point(c, r), v)
                Return v
            End Get
            Set(v As Color)
                mBack(New Point(c, r)) = v : Invalidate()
            End Set
        End Property

        ''' <summary>Out-of-range cells read as "".</summary>
        Public Function get_TextMatrix(r As Integer, c As Integer) As String
            If r < 0 OrElse c < 0 OrElse r >= mCells.Count OrElse c >= mCols Then Return ""
            Return mCells(r)(c)
        End Function
        Public Sub set_TextMatrix(r As Integer, c As Integer, v As String)
            Grow(r, c)
            mCells(r)(c) = v : Invalidate()
        End Sub
        Public Function get_ColWidth(c As Integer) As Integer
            Return mWidth(c)
        End Function
        Public Sub set_ColWidth(c As Integer, v As Integer)
            Grow(0, c)
            mWidth(c) = Math.Max(0, v) : Changed()
        End Sub
        Public Sub set_ColAlignment(c As Integer, v As AlignmentSettings)
            Grow(0, c)
            mAlign(c) = v : Invalidate()
        End Sub
        Public Sub set_MergeCol(c As Integer, v As Boolean)
            Grow(0, c)
            mMerge(c) = v : Invalidate()
        End Sub
        Public Function get_RowIsVisible(r As Integer) As Boolean
            Return r < FixedRows OrElse (r >= mTop AndAlso r < mTop + PageRows())
        End Function
        Public Function get_ColIsVisible(c As Integer) As Boolean
            Return c < FixedCols OrElse (c >= mLeft AndAlso ColLeft(c) + ColPx(c) <= mAreaW)
        End Function

        ''' <summary>Adds a row after the last; tabs separate the cells.</summary>
        Public Sub AddItem(item As String)
            Dim f = Split(item, vbTab)
            Grow(Rows, f.Length - 1)
            For c = 0 To f.Length - 1
                mCells(Rows - 1)(c) = f(c)
            Next
        End Sub

        Public Overloads Sub [Select](r As Integer, c As Integer)
            SetCell(r, c)
        End Sub

        Private Sub Grow(r As Integer, c As Integer)
            If c >= mCols Then Cols = c + 1
            If r >= Rows Then Rows = r + 1
        End Sub

        Private Shared Sub Fit(Of T)(l As List(Of T), n As Integer, v As T)
            Do While l.Count < n
                l.Add(v)
            Loop
            If n < l.Count Then l.RemoveRange(n, l.Count - n)
        End Sub

        Private Sub SetCell(r As Integer, c As Integer)
            If r = mRow AndAlso c = mCol Then Return
            mRow = r : mCol = c : RowSel = r
            ShowCell()
            RaiseEvent RowColChange(Me, EventArgs.Empty)
            RaiseEvent EnterCell(Me, EventArgs.Empty)
        End Sub

        ' Keeps the cursor and scroll position inside the grid, lays out the scroll bars and repaints.
        Private Sub Changed()
            If mRow < FixedRows AndAlso Rows > FixedRows Then mRow = FixedRows
            If mCol < FixedCols AndAlso mCols > FixedCols Then mCol = FixedCols
            mRow = Math.Max(0, Math.Min(mRow, Rows - 1)) : mCol = Math.Max(0, Math.Min(mCol, mCols - 1))
            Dim needV, needH As Boolean
            For i = 1 To 2
                needV = Rows * RowH() > ClientSize.Height - If(needH, HBar.Height, 0)
                needH = ColLeftAll(mCols) > ClientSize.Width - If(needV, VBar.Width, 0)
            Next
            mAreaW = ClientSize.Width - If(needV, VBar.Width, 0)
            mAreaH = ClientSize.Height - If(needH, HBar.Height, 0)
            mTop = Math.Max(FixedRows, Math.Min(mTop, Rows - PageRows()))
            mLeft = Math.Max(FixedCols, Math.Min(mLeft, mCols - 1))
            mBusy = True
            VBar.SetBounds(mAreaW, 0, VBar.Width, mAreaH) : VBar.Visible = needV
            VBar.Minimum = FixedRows : VBar.Maximum = Math.Max(FixedRows, Rows - 1)
            VBar.LargeChange = PageRows() : VBar.Value = mTop
            HBar.SetBounds(0, mAreaH, mAreaW, HBar.Height) : HBar.Visible = needH
            HBar.Minimum = FixedCols : HBar.Maximum = Math.Max(FixedCols, mCols - 1)
            HBar.LargeChange = 1 : HBar.Value = mLeft
            mBusy = False
            Invalidate()
        End Sub

        Private Sub ShowCell()
            If mRow >= FixedRows Then
                If mRow < mTop Then mTop = mRow
                If mRow >= mTop + PageRows() Then mTop = mRow - PageRows() + 1
            End If
            If mCol >= FixedCols AndAlso mCol < mCols Then
                If mCol < mLeft Then mLeft = mCol
                Do While mLeft < mCol AndAlso ColLeft(mCol) + ColPx(mCol) > mAreaW
                    mLeft += 1
                Loop
            End If
            Changed()
        End Sub

        Private Function CurrentRect() As Rectangle
            ShowCell()
            Return New Rectangle(ColLeft(mCol), RowTop(mRow), ColPx(mCol), RowH())
        End Function

        Private Function RowH() As Integer
            Return Font.Height + 4
        End Function
        Private Function PageRows() As Integer
            Return Math.Max(1, (mAreaH - FixedRows * RowH()) \ RowH())
        End Function
        Private Function ColPx(c As Integer) As Integer
            Return If(c < mCols, mWidth(c) \ TPP, 0)
        End Function
        Private Function ColLeftAll(n As Integer) As Integer
            For c = 0 To n - 1
                ColLeftAll += ColPx(c)
            Next
        End Function
        ' Screen positions of the visible rows and columns: the fixed ones, then those from mTop / mLeft.
        Private Function RowTop(r As Integer) As Integer
            Return If(r < FixedRows, r, FixedRows + r - mTop) * RowH()
        End Function
        Private Function ColLeft(c As Integer) As Integer
            ColLeft = ColLeftAll(Math.Min(c, FixedCols))
            For i = mLeft To c - 1
                ColLeft += ColPx(i)
            Next
        End Function
        Private Iterator Function VisIdx(count As Integer, fixedCount As Integer, first As Integer) As IEnumerable(Of Integer)
            For i = 0 To Math.Min(fixedCount, count) - 1
                Yield i
            Next
            For i = first To count - 1
                Yield i
            Next
        End Function

        Private Sub HitTest(x As Integer, y As Integer, ByRef r As Integer, ByRef c As Integer)
            r = -1 : c = -1
            If x >= mAreaW OrElse y >= mAreaH Then Return
            For Each i In VisIdx(Rows, FixedRows, mTop)
                If y >= RowTop(i) AndAlso y < RowTop(i) + RowH() Then r = i
            Next
            For Each i In VisIdx(mCols, FixedCols, mLeft)
                If x >= ColLeft(i) AndAlso x < ColLeft(i) + ColPx(i) Then c = i
            Next
            If r < 0 OrElse c < 0 Then r = -1 : c = -1
        End Sub

        ' The column whose right edge is under the mouse in the header rows, or -1.
        Private Function BorderAt(x As Integer, y As Integer) As Integer
            If y >= FixedRows * RowH() Then Return -1
            For Each c In VisIdx(mCols, FixedCols, mLeft)
                If Math.Abs(x - ColLeft(c) - ColPx(c)) <= 2 Then Return c
            Next
            Return -1
        End Function

        Private Function MergeDown(r As Integer, c As Integer) As Boolean
            Return MergeCells <> MergeSettings.flexMergeNever AndAlso mMerge(c) AndAlso r >= FixedRows AndAlso r + 1 < Rows _
                AndAlso mCells(r)(c) <> "" AndAlso mCells(r)(c) = mCells(r + 1)(c)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.Clear(SystemColors.AppWorkspace)
            g.SetClip(New Rectangle(0, 0, mAreaW, mAreaH))
            For Each r In VisIdx(Rows, FixedRows, mTop)
                If RowTop(r) >= mAreaH Then Exit For
                For Each c In VisIdx(mCols, FixedCols, mLeft)
                    Dim rc As New Rectangle(ColLeft(c), RowTop(r), ColPx(c), RowH())
                    If rc.Left >= mAreaW Then Exit For
                    If rc.Width > 0 Then DrawCell(g, r, c, rc)
                Next
            Next
        End Sub

        Private Sub DrawCell(g As Graphics, r As Integer, c As Integer, rc As Rectangle)
            Dim fixd = r < FixedRows OrElse c < FixedCols
            Dim sel = Not fixd AndAlso HighLight <> ShowSelSettings.flexHighlightNever AndAlso
                If(SelectionMode = SelModeSettings.flexSelectionByRow, r >= Math.Min(mRow, RowSel) AndAlso r <= Math.Max(mRow, RowSel), r = mRow AndAlso c = mCol)
            Dim back = CellBackColor(r, c)
            If back.IsEmpty Then back = SystemColors.Window
            Using b As New SolidBrush(If(fixd, SystemColors.Control, If(sel, SystemColors.Highlight, back)))
                g.FillRectangle(b, rc)
            End Using
            Dim s = mCells(r)(c)
            If Not (MergeDown(r - 1, c) AndAlso r <> mTop) Then
                Dim f = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or
                    If(mAlign(c) = AlignmentSettings.flexAlignGeneral AndAlso Double.TryParse(s, Globalization.NumberStyles.Float, Nothing, 0), TextFormatFlags.Right, TextFormatFlags.Left)
                TextRenderer.DrawText(g, s, Font, Rectangle.Inflate(rc, -2, 0), If(sel, SystemColors.HighlightText, SystemColors.WindowText), f)
            End If
            Dim p = If(fixd, SystemColors.ControlDark, Color.LightGray)
            Using pen As New Pen(p)
                If Not MergeDown(r, c) Then g.DrawLine(pen, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(pen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
            End Using
            If Focused AndAlso Not fixd AndAlso r = mRow AndAlso c = mCol Then ControlPaint.DrawFocusRectangle(g, rc)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e) : Changed()
        End Sub
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e) : Changed()
        End Sub
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e) : Invalidate()
        End Sub
        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e) : Invalidate()
        End Sub

        Private Sub Bar_ValueChanged(sender As Object, e As EventArgs) Handles VBar.ValueChanged, HBar.ValueChanged
            If mBusy Then Return
            mTop = VBar.Value : mLeft = HBar.Value : Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            TopRow = mTop - e.Delta \ 40
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            mSizing = BorderAt(e.X, e.Y)
            If mSizing >= 0 Then Return
            Dim r, c As Integer
            HitTest(e.X, e.Y, r, c)
            If r >= FixedRows AndAlso c >= FixedCols Then SetCell(r, c)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mSizing >= 0 Then
                mWidth(mSizing) = Math.Max(0, e.X - ColLeft(mSizing)) * TPP : Changed()
                Return
            End If
            Cursor = If(BorderAt(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            HitTest(e.X, e.Y, _MouseRow, _MouseCol)
            RaiseEvent MouseMoveEvent(Me, New _IVSFlexGridEvents_MouseMoveEvent With {.button = CShort(CInt(e.Button) \ &H100000),
                .shift = CShort(CInt(ModifierKeys) \ &H10000), .x = e.X * TPP, .y = e.Y * TPP})
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mSizing < 0 Then Return
            Dim c = mSizing
            mSizing = -1
            RaiseEvent AfterUserResize(Me, New _IVSFlexGridEvents_AfterUserResizeEvent With {.row = -1, .col = c})
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e) : RaiseEvent ClickEvent(Me, e)
        End Sub
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e) : RaiseEvent DblClick(Me, e)
        End Sub

        Protected Overrides Function IsInputKey(k As Keys) As Boolean
            Select Case k And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(k)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Dim r = mRow, c = mCol
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Keys.PageUp : r -= PageRows()
                Case Keys.PageDown : r += PageRows()
                Case Keys.Home : c = FixedCols
                Case Keys.End : c = mCols - 1
                Case Else : Return
            End Select
            e.Handled = True
            If Rows <= FixedRows OrElse mCols <= FixedCols Then Return
            SetCell(Math.Max(FixedRows, Math.Min(r, Rows - 1)), Math.Max(FixedCols, Math.Min(c, mCols - 1)))
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            RaiseEvent KeyPressEvent(Me, New _IVSFlexGridEvents_KeyPressEvent With {.keyAscii = CShort(AscW(e.KeyChar))})
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            RaiseEvent KeyUpEvent(Me, New _IVSFlexGridEvents_KeyUpEvent With {.keyCode = CShort(e.KeyValue), .shift = CShort(CInt(e.Modifiers) \ &H10000)})
        End Sub
    End Class

    ''' <summary>The control the designers place; adds the indexed members in property style.</summary>
    Public Class AxVSFlexGrid
        Inherits VSFlexGridBase
        Implements ISupportInitialize

        Public Shadows Property TextMatrix(r As Integer, c As Integer) As String
            Get
                Return get_TextMatrix(r, c)
            End Get
            Set(v As String)
                set_TextMatrix(r, c, v)
            End Set
        End Property

        Public Shadows Property ColWidth(c As Integer) As Integer
            Get
                Return get_ColWidth(c)
            End Get
            Set(v As Integer)
                set_ColWidth(c, v)
            End Set
        End Property

        Public Shadows WriteOnly Property ColAlignment(c As Integer) As AlignmentSettings
            Set(v As AlignmentSettings)
                set_ColAlignment(c, v)
            End Set
        End Property

        Public Shadows WriteOnly Property MergeCol(c As Integer) As Boolean
            Set(v As Boolean)
                set_MergeCol(c, v)
            End Set
        End Property

        Public Property OcxState As AxHost.State

        ''' <summary>
        ''' Both are empty here. The generated wrapper derives from AxHost and runs the ActiveX
        ''' control's initialization in these two calls, whereas this class derives from Control and
        ''' has nothing to initialize.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
