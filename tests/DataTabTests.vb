Imports System.Text
Imports NPOI.HSSF.UserModel

''' <summary>The jobs of the 查看数据 tab, with the page put back into the form, over two MAC tables of the local SQLite file.</summary>
Public Class DataTabTests
    Implements IDisposable

    ''' <summary>
    ''' One LogParsing instance both stores the records in the constructor and lists and drops the
    ''' tables in Dispose.
    ''' </summary>
    Private ReadOnly lp As New LogParsing()
    ''' <summary>
    ''' "00" followed by 7 hex digits of a new GUID gives each test instance its own 9-character
    ''' prefix, so runs that overlap do not share tables.
    ''' </summary>
    Private ReadOnly id As String = "00" & Guid.NewGuid().ToString("N").Substring(0, 7)
    ''' <summary>
    ''' The table names are the prefix plus "a" and "b". J11 expects them to be the first two tables
    ''' listed, in this order.
    ''' </summary>
    Private ReadOnly macs As String() = {id & "a", id & "b"}
    ''' <summary>
    ''' Stays Nothing if ShowForm fails, which is why Dispose closes it with ?.
    ''' </summary>
    Private f As RCU_Logviewer

    ''' <summary>Stores three records for the first MAC and one for the second, shows the form and selects the page.</summary>
    Public Sub New()
        For i = 0 To 1
            Dim info As New LogParsing.fileNameInfoStruct With {.MAC = macs(i), .HotelId = "H1", .RoomId = "R2", .CreateDateTime = "2024", .LogFileName = macs(i) & "_H1_R2.DAT"}
            ' The same three frames are built for both MACs. The last frame's payload is the byte
            ' 1 followed by the ASCII bytes of "hello".
            Dim frames As New List(Of Byte()) From {Frame(1, {1, 0}), Frame(2, {1, 1}, 2), Frame(7, New Byte() {1}.Concat(Encoding.ASCII.GetBytes("hello")).ToArray(), 3)}
            ' The first MAC takes all three frames and the second takes only the first one. That
            ' gives 3 records and 1 record, which J11 checks as 4 and 2 grid rows, header
            ' included.
            For Each rec In lp.File_Data_Parsing_To_List(info, frames.Take(If(i = 0, 3, 1)).ToList())
                ' Each parsed record is stored in the table named after its MAC.
                lp.AddLoadSqlRequestData(macs(i), rec, rec.parsing)
            Next
        Next
        ' If the constructor throws, no test object is returned and nothing else would call
        ' Dispose. So the tables stored above are dropped here before the exception is rethrown.
        Try
            f = ShowForm("")
            ' J1 expects pan_sqldata to start with no parent. It must be added to the tab control
            ' before it can be selected.
            f.toopBtn_Fileloading.TabPages.Add(f.pan_sqldata)
            f.toopBtn_Fileloading.SelectedTab = f.pan_sqldata
            ' Runs the messages queued by the tab change before any test reads the grid.
            Application.DoEvents()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f?.Close()
        ' Intersect leaves out a table that J17 has already deleted, so DeleteTable is only called
        ' for tables that still exist.
        For Each t In lp.Gettablename().Intersect(macs)
            lp.DeleteTable(t)
        Next
    End Sub

    Private ReadOnly Property G As FlexCell.Grid
        Get
            Return f.Grid_tab
        End Get
    End Property

    Private Function Texts(r As Integer) As String()
        ' Reads columns 1 to Cols-1. Column 0 is left out, and Layout reports it as hidden.
        Return Enumerable.Range(1, G.Cols - 1).Select(Function(c) G.Cell(r, c).Text).ToArray()
    End Function

    ''' <summary>
    ''' Gives "row,col" for each data cell with the given back colour. Rows are the outer loop, so
    ''' "1,15" comes before "2,15".
    ''' </summary>
    Private Function Marked(color As Color) As String()
        Return (From r In Enumerable.Range(1, G.Rows - 1) From c In Enumerable.Range(1, G.Cols - 1)
                Where G.Cell(r, c).BackColor = color Select $"{r},{c}").ToArray()
    End Function

    ''' <summary>Where the matching pixels of a cell lie: their mean x as a share of the cell width (NaN: none).</summary>
    Private Function Ink(r As Integer, c As Integer, match As Func(Of Color, Boolean)) As Double
        ' The cell's bounds are in the grid's client coordinates, which match the bitmap drawn
        ' from the whole grid.
        Dim b As Rectangle = G.Cell(r, c).Bounds
        Using bmp As New Bitmap(G.Width, G.Height)
            G.DrawToBitmap(bmp, New Rectangle(0, 0, G.Width, G.Height))
            ' Only pixels at least 3 px inside each cell edge are scanned, which keeps the cell's
            ' edges out of the count.
            Dim xs As List(Of Integer) = (From x In Enumerable.Range(b.Left + 3, b.Width - 6) From y In Enumerable.Range(b.Top + 3, b.Height - 6)
                                          Where match(bmp.GetPixel(x, y)) Select x).ToList()
            ' Example: a cell with Left 100 and Width 80 whose matching pixels average x = 160
            ' gives (160 - 100) / 80 = 0.75. J15 reads a value above 0.7 as right-aligned, 0.35 to
            ' 0.65 as centred and below 0.3 as left-aligned.
            Return If(xs.Count = 0, Double.NaN, (xs.Average() - b.Left) / b.Width)
        End Using
    End Function

    Private Function Dark(p As Color) As Boolean
        ' Blue is ignored, so both black text and the blue text from J15 count as dark. The
        ' LightGreen and Yellow backgrounds do not.
        Return p.R < 128 AndAlso p.G < 128
    End Function

    Private Sub ShowTable(name As String)
        ' First throws if no child of the root node has this text.
        Dim node As TreeNode = f.Tree_View2.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name)
        ' As a click raises it: e.Node is the clicked node, the selection is still on the old one.
        CallPrivate(f, "Tree_View2_NodeMouseClick", f.Tree_View2, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
    End Sub

    ''' <summary>
    ''' Gives each column's width, or "-" for a hidden column, starting from column 0. Example:
    ''' "-,20,..." means column 0 is hidden and column 1 is 20 wide.
    ''' </summary>
    Private Function Layout() As String
        Return String.Join(",", Enumerable.Range(0, G.Cols).Select(Function(c) If(G.Column(c).Visible, CStr(G.Column(c).Width), "-")))
    End Function

    <Fact>
    Public Sub J11_J12_ListTablesAndShowOne()
        Dim names As String() = f.Tree_View2.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
        Assert.Equal("LogService.db", f.Tree_View2.Nodes(0).Text)
        Assert.Equal(macs, names.Take(2))
        ' On opening, the first listed table is the one shown.
        Assert.Equal(macs(0), f.Label6.Text)
        Assert.Equal(4, G.Rows)
        ' Column 15 holds each record's type text, one per frame.
        Assert.Equal({"Launcher信息", "系统信息", "事件处理"}, Enumerable.Range(1, 3).Select(Function(r) G.Cell(r, 15).Text))
        Dim style As String = "-,20,-,-,130,220,-,-,-,25,20,130,40,20,200,80,100,80,80,80,180,180,180,180,180,180"
        Assert.Equal(style, Layout())
        ' The layout is checked again after switching tables, so a new table must keep the same
        ' column setup.
        ShowTable(macs(1))
        Assert.Equal(macs(1), f.Label6.Text)
        Assert.Equal(2, G.Rows)
        ' Where drops the second of columns 1 to 7, which is column 2. The other six must be the
        ' ID, MAC, create time, file name, hotel and room.
        Assert.Equal({"1", macs(1), "2024", macs(1) & "_H1_R2.DAT", "H1", "R2"}, Texts(1).Take(7).Where(Function(t, i) i <> 1))
        Assert.Equal(style, Layout())
    End Sub

    <Fact>
    Public Sub J13_HoverAndArrowKeysPaintRowAndFillDetail()
        ' The colour row 2 has before any hover, used later to check that a painted row is
        ' restored.
        Dim plain As Color = G.Cell(2, 4).BackColor
        Dim hovered = Sub(r As Integer)
                          ' Every data cell of row r must be Yellow.
                          Assert.Equal({Color.Yellow}, Enumerable.Range(1, G.Cols - 1).Select(Function(c) G.Cell(r, c).BackColor).Distinct())
                          ' Grid_RowConfig lists one field per row: its column 2 must hold row r's
                          ' cells in column order.
                          Assert.Equal(Texts(r), Enumerable.Range(1, G.Cols - 1).Select(Function(j) f.Grid_RowConfig.Cell(j, 2).Text))
                      End Sub
        Dim b As Rectangle = G.Cell(2, 4).Bounds
        ' OnMouseMove is protected, so it is called by reflection. The point is 5 px right of and
        ' 3 px below the cell's top-left corner, inside row 2.
        CallPrivate(G, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, b.X + 5, b.Y + 3, 0))
        hovered(2)
        Assert.Equal("系统信息", f.Grid_RowConfig.Cell(15, 2).Text)
        b = G.Cell(3, 4).Bounds
        CallPrivate(G, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, b.X + 5, b.Y + 3, 0))
        hovered(3)
        ' Hovering a new row gives the old one its colour back.
        Assert.Equal(plain, G.Cell(2, 4).BackColor)
        ' The test expects Down after the hover on row 3 to paint row 2, and Up then to paint row
        ' 1. So the arrow keys move from a row of their own, not from the hovered one.
        CallPrivate(G, "OnKeyDown", New KeyEventArgs(Keys.Down))
        hovered(2)
        Assert.Equal(plain, G.Cell(3, 4).BackColor)
        CallPrivate(G, "OnKeyDown", New KeyEventArgs(Keys.Up))
        hovered(1)
        Assert.Equal("Launcher信息", f.Grid_RowConfig.Cell(15, 2).Text)
        ' Down on the last row keeps it.
        For Each r In {2, 3, 3}
            CallPrivate(G, "OnKeyDown", New KeyEventArgs(Keys.Down))
            hovered(r)
        Next
        ' Another table drops the row saved on the old one, so the same row number paints again.
        ShowTable(macs(1))
        ShowTable(macs(0))
        ' b still holds row 3's bounds, so this repeats the move made on the old table view.
        CallPrivate(G, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, b.X + 5, b.Y + 3, 0))
        hovered(3)
    End Sub

    <Fact>
    Public Sub J14_SearchMarksCellsAndClearRemovesMarks()
        Dim search = Sub(text As String)
                         f.txt_find.Text = text
                         f.Button1.PerformClick()
                         ' The test treats the search as done once Button1 is enabled and txt_find
                         ' is writable again.
                         Assert.True(WaitFor(Function() f.Button1.Enabled AndAlso Not f.txt_find.ReadOnly))
                     End Sub
        search("信息")
        ' Only the type texts of rows 1 and 2 contain "信息"; the third record's type does not.
        Assert.Equal({"1,15", "2,15"}, Marked(Color.LightPink))
        f.delete_flag.PerformClick()
        Assert.Empty(Marked(Color.LightPink))
        f.CheckBox1.Checked = True
        search("3")
        ' With CheckBox1 ticked, the marks are LightSalmon instead of LightPink. Example: "3,1" is
        ' the ID "3" of the third record.
        Assert.Equal({"1,10", "2,10", "3,1", "3,9"}, Marked(Color.LightSalmon))
        Assert.Empty(Marked(Color.LightPink))
    End Sub

    <Fact>
    Public Sub J15_FormatToolbarChangesSelectedCells()
        ' Selects rows 1 to 2 and columns 4 to 5. The formatting buttons below act on this
        ' selection.
        G.Range(1, 4, 2, 5).SelectCells()
        f.systemfont.SelectedIndex = 10
        ' The test expects this choice to give font size 14.
        f.Textsize.SelectedIndex = 13
        f.btn_bold.PerformClick()
        f.btn_lean.PerformClick()
        f.ToolStripButton5.PerformClick()
        ' The two opposite corners of the selected range.
        For Each c In {G.Cell(1, 4), G.Cell(2, 5)}
            Assert.Equal({f.systemfont.Text, "14", "True", "True", "True"}, {c.Font.Name, CStr(c.Font.Size), CStr(c.FontBold), CStr(c.FontItalic), CStr(c.FontUnderline)})
        Next
        ' Cells just below and just right of the range keep their style.
        Assert.False(G.Cell(3, 4).FontBold OrElse G.Cell(1, 6).FontBold)
        ' A second click turns bold off again.
        f.btn_bold.PerformClick()
        Assert.False(G.Cell(2, 5).FontBold)
        f.btn_bcolor.ForeColor = Color.LightGreen
        ' PerformButtonClick clicks the split button's own part, not its drop-down. The test
        ' expects the colour set as the button's ForeColor to be applied.
        f.btn_bcolor.PerformButtonClick()
        f.btn_txtcolor.ForeColor = Color.Blue
        f.btn_txtcolor.PerformButtonClick()
        ' Cell (1,6) is outside the range, so it must keep the same back colour as the untouched
        ' cell (3,4).
        Assert.Equal({Color.LightGreen, Color.LightGreen, G.Cell(3, 4).BackColor}, {G.Cell(1, 4).BackColor, G.Cell(2, 5).BackColor, G.Cell(1, 6).BackColor})
        Assert.NotEqual(Color.LightGreen, G.Cell(3, 4).BackColor)
        ' Blue text must be drawn in a selected cell and none in an unselected one.
        Assert.False(Double.IsNaN(Ink(2, 4, Function(p) p.B > 150 AndAlso p.R < 90 AndAlso p.G < 90)))
        Assert.True(Double.IsNaN(Ink(3, 4, Function(p) p.B > 150 AndAlso p.R < 90 AndAlso p.G < 90)))
        f.ToolStripMenuItem6.PerformClick()
        Assert.InRange(Ink(2, 4, AddressOf Dark), 0.7, 1)
        f.ToolStripMenuItem4.PerformClick()
        Assert.InRange(Ink(2, 4, AddressOf Dark), 0.35, 0.65)
        f.ToolStripMenuItem5.PerformClick()
        Assert.InRange(Ink(2, 4, AddressOf Dark), 0, 0.3)
        ' The unselected cell stays centred, so centred is what an untouched cell looks like here.
        Assert.InRange(Ink(3, 4, AddressOf Dark), 0.35, 0.65)
        G.Range(3, 4, 3, 4).SelectCells()
        ' After ToolStripMenuItem5, the split button's own part must apply that last-picked
        ' alignment to the newly selected cell, moving it from centred to the left.
        f.btn_center.PerformButtonClick()
        Assert.InRange(Ink(3, 4, AddressOf Dark), 0, 0.3)
    End Sub

    <Fact>
    Public Sub J16_ExportWritesTheShownTable()
        Dim dir As String = NewFolder()
        ' The test expects the export to land in this folder.
        Settings.FileDir = dir
        AnswerNextDialog(f)
        f.Table_save.PerformClick()
        ' The expected sheet: header row 0 and all data rows, visible columns from 1 on, each row
        ' joined with "|".
        Dim shown As String() = Enumerable.Range(0, G.Rows).Select(Function(r) String.Join("|", Enumerable.Range(1, G.Cols - 1).Where(Function(c) G.Column(c).Visible).Select(Function(c) G.Cell(r, c).Text))).ToArray()
        Assert.StartsWith("ID|createdatetime|logfilename|log_sn|", shown(0))
        ' The file is named after the shown table.
        Using fs As FileStream = File.OpenRead(Path.Combine(dir, macs(0) & ".xls"))
            Dim sheet = New HSSFWorkbook(fs).GetSheet("数据表")
            ' LastRowNum is the index of the last row, so the row count is LastRowNum + 1.
            Assert.Equal(shown, Enumerable.Range(0, sheet.LastRowNum + 1).Select(Function(r) String.Join("|", sheet.GetRow(r).Cells.Select(Function(c) c.StringCellValue))))
        End Using
    End Sub

    <Fact>
    Public Sub J17_DeleteBehindPassword()
        ' Intersect keeps Gettablename's order, so comparing with macs also checks the order.
        Dim tables = Function() lp.Gettablename().Intersect(macs).ToArray()
        Dim listed = Function() f.Tree_View2.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
        ' Both buttons are hidden in the designer (Visible = False), so their handlers are called.
        Dim click = Sub(b As Button, pass As String)
                        AnswerNextDialog(f, pass)
                        ' The handler name is built from the button name, e.g. "btn_delete_Click".
                        CallPrivate(f, b.Name & "_Click", b, EventArgs.Empty)
                    End Sub
        ' A wrong password must delete nothing.
        click(f.btn_delete, "wrong")
        Assert.Equal(macs, tables())
        click(f.btn_delete, "<DELETE_PASSWORD>")
        ' btn_delete removes only the shown table, macs(0), both from the database and from the
        ' tree.
        Assert.Equal({macs(1)}, tables())
        Assert.DoesNotContain(macs(0), listed())
        Assert.Equal("----------", f.Label6.Text)
        ' Only this test's table stays listed, so 删除所有表 leaves the other tests' tables alone.
        For Each n In f.Tree_View2.Nodes(0).Nodes.Cast(Of TreeNode).Where(Function(t) t.Text <> macs(1)).ToList()
            n.Remove()
        Next
        ' delete_all is run with macs(1) shown.
        ShowTable(macs(1))
        click(f.delete_all, "wrong")
        Assert.Equal({macs(1)}, tables())
        click(f.delete_all, "<DELETE_PASSWORD>")
        Assert.Empty(tables())
        Assert.Empty(listed())
        Assert.Equal("----------", f.Label6.Text)
    End Sub
End Class
