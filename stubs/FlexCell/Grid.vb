' This file is a stand-in for the FlexCell grid control, written from the calls in
' src/RCU_Logviewer.vb and src/RCU_Logviewer.Designer.vb: the grid itself, drawn with managed
' GDI+ only, with a fixed header row 0 and a fixed column 0.
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel

Namespace FlexCell

    Public Class Grid
        Inherits ScrollableControl

        Public Class CellChangeEventArgs
            Inherits EventArgs
            Friend Sub New(ByVal r As Integer, ByVal c As Integer)
                Row = r
                Col = c
            End Sub
            Public ReadOnly Property Row As Integer
            Public ReadOnly Property Col As Integer
        End Class

        Public Class OwnerDrawCellEventArgs
            Inherits EventArgs
            Friend Sub New(ByVal r As Integer, ByVal c As Integer, ByVal g As Graphics, ByVal b As RectangleF)
                Row = r
                Col = c
                Graphics = g
                Bounds = b
            End Sub
            Public ReadOnly Property Row As Integer
            Public ReadOnly Property Col As Integer
            Public ReadOnly Property Graphics As Graphics
            ''' <summary>Single values: the OwnerDrawCell handler passes Bounds.Top + Bounds.Height / 2 to Graphics.DrawLine, which needs its Single overload.</summary>
            Public ReadOnly Property Bounds As RectangleF
            ''' <summary>Set True when the handler has drawn the cell; left False the grid draws it.</summary>
            Public Property Handled As Boolean
        End Class

        ''' <summary>Raised when a cell's text changes to a different value, by a click or by code.</summary>
        Public Event CellChange(ByVal Sender As Object, ByVal e As CellChangeEventArgs)
        ''' <summary>Raised in OwnerDraw mode for each visible non-fixed cell before the grid draws it.</summary>
        Public Event OwnerDrawCell(ByVal Sender As Object, ByVal e As OwnerDrawCellEventArgs)

        Private ReadOnly m_Rows As New List(Of Row)
        Private ReadOnly m_Cols As New List(Of Column)
        Private m_Redraw As Boolean = True
        Private m_ActiveRow As Integer = 1
        Private m_ActiveCol As Integer = 1
        Private m_Selection As Range
        Private m_Selecting As Boolean
        Private m_MouseRow As Integer = -1
        Private m_SortCol As Integer = -1
        Private m_SortAscending As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            AutoScroll = True
            Cols = 5
            Rows = 10
            m_Selection = New Range(Me, 1, 1, 1, 1)
        End Sub

#Region "Settings"
        Public Property CheckedImage As Image
        Public Property UncheckedImage As Image
        ''' <summary>
        ''' Stored but never read. This grid has no paste handling, whereas FlexCell uses this
        ''' setting to let the user paste clipboard data into cells.
        ''' </summary>
        Public Property AllowUserPaste As ClipboardDataEnum
        ''' <summary>A click on a header cell sorts the data rows by that column.</summary>
        Public Property AllowUserSort As Boolean

        ''' <summary>False stops all painting until it is set True again.</summary>
        Public Property AutoRedraw As Boolean
            Get
                Return m_Redraw
            End Get
            Set(ByVal value As Boolean)
                m_Redraw = value
                If value Then Relayout()
            End Set
        End Property

        ' The settings below show at the next repaint (the callers set them before AutoRedraw = True / Refresh).
        Public Property GridColor As Color = SystemColors.ControlDark

        ''' <summary>The back colour of data cells that have none of their own.</summary>
        Public Property BackColor1 As Color = SystemColors.Window

        ''' <summary>The font of cells that have none of their own: the control's Font.</summary>
        Public Shadows Property DefaultFont As Font
            Get
                Return Font
            End Get
            Set(ByVal value As Font)
                Font = value
            End Set
        End Property

        ''' <summary>Column 0 of the data rows shows the row numbers.</summary>
        Public Property DisplayRowNumber As Boolean

        ''' <summary>The last visible column stretches to the right edge.</summary>
        Public Property ExtendLastCol As Boolean

        Public Property DrawMode As DrawModeEnum = DrawModeEnum.Normal

        ''' <summary>The grid has no cell editor.</summary>
        Public ReadOnly Property EditorVisible As Boolean
            Get
                ' FlexCell lets the user type into a cell through an in-cell editor. In this stub
                ' no key edits a cell, so this is always False.
                Return False
            End Get
        End Property
#End Region

#Region "Rows, columns and cells"
        ''' <summary>The number of rows, header row 0 included. New rows are empty.</summary>
        Public Property Rows As Integer
            Get
                Return m_Rows.Count
            End Get
            Set(ByVal value As Integer)
                While m_Rows.Count < value
                    m_Rows.Add(New Row(Me, m_Cols.Count))
                End While
                If value < m_Rows.Count Then m_Rows.RemoveRange(Math.Max(value, 0), m_Rows.Count - Math.Max(value, 0))
                Relayout()
            End Set
        End Property

        ''' <summary>The number of columns, fixed column 0 included. New columns are empty.</summary>
        Public Property Cols As Integer
            Get
                Return m_Cols.Count
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(value, 0)
                While m_Cols.Count < value
                    m_Cols.Add(New Column(Me))
                    For Each rw As Row In m_Rows
                        rw.Cells.Add(New CellData())
                    Next
                End While
                If value < m_Cols.Count Then
                    m_Cols.RemoveRange(value, m_Cols.Count - value)
                    For Each rw As Row In m_Rows
                        rw.Cells.RemoveRange(value, rw.Cells.Count - value)
                    Next
                End If
                Relayout()
            End Set
        End Property

        Public Function Cell(ByVal row As Integer, ByVal col As Integer) As Cell
            Return New Cell(Me, row, col)
        End Function

        Public Function Column(ByVal index As Integer) As Column
            Return m_Cols(index)
        End Function

        Public Function Row(ByVal index As Integer) As Row
            Return m_Rows(index)
        End Function

        Public Function Range(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Range
            Return New Range(Me, row1, col1, row2, col2)
        End Function

        ''' <summary>Appends a row; the tab-separated fields fill columns 1, 2, ...</summary>
        Public Sub AddItem(ByVal text As String, ByVal redraw As Boolean)
            Dim rw As New Row(Me, m_Cols.Count)
            Dim fields As String() = text.Split(ControlChars.Tab)
            For i As Integer = 0 To Math.Min(fields.Length, m_Cols.Count - 1) - 1
                rw.Cells(i + 1).Text = fields(i)
            Next
            m_Rows.Add(rw)
            If redraw Then Relayout()
        End Sub

        ''' <summary>Shows the table: header row 0 holds the column names, each data row one table row.</summary>
        Public Sub SetDataBinding(ByVal table As DataTable)
            m_Rows.Clear()
            m_Cols.Clear()
            Cols = table.Columns.Count + 1
            Rows = 1
            For c As Integer = 0 To table.Columns.Count - 1
                m_Rows(0).Cells(c + 1).Text = table.Columns(c).ColumnName
            Next
            For Each dr As DataRow In table.Rows
                Dim rw As New Row(Me, m_Cols.Count)
                For c As Integer = 0 To table.Columns.Count - 1
                    rw.Cells(c + 1).Text = If(IsDBNull(dr(c)), "", dr(c).ToString())
                Next
                m_Rows.Add(rw)
            Next
            m_ActiveRow = 1
            m_ActiveCol = 1
            m_Selection = New Range(Me, 1, 1, 1, 1)
            m_SortCol = -1
            Relayout()
        End Sub

        Friend Sub DeleteRows(ByVal r1 As Integer, ByVal r2 As Integer)
            r1 = Math.Max(r1, 0)
            r2 = Math.Min(r2, m_Rows.Count - 1)
            If r2 >= r1 Then m_Rows.RemoveRange(r1, r2 - r1 + 1)
            Relayout()
        End Sub

        Friend Function Data(ByVal r As Integer, ByVal c As Integer) As CellData
            If r < 0 OrElse r >= m_Rows.Count OrElse c < 0 OrElse c >= m_Cols.Count Then Return Nothing
            Return m_Rows(r).Cells(c)
        End Function

        Friend Sub SetText(ByVal r As Integer, ByVal c As Integer, ByVal value As String)
            Dim d As CellData = Data(r, c)
            If value Is Nothing Then value = ""
            If d Is Nothing OrElse d.Text = value Then Return
            d.Text = value
            Redraw()
            RaiseEvent CellChange(Me, New CellChangeEventArgs(r, c))
        End Sub

        Friend Function CellBackColor(ByVal r As Integer, ByVal c As Integer) As Color
            Dim d As CellData = Data(r, c)
            If d IsNot Nothing AndAlso Not d.BackColor.IsEmpty Then Return d.BackColor
            Return If(r = 0 OrElse c = 0, SystemColors.Control, BackColor1)
        End Function

        Friend Function CellFont(ByVal r As Integer, ByVal c As Integer) As Font
            Dim d As CellData = Data(r, c)
            Return If(d Is Nothing OrElse d.Font Is Nothing, Font, d.Font)
        End Function

        ''' <summary>The text shown in a cell: the row number in column 0 when DisplayRowNumber.</summary>
        Private Function ShownText(ByVal r As Integer, ByVal c As Integer) As String
            If c = 0 AndAlso r > 0 AndAlso DisplayRowNumber Then Return r.ToString()
            Return m_Rows(r).Cells(c).Text
        End Function

        Private Sub Sort(ByVal col As Integer)
            m_SortAscending = Not (col = m_SortCol AndAlso m_SortAscending)
            m_SortCol = col
            Dim data As List(Of Row) = m_Rows.GetRange(1, m_Rows.Count - 1)
            Dim key As Func(Of Row, String) = Function(rw) rw.Cells(col).Text
            data = If(m_SortAscending, data.OrderBy(key, StringComparer.CurrentCulture),
                                       data.OrderByDescending(key, StringComparer.CurrentCulture)).ToList()
            m_Rows.RemoveRange(1, m_Rows.Count - 1)
            m_Rows.AddRange(data)
            Redraw()
        End Sub

        ''' <summary>Writes the visible cells' text to an .xls file.</summary>
        Public Sub ExportToExcel(ByVal fileName As String, ByVal sheetName As String, ByVal exportFixedRow As Boolean, ByVal exportFixedCol As Boolean)
            Dim book As New HSSFWorkbook()
            Dim sheet = book.CreateSheet(sheetName)
            Dim n As Integer = 0
            For r As Integer = If(exportFixedRow, 0, 1) To m_Rows.Count - 1
                If Not m_Rows(r).Visible Then Continue For
                Dim xr = sheet.CreateRow(n)
                n += 1
                Dim k As Integer = 0
                For c As Integer = If(exportFixedCol, 0, 1) To m_Cols.Count - 1
                    If m_Cols(c).Visible Then
                        xr.CreateCell(k).SetCellValue(ShownText(r, c))
                        k += 1
                    End If
                Next
            Next
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                book.Write(fs)
            End Using
        End Sub
#End Region

#Region "Geometry"
        Friend Sub Redraw()
            If m_Redraw Then Invalidate()
        End Sub

        ''' <summary>Repaints after a change of sizes: the scroll range follows the rows and columns.</summary>
        Friend Sub Relayout()
            If Not m_Redraw Then Return
            Dim w As Integer = 0
            For Each col As Column In m_Cols
                If col.Visible Then w += col.Width
            Next
            Dim h As Integer = 0
            For r As Integer = 0 To m_Rows.Count - 1
                h += RowHeight(r)
            Next
            AutoScrollMinSize = New Size(w, h)
            Invalidate()
        End Sub

        Private Function RowHeight(ByVal r As Integer) As Integer
            If Not m_Rows(r).Visible Then Return 0
            Return Math.Max(Font.Height + 6, m_Rows(r).Height)
        End Function

        ''' <summary>Left edges and widths of the columns in client coordinates (hidden: width 0; column 0 does not scroll).</summary>
        Private Sub GetColumns(ByRef xs As Integer(), ByRef ws As Integer())
            Dim n As Integer = m_Cols.Count
            ReDim xs(n - 1)
            ReDim ws(n - 1)
            Dim x As Integer = 0
            Dim last As Integer = -1
            For c As Integer = 0 To n - 1
                ws(c) = If(m_Cols(c).Visible, m_Cols(c).Width, 0)
                xs(c) = x
                x += ws(c)
                If ws(c) > 0 Then last = c
            Next
            If ExtendLastCol AndAlso last >= 0 AndAlso x < ClientSize.Width Then ws(last) += ClientSize.Width - x
            For c As Integer = 1 To n - 1
                xs(c) += AutoScrollPosition.X
            Next
        End Sub

        ''' <summary>The top of row r in client coordinates (row 0 does not scroll).</summary>
        Private Function RowTop(ByVal r As Integer) As Integer
            If r = 0 Then Return 0
            Dim y As Integer = RowHeight(0) + AutoScrollPosition.Y
            For i As Integer = 1 To r - 1
                y += RowHeight(i)
            Next
            Return y
        End Function

        Friend Function CellRect(ByVal r As Integer, ByVal c As Integer) As Rectangle
            If Data(r, c) Is Nothing Then Return Rectangle.Empty
            Dim xs As Integer() = Nothing, ws As Integer() = Nothing
            GetColumns(xs, ws)
            Return New Rectangle(xs(c), RowTop(r), ws(c), RowHeight(r))
        End Function

        Private Function RowAt(ByVal y As Integer) As Integer
            If m_Rows.Count = 0 OrElse y < 0 Then Return -1
            Dim h0 As Integer = RowHeight(0)
            If y < h0 Then Return 0
            Dim top As Integer = h0 + AutoScrollPosition.Y
            For r As Integer = 1 To m_Rows.Count - 1
                Dim h As Integer = RowHeight(r)
                If y >= top AndAlso y < top + h Then Return r
                top += h
                If top > y Then Exit For
            Next
            Return -1
        End Function

        ''' <summary>The cell under a client point, or Nothing.</summary>
        Public Function HitTest(ByVal x As Integer, ByVal y As Integer) As Cell
            Dim xs As Integer() = Nothing, ws As Integer() = Nothing
            GetColumns(xs, ws)
            Dim col As Integer = -1
            For c As Integer = 0 To m_Cols.Count - 1
                If x >= Math.Max(xs(c), If(c = 0, 0, ws(0))) AndAlso x < xs(c) + ws(c) Then
                    col = c
                    Exit For
                End If
            Next
            Dim row As Integer = RowAt(y)
            If row < 0 OrElse col < 0 Then Return Nothing
            Return New Cell(Me, row, col)
        End Function

        Private Sub ScrollIntoView(ByVal r As Integer, ByVal c As Integer)
            Dim b As Rectangle = CellRect(r, c)
            Dim p As New Point(-AutoScrollPosition.X, -AutoScrollPosition.Y)
            Dim left As Integer = If(m_Cols(0).Visible, m_Cols(0).Width, 0)
            Dim top As Integer = RowHeight(0)
            If b.Top < top Then p.Y -= top - b.Top Else If b.Bottom > ClientSize.Height Then p.Y += b.Bottom - ClientSize.Height
            If b.Left < left Then p.X -= left - b.Left Else If b.Right > ClientSize.Width Then p.X += b.Right - ClientSize.Width
            AutoScrollPosition = p
            Invalidate()
        End Sub
#End Region

#Region "Selection and input"
        Public ReadOnly Property ActiveCell As Cell
            Get
                Return New Cell(Me, m_ActiveRow, m_ActiveCol)
            End Get
        End Property

        Public ReadOnly Property Selection As Range
            Get
                Return m_Selection
            End Get
        End Property

        ''' <summary>The row under the mouse (0: the header row), or -1.</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                Return m_MouseRow
            End Get
        End Property

        Friend Sub SelectRange(ByVal rg As Range)
            m_Selection = rg
            m_ActiveRow = rg.R1
            m_ActiveCol = rg.C1
            Redraw()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button <> MouseButtons.Left Then Return
            Dim c As Cell = HitTest(e.X, e.Y)
            If c Is Nothing Then Return
            If c.Row = 0 Then
                If AllowUserSort AndAlso c.Col > 0 Then Sort(c.Col)
            ElseIf c.Col > 0 Then
                SelectRange(New Range(Me, c.Row, c.Col, c.Row, c.Col))
                m_Selecting = True
                If m_Cols(c.Col).CellType = CellTypeEnum.CheckBox AndAlso Not m_Cols(c.Col).Locked Then
                    c.Text = If(c.Text = "1", "0", "1")
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            m_MouseRow = RowAt(e.Y)
            If m_Selecting AndAlso e.Button = MouseButtons.Left Then
                Dim c As Cell = HitTest(e.X, e.Y)
                If c IsNot Nothing AndAlso c.Row > 0 AndAlso c.Col > 0 Then
                    m_Selection = New Range(Me, m_ActiveRow, m_ActiveCol, c.Row, c.Col)
                    Redraw()
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            m_Selecting = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            m_MouseRow = -1
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>The KeyDown event is raised first; then the arrow keys move the active cell over the visible cells.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim r As Integer = m_ActiveRow, c As Integer = m_ActiveCol
            Select Case e.KeyData
                Case Keys.Up : r = StepTo(r, -1, m_Rows.Count, Function(i) m_Rows(i).Visible)
                Case Keys.Down : r = StepTo(r, 1, m_Rows.Count, Function(i) m_Rows(i).Visible)
                Case Keys.Left : c = StepTo(c, -1, m_Cols.Count, Function(i) m_Cols(i).Visible)
                Case Keys.Right : c = StepTo(c, 1, m_Cols.Count, Function(i) m_Cols(i).Visible)
                Case Else : Return
            End Select
            If Data(r, c) Is Nothing Then Return
            SelectRange(New Range(Me, r, c, r, c))
            ScrollIntoView(r, c)
            e.Handled = True
        End Sub

        ''' <summary>The next visible index from i in direction d within 1 to n - 1, else i.</summary>
        Private Function StepTo(ByVal i As Integer, ByVal d As Integer, ByVal n As Integer, ByVal visible As Func(Of Integer, Boolean)) As Integer
            Dim j As Integer = i + d
            While j >= 1 AndAlso j < n
                If visible(j) Then Return j
                j += d
            End While
            Return i
        End Function

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Relayout()
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not m_Redraw OrElse m_Rows.Count = 0 OrElse m_Cols.Count = 0 Then Return
            Dim xs As Integer() = Nothing, ws As Integer() = Nothing
            GetColumns(xs, ws)
            Dim h0 As Integer = RowHeight(0)
            Dim y As Integer = h0 + AutoScrollPosition.Y
            For r As Integer = 1 To m_Rows.Count - 1
                If y >= ClientSize.Height Then Exit For
                Dim h As Integer = RowHeight(r)
                If h > 0 AndAlso y + h > h0 Then PaintRow(e.Graphics, r, y, h, xs, ws)
                y += h
            Next
            If h0 > 0 Then PaintRow(e.Graphics, 0, 0, h0, xs, ws)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>Paints the scrolling cells of a row, then its fixed column 0 over them.</summary>
        Private Sub PaintRow(ByVal g As Graphics, ByVal r As Integer, ByVal y As Integer, ByVal h As Integer, ByVal xs As Integer(), ByVal ws As Integer())
            For c As Integer = 1 To m_Cols.Count - 1
                If ws(c) > 0 AndAlso xs(c) + ws(c) > ws(0) AndAlso xs(c) < ClientSize.Width Then
                    PaintCell(g, r, c, New Rectangle(xs(c), y, ws(c), h))
                End If
            Next
            If ws(0) > 0 Then PaintCell(g, r, 0, New Rectangle(0, y, ws(0), h))
        End Sub

        Private Sub PaintCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal b As Rectangle)
            Dim d As CellData = m_Rows(r).Cells(c)
            Dim isFixed As Boolean = r = 0 OrElse c = 0
            Using br As New SolidBrush(CellBackColor(r, c))
                g.FillRectangle(br, b)
            End Using
            g.SetClip(b)
            Dim handled As Boolean = False
            If Not isFixed AndAlso DrawMode = DrawModeEnum.OwnerDraw Then
                Dim ev As New OwnerDrawCellEventArgs(r, c, g, b)
                RaiseEvent OwnerDrawCell(Me, ev)
                handled = ev.Handled
            End If
            If handled Then
            ElseIf Not isFixed AndAlso m_Cols(c).CellType = CellTypeEnum.CheckBox Then
                PaintCheckBox(g, b, d.Text = "1")
            Else
                PaintText(g, r, c, d, b, isFixed)
            End If
            If Not isFixed AndAlso m_Selection.Contains(r, c) AndAlso Not (r = m_ActiveRow AndAlso c = m_ActiveCol) Then
                Using br As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                    g.FillRectangle(br, b)
                End Using
            End If
            g.ResetClip()
            Using p As New Pen(If(isFixed, SystemColors.ControlDark, GridColor))
                g.DrawLine(p, b.Right - 1, b.Top, b.Right - 1, b.Bottom - 1)
                g.DrawLine(p, b.Left, b.Bottom - 1, b.Right - 1, b.Bottom - 1)
            End Using
            If r = m_ActiveRow AndAlso c = m_ActiveCol Then
                Using p As New Pen(SystemColors.WindowText, 2)
                    g.DrawRectangle(p, b.X + 1, b.Y + 1, b.Width - 3, b.Height - 3)
                End Using
            End If
        End Sub

        Private Sub PaintText(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal d As CellData, ByVal b As Rectangle, ByVal isFixed As Boolean)
            Dim align As AlignmentEnum = If(d.Align <> 0, d.Align, If(isFixed, AlignmentEnum.CenterCenter, AlignmentEnum.LeftCenter))
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = If(align = AlignmentEnum.RightCenter, StringAlignment.Far,
                                  If(align = AlignmentEnum.CenterCenter, StringAlignment.Center, StringAlignment.Near))
                Using br As New SolidBrush(If(d.ForeColor.IsEmpty, SystemColors.WindowText, d.ForeColor))
                    g.DrawString(ShownText(r, c), CellFont(r, c), br, New RectangleF(b.X + 2, b.Y, b.Width - 4, b.Height), sf)
                End Using
            End Using
        End Sub

        ''' <summary>A check box ("1": ticked) in the middle of the cell, or CheckedImage / UncheckedImage when set.</summary>
        Private Sub PaintCheckBox(ByVal g As Graphics, ByVal b As Rectangle, ByVal isChecked As Boolean)
            Dim box As New Rectangle(b.X + (b.Width - 13) \ 2, b.Y + (b.Height - 13) \ 2, 12, 12)
            Dim img As Image = If(isChecked, CheckedImage, UncheckedImage)
            If img IsNot Nothing Then
                g.DrawImage(img, box)
                Return
            End If
            g.FillRectangle(Brushes.White, box)
            g.DrawRectangle(Pens.DimGray, box)
            If isChecked Then
                Using p As New Pen(Color.Black, 2)
                    g.DrawLines(p, {New Point(box.X + 2, box.Y + 6), New Point(box.X + 5, box.Y + 9), New Point(box.X + 10, box.Y + 3)})
                End Using
            End If
        End Sub
#End Region

    End Class

End Namespace
