Imports System.Reflection
Imports System.Text

''' <summary>The jobs of the main window's 加载文件 tab, driven through the form.</summary>
Public Class FormTests
    Private Shared Function Ticked(f As RCU_Logviewer) As Dictionary(Of Integer, String)
        ' Reads the form's private g_RowFileDic by reflection. J7 shows its keys are the grid rows
        ' of ticked files.
        Return f.GetType().GetField("g_RowFileDic", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    Private Shared Function Col(f As RCU_Logviewer, c As Integer) As String()
        ' Rows from 1 down, so the header row is left out.
        Return Enumerable.Range(1, f.Grid_File.Rows - 1).Select(Function(r) f.Grid_File.Cell(r, c).Text).ToArray()
    End Function

    ''' <summary>A good file (four frame types, one longer than 255 bytes), a bad one, an empty .DAT and a .txt.</summary>
    Friend Shared Function MakeBatch(folder As String, mac As String, minutes As Integer) As String
        Dim good As New List(Of Byte)
        good.AddRange(Frame(1, {1, 0}))
        good.AddRange(Frame(2, {1, 1}, 2))
        good.AddRange(Frame(3, New Byte() {1, 2, 0, &H96, 0, 0}.Concat(WithSum({1, 2, 3, 4, 7, 9, 0})).ToArray(), 3))
        ' The byte 1 followed by 300 "x" characters makes the only frame in the batch longer than
        ' 255 bytes.
        good.AddRange(Frame(7, New Byte() {1}.Concat(Encoding.ASCII.GetBytes(New String("x"c, 300))).ToArray(), 4))
        Dim goodName As String = mac & "_H1_R2_good.DAT"
        ' minutes is passed to WriteOld. J9 writes the batch with 20 and a young file with 5, on
        ' either side of the ten minutes in its name.
        WriteOld(folder, goodName, good.ToArray(), minutes)
        Dim bad As Byte() = Frame(1, {1, 0})
        ' The file is a single valid frame with its last byte set to 0. J8 expects it to go to the
        ' NG folder.
        bad(bad.Length - 1) = 0
        WriteOld(folder, mac & "_H1_R2_bad.DAT", bad, minutes)
        WriteOld(folder, mac & "_H1_R2_empty.DAT", {}, minutes)
        WriteOld(folder, mac & "_H1_R2_note.txt", {1, 2}, minutes)
        Return goodName
    End Function

    <Fact>
    Public Sub J1_WindowOpensWithFolderGridAndClock()
        Dim dir As String = NewFolder()
        Dim f As RCU_Logviewer = ShowForm(dir)
        Assert.Equal("RCU_Logviewer__1.0.0.0", f.Text)
        Assert.Equal(dir, f.DirPath_txt.Text)
        ' Header row of Grid_File, columns 0 to 6.
        Assert.Equal({"ID", "A", "名称", "修改日期", "类型", "大小", "备注"}, Enumerable.Range(0, 7).Select(Function(c) f.Grid_File.Cell(0, c).Text))
        Assert.True(f.systemfont.Items.Count >= 10)
        Assert.Equal("log_content", f.Grid_RowConfig.Cell(14, 1).Text)
        ' The data page is not on the tab control at start; DataTabTests adds it.
        Assert.Null(f.pan_sqldata.Parent)
        Dim clock As String = f.Label3.Text
        ' Waits for the clock label to change to a text starting with today's date.
        Assert.True(WaitFor(Function() f.Label3.Text <> clock AndAlso f.Label3.Text.StartsWith(Now.ToString("yyyy-MM-dd")), 5))
        Dim back As Color = f.Label3.BackColor
        ' Each click of Label3 switches its back colour: the first changes it and the second
        ' restores it.
        CallPrivate(f, "Label3_Click", f.Label3, EventArgs.Empty)
        Assert.NotEqual(back, f.Label3.BackColor)
        CallPrivate(f, "Label3_Click", f.Label3, EventArgs.Empty)
        Assert.Equal(back, f.Label3.BackColor)
        f.Close()
    End Sub

    <Fact>
    Public Sub J2_J3_PickWatchedAndOutputFolders()
        ' A folder named with a leading dot reads as Hidden as well as Directory.
        Dim watched As String = Directory.CreateDirectory(Path.Combine(NewFolder(), ".logs")).FullName
        File.WriteAllText(Path.Combine(watched, "a.DAT"), "x")
        Dim f As RCU_Logviewer = ShowForm("")
        ' Cleared, so the value checked at 692 can only come from the folder pick.
        f.DirPath_txt.Text = ""
        Settings.FileDir = watched
        ' With no text, AnswerNextDialog accepts the next dialog. The test expects the pick to be
        ' the folder in Settings.FileDir.
        AnswerNextDialog(f)
        f.SelectFile_btn.PerformClick()
        Assert.Equal(watched, f.DirPath_txt.Text)
        ' The picked folder must still be in Settings after Reload, which shows the pick was
        ' saved.
        Settings.Reload()
        Assert.Equal(watched, Settings.FileDir)
        ' The hidden dot-named folder is still listed as Directory, with its one file under it.
        Assert.Equal({"Directory", "File"}, Col(f, 4))
        AnswerNextDialog(f)
        f.Button3.PerformClick()
        ' Button3 picks the output folder into TextBox1.
        Assert.Equal(watched, f.TextBox1.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub J4_J5_J6_ListFolderDrawTreeExpandAndMenu()
        Dim dir As String = NewFolder()
        For i = 1 To 3
            ' 1536 bytes / 1024 = 1.5, shown as "1.50K".
            File.WriteAllBytes(Path.Combine(dir, $"f{i}.DAT"), New Byte(1535) {})
        Next
        Dim f As RCU_Logviewer = ShowForm(dir)
        f.Btn_refresh.PerformClick()
        Dim g = f.Grid_File
        ' The header, one folder row and three file rows.
        Assert.Equal(5, g.Rows)
        ' The folder row comes first. The file names are sorted here, so their order in the grid
        ' is not checked.
        Assert.Equal({Path.GetFileName(dir), "f1.DAT", "f2.DAT", "f3.DAT"}, Col(f, 2).Take(1).Concat(Col(f, 2).Skip(1).OrderBy(Function(s) s)))
        Assert.Equal({"Directory", "File", "File", "File"}, Col(f, 4))
        ' The folder row has no size.
        Assert.Equal({"", "1.50K", "1.50K", "1.50K"}, Col(f, 5))
        Assert.Equal(File.GetLastWriteTime(Path.Combine(dir, "f1.DAT")).ToString("yyyy-MM-dd HH:mm:ss"), g.Cell(Array.IndexOf(Col(f, 2), "f1.DAT") + 1, 3).Text)

        ' The owner-drawn name cell: expand box at the left, the name after the icon.
        Dim b As Rectangle = g.Cell(1, 2).Bounds
        Dim bmp As New Bitmap(g.Width, g.Height)
        g.DrawToBitmap(bmp, New Rectangle(0, 0, g.Width, g.Height))
        ' 2 px in from the left and centred for a 9 px box. Example: top 20 and height 21 give 20
        ' + 6 = 26.
        Dim box As New Point(b.Left + 2, CInt(b.Top + (b.Height - 9) / 2))
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(box.X, box.Y).ToArgb())
        ' Looks for a dark pixel 36 to 75 px into the cell, where the name follows the box and the
        ' icon.
        Assert.True(Enumerable.Range(b.Left + 36, 40).Any(Function(x) Enumerable.Range(b.Top, b.Height).Any(Function(y) bmp.GetPixel(x, y).GetBrightness() < 0.4)))

        ' Clicking the expand box hides the file rows and shows them again.
        Cursor.Position = g.PointToScreen(New Point(box.X + 4, box.Y + 4))
        CallPrivate(f, "Grid_File_Click", g, EventArgs.Empty)
        Assert.Equal({False, False, False}, {g.Row(2).Visible, g.Row(3).Visible, g.Row(4).Visible})
        CallPrivate(f, "Grid_File_Click", g, EventArgs.Empty)
        Assert.Equal({True, True, True}, {g.Row(2).Visible, g.Row(3).Visible, g.Row(4).Visible})

        ' Right-click: the menu opens with the items for that row.
        CallPrivate(f, "Grid_File_MouseDown", g, New MouseEventArgs(MouseButtons.Right, 1, b.Left + 50, b.Top + 3, 0))
        Assert.True(f.ContextMenuStrip1.Visible)
        ' On the expanded folder row, only Collapse is enabled.
        Assert.Equal({False, True, False, False, False}, {f.mnuExpand.Enabled, f.mnuCollapse.Enabled, f.mnuRemove.Enabled, f.mnuMoveUp.Enabled, f.mnuMoveDown.Enabled})
        f.ContextMenuStrip1.Close()
        Dim b3 As Rectangle = g.Cell(3, 2).Bounds
        ' Row 3 is the middle of the three files, so Remove and both Move items are enabled and
        ' Level Up is not.
        CallPrivate(f, "Grid_File_MouseDown", g, New MouseEventArgs(MouseButtons.Right, 1, b3.Left + 50, b3.Top + 3, 0))
        Assert.Equal({False, False, True, True, True, False}, {f.mnuExpand.Enabled, f.mnuCollapse.Enabled, f.mnuRemove.Enabled, f.mnuMoveUp.Enabled, f.mnuMoveDown.Enabled, f.mnuLevelUp.Enabled})
        f.ContextMenuStrip1.Close()
        f.Close()
    End Sub

    <Fact>
    Public Sub J7_TickBoxes()
        Dim dir As String = NewFolder()
        For i = 1 To 3
            File.WriteAllText(Path.Combine(dir, $"f{i}.DAT"), "x")
        Next
        Dim f As RCU_Logviewer = ShowForm(dir)
        f.Btn_refresh.PerformClick()
        Dim g = f.Grid_File
        Dim box As Rectangle = g.Cell(2, 1).Bounds
        ' A left press at the centre of row 2's box ticks that file.
        CallPrivate(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, box.Left + box.Width \ 2, box.Top + box.Height \ 2, 0))
        Assert.Equal({"0", "1", "0", "0"}, Col(f, 1))
        Assert.Equal({2}, Ticked(f).Keys)
        ' Ticking the folder row ticks all of its files. The folder row is not a key, so the count
        ' is 3.
        g.Cell(1, 1).Text = "1"
        Assert.Equal({"1", "1", "1", "1"}, Col(f, 1))
        Assert.Equal(3, Ticked(f).Count)
        g.Cell(3, 1).Text = "0"
        ' Unticking one file unticks the folder row, because not all of its files are ticked.
        Assert.Equal({"0", "1", "0", "1"}, Col(f, 1))
        Assert.Equal({2, 4}, Ticked(f).Keys.OrderBy(Function(k) k))
        g.Cell(1, 1).Text = "1"
        g.Cell(1, 1).Text = "0"
        ' Ticking and then unticking the folder row leaves nothing ticked.
        Assert.Equal({"0", "0", "0", "0"}, Col(f, 1))
        f.Close()
    End Sub

    <Fact>
    Public Sub J8_ScanOnceParsesMovesAndStores()
        Dim dir As String = NewFolder(), outDir As String = NewFolder()
        Dim mac As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 7)
        Dim goodName As String = MakeBatch(dir, mac, 2)
        Dim f As RCU_Logviewer = ShowForm(dir)
        f.TextBox1.Text = outDir
        f.Btn_refresh.PerformClick()
        ' Ticking the folder row ticks all four files of the batch.
        f.Grid_File.Cell(1, 1).Text = "1"
        f.btn_analysis.PerformClick()
        ' Once the batch ends, only the header and folder rows are left and nothing is ticked.
        Assert.True(WaitFor(Function() Ticked(f).Count = 0 AndAlso f.Grid_File.Rows = 2))
        Assert.Equal(f.PBar_1.Maximum, f.PBar_1.Value)
        ' All four files have left the watched folder, the .txt and the empty .DAT included.
        Assert.Empty(Directory.GetFiles(dir))
        Assert.True(File.Exists(Path.Combine(outDir, "OK", mac, goodName)))
        Assert.True(File.Exists(Path.Combine(outDir, "NG", mac, mac & "_H1_R2_bad.DAT")))
        Dim rows As DataTable = Nothing
        ' The records reach MySQL later, so the query is repeated until all four rows exist.
        Assert.True(WaitFor(Function()
                                rows = MysqlRows($"select * from TBL_Rcu_Log where logfilename = '{goodName}' order by log_sn")
                                Return rows.Rows.Count = 4
                            End Function))
        ' The type texts in log_sn order, one per frame type 1, 2, 3 and 7.
        Assert.Equal({"Launcher信息", "系统信息", "设备通讯", "事件处理"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("type_param_1").ToString()))
        Assert.Equal({"H1", "R2", "2024-03-05 09:07:02.045", "CS IO场景控制数据", "xxxxx"},
                     {rows.Rows(0)("logprojectid"), rows.Rows(0)("logroomid"), rows.Rows(0)("log_datetime"), rows.Rows(2)("type_param_6"), rows.Rows(3)("type_param_3").ToString().Substring(0, 5)})
        ' The record of the 300-character frame is expected to have log_len "302".
        Assert.Equal("302", rows.Rows(3)("log_len"))
        f.Close()
    End Sub

    <Fact>
    Public Sub J8_FileTickedDuringParseWaitsForNextBatch()
        Dim dir As String = NewFolder(), outDir As String = NewFolder()
        Dim mac As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 7)
        WriteOld(dir, mac & "_H1_R2_a.DAT", Frame(1, {1, 0}), 2)
        WriteOld(dir, mac & "_H1_R2_b.DAT", Frame(1, {1, 0}), 2)
        Dim f As RCU_Logviewer = ShowForm(dir)
        f.TextBox1.Text = outDir
        f.Btn_refresh.PerformClick()
        ' The two files are in rows 2 and 3, so 5 - rowA gives the other one: 5 - 2 = 3 and 5 - 3
        ' = 2.
        Dim rowA As Integer = Array.IndexOf(Col(f, 2), mac & "_H1_R2_a.DAT") + 1
        f.Grid_File.Cell(rowA, 1).Text = "1"
        ' Lab_4's text changes while the batch runs, so file b is ticked mid-batch.
        AddHandler f.Lab_4.TextChanged, Sub() f.Grid_File.Cell(5 - rowA, 1).Text = "1"
        f.btn_analysis.PerformClick()
        Assert.True(WaitFor(Function() Ticked(f).Count = 0 AndAlso f.Grid_File.Rows = 3))
        ' File b is not taken into the running batch; it stays in the folder and no longer counts
        ' as ticked.
        Assert.Equal({mac & "_H1_R2_b.DAT"}, Directory.GetFiles(dir).Select(Function(p) Path.GetFileName(p)))
        f.Close()
    End Sub

    <Fact>
    Public Sub J9_AutoScanTakesOnlyFilesOlderThanTenMinutes()
        Dim dir As String = NewFolder(), outDir As String = NewFolder()
        Dim mac As String = "A" & Guid.NewGuid().ToString("N").Substring(0, 7)
        Dim goodName As String = MakeBatch(dir, mac, 20)
        ' Five minutes old, so younger than the ten-minute limit.
        WriteOld(dir, mac & "_H1_R2_young.DAT", Frame(1, {1, 0}), 5)
        Dim f As RCU_Logviewer = ShowForm(dir)
        f.TextBox1.Text = outDir
        f.ONOFF_btn.PerformClick()
        Assert.Equal("停止循环扫描", f.ONOFF_btn.Text)
        ' The manual buttons stay disabled while the loop runs.
        Assert.False(f.btn_analysis.Enabled OrElse f.Btn_refresh.Enabled OrElse f.SelectFile_btn.Enabled)
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(outDir, "OK", mac, goodName)) AndAlso Ticked(f).Count = 0, 30))
        ' Everything older was taken; only the young file stays.
        Assert.Equal({mac & "_H1_R2_young.DAT"}, Directory.GetFiles(dir).Select(Function(p) Path.GetFileName(p)))
        f.ONOFF_btn.PerformClick()
        ' Stopping the loop enables the buttons again.
        Assert.True(f.btn_analysis.Enabled AndAlso f.Btn_refresh.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub J10_CleanupDeletesOldRecordsAndOldFiles()
        Dim lp As New LogParsing()
        Assert.True(lp.CreateTable("TBL_Rcu_Log"))
        Dim mac As String = "C" & Guid.NewGuid().ToString("N").Substring(0, 7)
        Dim nowSecs As Long = DateTimeOffset.UtcNow.ToUnixTimeSeconds()
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, lp.DbConnString)
            db.Open()
            ' TimeSpan is set age days in the past. Example: 11 × 86400 = 950400 seconds before
            ' now. remark keeps the age so it can be checked.
            For Each age In {11, 9}
                db.ExecuteNonQuery(db.CmdHelper.Insert("TBL_Rcu_Log", New Dictionary(Of String, String) From {{"TimeSpan", CStr(nowSecs - age * 86400)}, {"mac", mac}, {"remark", CStr(age)}}))
            Next
        End Using
        Dim dir As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(dir, "OK", "m"))
        File.WriteAllText(Path.Combine(dir, "OK", "m", "old.DAT"), "x")
        ' Makes old.DAT at least 1.5 s older than cut.
        Threading.Thread.Sleep(1500)
        Dim cut As Date = Now
        File.WriteAllText(Path.Combine(dir, "OK", "m", "new.DAT"), "x")
        Dim f As RCU_Logviewer = ShowForm(dir)
        ' Must delete the 11-day-old record and keep the 9-day-old one.
        f.CellMysqlFunction()
        Assert.Equal({"9"}, MysqlRows($"select remark from TBL_Rcu_Log where mac = '{mac}'").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
        ' The age passed is the time since 0.7 s before cut. So old.DAT, written at least 1.5 s
        ' before cut, is deleted, and new.DAT, written after cut, stays.
        f.DeleteFilesOlderThan(dir, Now - cut.AddMilliseconds(-700))
        Assert.Equal({"new.DAT"}, Directory.GetFiles(Path.Combine(dir, "OK", "m")).Select(Function(p) Path.GetFileName(p)))
        f.Close()
    End Sub
End Class
