' This file is a stand-in for the FlexCell grid control, written from the calls in
' src/RCU_Logviewer.vb and src/RCU_Logviewer.Designer.vb: the cell, range, column and row
' objects and the enums those calls use.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq

Namespace FlexCell

    Public Enum AlignmentEnum
        LeftCenter = 6
        CenterCenter = 10
        RightCenter = 14
    End Enum

    Public Enum CellTypeEnum
        TextBox = 0
        CheckBox = 1
    End Enum

    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
    End Enum

    Public Enum ClipboardDataEnum
        None = 0
        Formatted = 1
    End Enum

    ''' <summary>What one cell holds. Empty colours, no font and alignment 0 mean the grid's defaults.</summary>
    Friend Class CellData
        Public Text As String = ""
        Public BackColor As Color = Color.Empty
        Public ForeColor As Color = Color.Empty
        Public Font As Font
        Public Align As AlignmentEnum = 0
    End Class

    ''' <summary>A reference to the cell at (Row, Col). Outside the grid it reads as empty and ignores writes.</summary>
    Public Class Cell
        Private ReadOnly m_Grid As Grid

        Friend Sub New(ByVal grid As Grid, ByVal r As Integer, ByVal c As Integer)
            m_Grid = grid
            Row = r
            Col = c
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer

        Public Property Text As String
            Get
                Dim d As CellData = m_Grid.Data(Row, Col)
                Return If(d Is Nothing, "", d.Text)
            End Get
            Set(ByVal value As String)
                m_Grid.SetText(Row, Col, value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return m_Grid.CellBackColor(Row, Col)
            End Get
            Set(ByVal value As Color)
                Dim d As CellData = m_Grid.Data(Row, Col)
                If d IsNot Nothing Then
                    d.BackColor = value
                    m_Grid.Redraw()
                End If
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return m_Grid.CellFont(Row, Col)
            End Get
        End Property

        Public ReadOnly Property FontBold As Boolean
            Get
                Return Font.Bold
            End Get
        End Property

        Public ReadOnly Property FontItalic As Boolean
            Get
                Return Font.Italic
            End Get
        End Property

        Public ReadOnly Property FontUnderline As Boolean
            Get
                Return Font.Underline
            End Get
        End Property

        ''' <summary>The cell's rectangle in the grid's client coordinates.</summary>
        Public ReadOnly Property Bounds As Rectangle
            Get
                Return m_Grid.CellRect(Row, Col)
            End Get
        End Property
    End Class

    ''' <summary>The cells from (FirstRow, first column) to (last row, last column); setting a value sets it on each cell.</summary>
    Public Class Range
        Private ReadOnly m_Grid As Grid
        Friend R1, C1, R2, C2 As Integer

        Friend Sub New(ByVal grid As Grid, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            m_Grid = grid
            R1 = Math.Min(row1, row2)
            R2 = Math.Max(row1, row2)
            C1 = Math.Min(col1, col2)
            C2 = Math.Max(col1, col2)
        End Sub

        Public ReadOnly Property FirstRow As Integer
            Get
                Return R1
            End Get
        End Property

        Public WriteOnly Property Alignment As AlignmentEnum
            Set(ByVal value As AlignmentEnum)
                ForEachCell(Sub(d, r) d.Align = value)
            End Set
        End Property

        Public WriteOnly Property BackColor As Color
            Set(ByVal value As Color)
                ForEachCell(Sub(d, r) d.BackColor = value)
            End Set
        End Property

        Public WriteOnly Property ForeColor As Color
            Set(ByVal value As Color)
                ForEachCell(Sub(d, r) d.ForeColor = value)
            End Set
        End Property

        ''' <summary>Takes the family and size of the given font; each cell keeps its own style.</summary>
        Public WriteOnly Property Font As Font
            Set(ByVal value As Font)
                SetFonts(Function(f) New Font(value.FontFamily, value.Size, f.Style))
            End Set
        End Property

        Public WriteOnly Property FontSize As Single
            Set(ByVal value As Single)
                SetFonts(Function(f) New Font(f.FontFamily, value, f.Style))
            End Set
        End Property

        Public WriteOnly Property FontBold As Boolean
            Set(ByVal value As Boolean)
                SetStyle(FontStyle.Bold, value)
            End Set
        End Property

        Public WriteOnly Property FontItalic As Boolean
            Set(ByVal value As Boolean)
                SetStyle(FontStyle.Italic, value)
            End Set
        End Property

        Public WriteOnly Property FontUnderline As Boolean
            Set(ByVal value As Boolean)
                SetStyle(FontStyle.Underline, value)
            End Set
        End Property

        ''' <summary>Removes rows FirstRow to the range's last row.</summary>
        Public Sub DeleteByRow()
            m_Grid.DeleteRows(R1, R2)
        End Sub

        ''' <summary>Makes this range the grid's Selection, its first cell the active cell.</summary>
        Public Sub SelectCells()
            m_Grid.SelectRange(Me)
        End Sub

        Friend Function Contains(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2
        End Function

        Private Sub SetStyle(ByVal style As FontStyle, ByVal isOn As Boolean)
            SetFonts(Function(f) New Font(f, If(isOn, f.Style Or style, f.Style And Not style)))
        End Sub

        ''' <summary>Gives each cell the font made from its current one; cells sharing a font share the new one. Rows fit their tallest font.</summary>
        Private Sub SetFonts(ByVal make As Func(Of Font, Font))
            Dim made As New Dictionary(Of Font, Font)
            ForEachCell(Sub(d, r)
                            Dim old As Font = If(d.Font, m_Grid.Font)
                            If Not made.ContainsKey(old) Then made(old) = make(old)
                            d.Font = made(old)
                            r.Height = r.Cells.Max(Function(x) If(x.Font Is Nothing, 0, x.Font.Height + 4))
                        End Sub)
            m_Grid.Relayout()
        End Sub

        Private Sub ForEachCell(ByVal act As Action(Of CellData, Row))
            For r As Integer = Math.Max(R1, 0) To Math.Min(R2, m_Grid.Rows - 1)
                Dim rw As Row = m_Grid.Row(r)
                For c As Integer = Math.Max(C1, 0) To Math.Min(C2, m_Grid.Cols - 1)
                    act(rw.Cells(c), rw)
                Next
            Next
            m_Grid.Redraw()
        End Sub
    End Class

    Public Class Column
        Private ReadOnly m_Grid As Grid
        Private m_Width As Integer = 64
        Private m_Visible As Boolean = True
        Private m_CellType As CellTypeEnum = CellTypeEnum.TextBox

        Friend Sub New(ByVal grid As Grid)
            m_Grid = grid
        End Sub

        Public Property Width As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value
                m_Grid.Relayout()
            End Set
        End Property

        ''' <summary>A hidden column takes no space.</summary>
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                m_Grid.Relayout()
            End Set
        End Property

        ''' <summary>A locked check box cell does not toggle on a click.</summary>
        Public Property Locked As Boolean

        Public Property CellType As CellTypeEnum
            Get
                Return m_CellType
            End Get
            Set(ByVal value As CellTypeEnum)
                m_CellType = value
                m_Grid.Redraw()
            End Set
        End Property
    End Class

    Public Class Row
        Private ReadOnly m_Grid As Grid
        Private m_Visible As Boolean = True
        Friend ReadOnly Cells As New List(Of CellData)
        ''' <summary>At least this tall (0: the grid's default row height).</summary>
        Friend Height As Integer

        Friend Sub New(ByVal grid As Grid, ByVal cols As Integer)
            m_Grid = grid
            For i As Integer = 1 To cols
                Cells.Add(New CellData())
            Next
        End Sub

        ''' <summary>A hidden row takes no space.</summary>
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                m_Grid.Relayout()
            End Set
        End Property
    End Class

End Namespace
