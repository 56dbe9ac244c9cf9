' Lists the log files of a chosen folder in a checkbox grid drawn as a tree, parses the ticked
' files on a worker thread through LogParsing, and shows the resulting database tables in a second
' grid with hover details, text search and cell formatting. Ticking a file row in Grid_File
' records its row and name in g_RowFileDic. FileDataToSqlRuning copies those names, passes each
' one with the output folder in TextBox1 to Parsefile, and reports progress through
' SetUIProgressBar1 and SetUIProgressBar2; the final progress step clears the dictionary and
' rebuilds the file list. Timer1 drives the clock label, a call to AutoDirToMySQL every seventh
' tick (which acts only while IsAuto is on), and a once-a-day cleanup at 03:00.
' LoadingFileTreeInit must run before any refresh, because the owner-draw handler and FormClosing
' use the icons it loads, and g_fileAnalysisThread must exist before the first scan, because
' AutoDirToMySQL reads its IsAlive without a null check.
Imports System.IO
Imports System.Text.Encoding
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

Imports System.Data.SQLite
Imports System.Threading

Imports FlexCell
Imports RCU_LogAgent_sqllite.LogParsing
Imports RCU_LogAgent_sqllite.AdminLog


Public Class RCU_Logviewer
    ''' <summary>
    ''' Counts timer ticks since the last automatic scan; Timer1_Tick resets it to zero after each
    ''' scan.
    ''' </summary>
    Dim AutoCount As Integer
    ''' <summary>
    ''' Connection string used only by CellMysqlFunction for the daily MySQL cleanup; the table grid
    ''' is filled through LogParsing, which is never given this string.
    ''' </summary>
    Public DbConnString As String = "Server=logdb.example;Port=3307;Database=rculog;Uid=<DB_USER>;Pwd=<DB_PASSWORD>;charset=utf8;"
    Private Sub RCU_Logviewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Clearing Parent takes the panel off the form without disposing it, so it is not
        ' displayed.
        pan_sqldata.Parent = Nothing
        ' The timer drives the clock label, the automatic scan and the 03:00 cleanup, so none of
        ' these run until this call.
        Timer1.Start()
        ' Created but not started, so AutoDirToMySQL can read IsAlive before any scan has run.
        g_fileAnalysisThread = New Thread(AddressOf FileDataToSqlRuning)
        Me.Text = Me.Text + "__" + Application.ProductVersion '用程序集信息中的“版本号”信息作为该窗体的标题内容。
        ' Re-reads the persisted settings so the folder saved by SelectFile_btn_Click or
        ' FormClosing fills the path box.
        My.Settings.Reload()
        DirPath_txt.Text = My.Settings.FileDir
        ' Loads the icons and column layout that Grid_File_OwnerDrawCell and FormClosing rely on;
        ' any refresh before this would draw with null icons.
        LoadingFileTreeInit()
        ' Must exist before any checkbox changes, because Grid_File_CellChange writes into it.
        g_RowFileDic = New Dictionary(Of Integer, String)
        Dim f As New System.Drawing.Text.InstalledFontCollection
        For Each i In f.Families
            systemfont.Items.Add(i.Name)
        Next
        ' Index 9 requires at least ten installed font families.
        systemfont.SelectedIndex = 9

        ' TableColName holds the values 1 to 25, so the size list offers 1 through 25; index 8
        ' selects 9, the same size given to the grid font below.
        Dim SelectSize As Integer() = [Enum].GetValues(GetType(TableColName))
        Dim SizeStr As String() = Array.ConvertAll(SelectSize, New Converter(Of Integer, String)(AddressOf inttostring))
        Textsize.Items.AddRange(SizeStr)
        Textsize.SelectedIndex = 8

        Dim newFamily As String = systemfont.SelectedItem.ToString()  '设定字体
        Dim gridFont As Font = New Font(newFamily, 9)
        Grid_tab.Font = gridFont


        ' Holds at most one entry: the highlighted row of Grid_tab and the back colours it had
        ' before highlighting.
        g_OldRowColor = New Dictionary(Of Integer, Color())
        InitRowConfig()
    End Sub
    ''' <summary>
    ''' Builds the name/value panel that shows the fields of the row under the mouse or keyboard
    ''' cursor in Grid_tab.
    ''' </summary>
    Sub InitRowConfig()
        Grid_RowConfig.Cols = 3
        Grid_RowConfig.Cell(0, 1).Text = "列名"
        Grid_RowConfig.Cell(0, 2).Text = "列值"
        ' 26 rows leave rows 1 to 25 for the 25 members of TableColName, whose values start at 1,
        ' so GetName(i) labels row i; the hover and key handlers write Grid_tab column j into row
        ' j.
        Grid_RowConfig.Rows = 26
        Grid_RowConfig.Column(0).Visible = False
        Grid_RowConfig.Range(1, 1, Grid_RowConfig.Rows - 1, Grid_RowConfig.Cols - 1).Alignment = AlignmentEnum.CenterCenter
        For i = 1 To Grid_RowConfig.Rows - 1
            Grid_RowConfig.Cell(i, 1).Text = System.Enum.GetName(GetType(TableColName), i)
        Next

    End Sub

    ''' <summary>
    ''' Values run 1 to 25 in declaration order; the names label Grid_RowConfig rows and the values
    ''' double as the font size list.
    ''' </summary>
    Public Enum TableColName
        ID = 1
        TimeSpan
        mac
        createdatetime
        logfilename
        logprojectid
        logroomid
        log_valid
        log_sn
        log_len
        log_datetime
        log_timespan
        log_type
        log_content
        type_param_1
        type_param_2
        type_param_3
        type_param_4
        type_param_5
        type_param_6
        type_param_7
        type_param_8
        type_param_9
        type_param_10
        remark
    End Enum
    ''' <summary>
    ''' Converter for Array.ConvertAll in the Load handler.
    ''' </summary>
    Function inttostring(ByVal val As Integer) As String
        Return val.ToString()
    End Function

    ''' <summary>
    ''' Frees the two icons loaded by LoadingFileTreeInit, stops the timer so no tick runs during
    ''' shutdown, and persists the settings.
    ''' </summary>
    Private Sub RCU_Logviewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_FolderIcon.Dispose()
        m_FileIcon.Dispose()
        Timer1.Stop()
        My.Settings.Save()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Label3.Text = Now.ToString("yyyy-MM-dd HH:mm:ss")

        ' With the count starting at 0, ticks raise it to 6 and the seventh tick finds 6 > 5, so
        ' the scan and the 03:00 check run once every seven ticks.
        If (AutoCount > 5) Then  ' 自动扫描检测
            AutoDirToMySQL()
            AutoCount = 0
            Judgmentpoint()
        Else
            AutoCount += 1
        End If

    End Sub
    ''' <summary>
    ''' Calls the DeleteOldRecords stored procedure; a failure is logged and swallowed, and Using
    ''' disposes the executor on both paths.
    ''' </summary>
    Public Sub CellMysqlFunction()
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, DbConnString)
            Try
                db.Open()
                Dim funswitch As String = "CALL `rculog`.`DeleteOldRecords`()"  '优化Mysql 存储过程
                db.ExecuteNonQuery(funswitch)
                db.Close()
            Catch ex As Exception
                ApplicationLog.WriteErrorLog(String.Format("CALL `rculog`.`DeleteOldRecords`  Error, {0}", ex.Message))
                db.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Date of the last cleanup; its default value is never today, so the first 03:00 window after
    ''' start-up always runs.
    ''' </summary>
    Dim g_CleanupDate As Date
    Public Sub Judgmentpoint()
        Dim currentTime As DateTime = DateTime.Now
        ' Fires on the first check within 03:00, once a day, since checks about 1.4 seconds apart
        ' can step over any single second.
        If currentTime.Hour = 3 AndAlso currentTime.Minute = 0 AndAlso g_CleanupDate <> currentTime.Date Then  ' 每天凌晨3点执行的程序
            g_CleanupDate = currentTime.Date
            Console.WriteLine("现在是凌晨3点。")
            ApplicationLog.WriteErrorLog("现在是凌晨3点,开始清理过期文件与数据 （10天）")
            ' Now minus Now-15-days is a span of about 15 days, so files created more than 15 days
            ' ago under the output folder chosen with Button3 are deleted.
            DeleteFilesOlderThan(TextBox1.Text, DateTime.Now - DateTime.Now.AddDays(-15))
            CellMysqlFunction()
        End If
    End Sub
    ''' <summary>
    ''' Deletes by creation time every file at or below path, recursing into each subfolder, and
    ''' leaves the folders themselves in place. Example: with a 15-day span run on the 20th, the
    ''' cutoff is the 5th, so a file created on the 4th goes and one from the 6th stays. The path
    ''' must exist for GetFiles to succeed.
    ''' </summary>
    Sub DeleteFilesOlderThan(path As String, timeSpan As TimeSpan)
        Dim dirInfo As New DirectoryInfo(path)
        Dim cutoffDate As DateTime = DateTime.Now.Subtract(timeSpan)

        For Each fileItem As FileInfo In dirInfo.GetFiles()
            If fileItem.CreationTime < cutoffDate Then
                fileItem.Delete()
                Console.WriteLine("Deleted file: " & fileItem.FullName)
            End If
        Next

        For Each subDirectory As DirectoryInfo In dirInfo.GetDirectories()
            DeleteFilesOlderThan(subDirectory.FullName, timeSpan)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the file list: clears the tree and every data row, adds a root node with a folder
    ''' row at row 1, then one child node and row per file, so grid row r and tree node FindNode(r +
    ''' 1) describe the same entry.
    ''' </summary>
    Private Sub Btn_refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_refresh.Click
        If String.IsNullOrEmpty(DirPath_txt.Text) OrElse Not System.IO.Directory.Exists(DirPath_txt.Text) Then
            Return
        End If
        Grid_File.AutoRedraw = False
        m_Tree.Nodes.Clear()
        ' Deletes rows only when data rows exist below the header.
        If Grid_File.Rows >= 2 Then
            Grid_File.Range(1, 1, Grid_File.Rows - 1, 1).DeleteByRow()
        Else

        End If
        Dim root As Node = m_Tree.Nodes.Add()  ' 增加根节点
        root.IsDirectory = True

        ' GetFileConfig's tab-separated fields fill columns 1 to 5, which is why the code reads
        ' the name from column 2, the date from 3 and the type from 4.
        Grid_File.AddItem(GetFileConfig(DirPath_txt.Text), True)
        LoadingFileTree(DirPath_txt.Text, root, 1)
        Grid_File.AutoRedraw = True
        Grid_File.Refresh()
    End Sub
    ''' <summary>
    ''' Repeats Btn_refresh_Click's rebuild as a parameterless method.
    ''' </summary>
    Private Sub Btn_refresh_Click1()
        If String.IsNullOrEmpty(DirPath_txt.Text) OrElse Not System.IO.Directory.Exists(DirPath_txt.Text) Then
            Return
        End If
        Grid_File.AutoRedraw = False
        m_Tree.Nodes.Clear()
        If Grid_File.Rows >= 2 Then
            Grid_File.Range(1, 1, Grid_File.Rows - 1, 1).DeleteByRow()
        Else

        End If
        Dim root As Node = m_Tree.Nodes.Add()  ' 增加根节点
        root.IsDirectory = True

        Grid_File.AddItem(GetFileConfig(DirPath_txt.Text), True)
        LoadingFileTree(DirPath_txt.Text, root, 1)
        Grid_File.AutoRedraw = True
        Grid_File.Refresh()
    End Sub
    ''' <summary>
    ''' Lets the user pick the input folder, falling back to the saved folder when the box is empty
    ''' or invalid; a cancel leaves everything unchanged, while OK saves the choice and refreshes
    ''' the list.
    ''' </summary>
    Private Sub SelectFile_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFile_btn.Click
        Using dialog As New FolderBrowserDialog
            dialog.Description = "请选择入库文件夹！"
            If String.IsNullOrEmpty(DirPath_txt.Text) Or Not System.IO.Directory.Exists(DirPath_txt.Text) Then
                dialog.SelectedPath = My.Settings.FileDir
            Else
                dialog.SelectedPath = DirPath_txt.Text
            End If
            If dialog.ShowDialog = DialogResult.OK Then
                DirPath_txt.Text = dialog.SelectedPath
            Else
                Return
            End If
        End Using
        My.Settings.FileDir = DirPath_txt.Text
        My.Settings.Save()
        Btn_refresh.PerformClick()
    End Sub
#Region "文件目录树展示"
    ''' <summary>
    ''' Root holder of the node tree that mirrors Grid_File's rows; each refresh clears it and adds
    ''' one top node.
    ''' </summary>
    Private m_Tree As Node = New Node()
    Private m_FolderIcon As Icon
    Private m_FileIcon As Icon

    ''' <summary>
    ''' Loads the folder and file icons from embedded resources and sets up the seven columns:
    ''' column 1 is an editable checkbox, columns 2 to 5 are locked, and owner drawing hands column
    ''' 2 to Grid_File_OwnerDrawCell.
    ''' </summary>
    Public Sub LoadingFileTreeInit()
        Dim iconstream As Stream = Me.GetType.Assembly.GetManifestResourceStream("RCU_LogAgent_sqllite.Folder.ico")
        m_FolderIcon = New Icon(iconstream)
        iconstream = Me.GetType.Assembly.GetManifestResourceStream("RCU_LogAgent_sqllite.File.ico") '获取当前程序集 `在内存运行时图片`
        m_FileIcon = New Icon(iconstream)
        Grid_File.AutoRedraw = False
        Grid_File.ExtendLastCol = True  ' 自动调整列宽
        Grid_File.DrawMode = FlexCell.DrawModeEnum.OwnerDraw
        Grid_File.AllowUserPaste = ClipboardDataEnum.Formatted       ' 允许从外部粘贴到表格 ( 只能粘贴到可编辑的单元格.
        Grid_File.Cols = 7  '定义表中列数。
        Grid_File.Rows = 1
        Grid_File.DisplayRowNumber = True
        Grid_File.Cell(0, 0).Text = "ID"
        Grid_File.Cell(0, 1).Text = "A"
        Grid_File.Cell(0, 2).Text = "名称"
        Grid_File.Cell(0, 3).Text = "修改日期"
        Grid_File.Cell(0, 4).Text = "类型"
        Grid_File.Cell(0, 5).Text = "大小"
        Grid_File.Cell(0, 6).Text = "备注"
        Grid_File.Range(0, 1, 0, 6).Alignment = AlignmentEnum.CenterCenter                                                    '设定部分单元格的对齐 用Range对象。
        Grid_File.Column(0).Width = 20                                                                         '改变列宽。
        Grid_File.Column(1).Width = 20
        Grid_File.Column(2).Width = 350
        Grid_File.Column(3).Width = 120
        Grid_File.Column(4).Width = 50
        Grid_File.Column(5).Width = 50
        Grid_File.Column(1).Locked = False
        Grid_File.Column(2).Locked = True
        Grid_File.Column(3).Locked = True
        Grid_File.Column(4).Locked = True
        Grid_File.Column(5).Locked = True
        Grid_File.Column(1).CellType = CellTypeEnum.CheckBox
        Grid_File.AutoRedraw = True
        Grid_File.Refresh()
    End Sub

#Region "文件目录"
    ''' <summary>
    ''' Adds one child node and one grid row per file directly inside the folder; subfolders are not
    ''' listed, so the tree is always one level under the root.
    ''' </summary>
    Sub LoadingFileTree(ByVal filedirPath As String, ByVal tempNode As Node, ByVal Level As Integer)
        If Not System.IO.Directory.Exists(filedirPath) Then
            Return
        End If
        Dim files = My.Computer.FileSystem.GetFiles(filedirPath)
        For Each newFile As String In files
            tempNode.Nodes.Add()
            Grid_File.AddItem(GetFileConfig(newFile), True)
        Next

    End Sub


#End Region
    ''' <summary>
    ''' Returns False as soon as any file was last written more than 600 seconds before btime, and
    ''' True when all files are newer or the folder holds none; a missing folder returns False.
    ''' Example: btime 12:00 with a file written at 11:45 gives 900 seconds, so the result is False
    ''' and AutoDirToMySQL goes on to scan.
    ''' </summary>
    Function IsNewAnalyzeFile(ByVal filedirPath As String, ByVal btime As Date) As Boolean
        If Not System.IO.Directory.Exists(filedirPath) Then
            Return False
        End If
        Dim files = My.Computer.FileSystem.GetFiles(filedirPath)
        For Each newFile As String In files
            Dim attr = File.GetAttributes(newFile)
            If attr = System.IO.FileAttributes.Directory Then
            Else
                Dim thisfileInfo As FileInfo = New FileInfo(newFile)
                If (btime - thisfileInfo.LastWriteTime).TotalSeconds > 600 Then  '时间一致无入库必要停止扫描
                    Return False
                End If
            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds one tab-separated grid row: checkbox "0", name, last write time, "Directory" or
    ''' "File", and for files the formatted size.
    ''' </summary>
    Function GetFileConfig(ByVal path As String) As String
        Dim Resulstr As String = "0" + vbTab
        Dim FileSize As Double = 0
        Dim attr = File.GetAttributes(path)
        ' Masks the Directory flag so attribute combinations such as a read-only folder are still
        ' recognised.
        If (attr And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then

            Dim thisfileInfo As DirectoryInfo = New DirectoryInfo(path)
            Resulstr = Resulstr + thisfileInfo.Name + vbTab + Format(thisfileInfo.LastWriteTime, "yyyy-MM-dd HH:mm:ss") + vbTab + "Directory"
        Else
            Dim thisfileInfo As FileInfo = New FileInfo(path)
            Resulstr = Resulstr + thisfileInfo.Name + vbTab + Format(thisfileInfo.LastWriteTime, "yyyy-MM-dd HH:mm:ss") + vbTab + "File" + vbTab
            Resulstr = Resulstr + GetfileSize(thisfileInfo.Length)
        End If
        Return Resulstr
    End Function

    ''' <summary>
    ''' Scales by powers of 1024 and formats two decimals: 1536 bytes gives 1.50K and 5,242,880
    ''' gives 5.00M; 1024^5 bytes or more returns the error text.
    ''' </summary>
    Function GetfileSize(ByVal fileSize As Long) As String
        Dim unit As Double = 1024

        If fileSize < unit Then
            Return fileSize.ToString() + "B"
        ElseIf fileSize < Math.Pow(unit, 2) Then
            Return (fileSize / unit).ToString("f2") + "K" ' 继续原来大小格式
        ElseIf fileSize < Math.Pow(unit, 3) Then
            Return (fileSize / Math.Pow(unit, 2)).ToString("f2") + "M"
        ElseIf fileSize < Math.Pow(unit, 4) Then
            Return (fileSize / Math.Pow(unit, 3)).ToString("f2") + "G"
        ElseIf fileSize < Math.Pow(unit, 5) Then
            Return (fileSize / Math.Pow(unit, 4)).ToString("f2") + "T"
        Else
            Return "文件大小获取异常"
        End If

    End Function


#Region "OwnerDrawCell事件"
    Private Sub Grid_File_OwnerDrawCell(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid_File.OwnerDrawCell
        If e.Row < 1 OrElse e.Col <> 2 Then
            Return
        End If

        Dim i As Integer
        Dim j As Integer
        Dim bVisible As Boolean
        Dim nd As Node
        Dim tmpNd As Node


        Dim nLevel As Integer
        Dim nSignWidth As Integer
        Dim nMargin As Integer
        Dim bDrawVertical As Boolean
        Dim bTextOnly As Boolean = True

        nSignWidth = 20
        nMargin = 26
        ' Row r maps to node r + 1, the same offset used by the mouse handlers.
        nd = m_Tree.FindNode(e.Row - 1 + 2)
        If nd Is Nothing Then
            Return
        End If

        nLevel = nd.Level - 1

        Dim p As New Pen(Color.Gray, 1)
        p.DashStyle = Drawing2D.DashStyle.Solid
        ' For each indent column i: deeper-than-parent columns draw a pass-through line only if
        ' that ancestor has a later sibling; the parent column draws the elbow, continued down
        ' when this node has a next sibling; the own column draws a line down to children when
        ' more than one node is visible.
        For i = 0 To nLevel
            If i < nLevel - 1 Then
                bVisible = True
                tmpNd = nd
                ' Climbs nLevel - 1 - i parents to reach the ancestor whose branch occupies column
                ' i.
                For j = i To (nLevel - 2)
                    tmpNd = tmpNd.Parent
                Next j
                If tmpNd.NextNode Is Nothing Then
                    bVisible = False
                End If
                If bVisible Then
                    e.Graphics.DrawLine(p, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Top - 1, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Bottom + 1)
                End If

            ElseIf i = nLevel - 1 Then

                e.Graphics.DrawLine(p, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Top - 1, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Top + e.Bounds.Height / 2)
                If nd.NextNode IsNot Nothing Then
                    e.Graphics.DrawLine(p, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Top + e.Bounds.Height / 2, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Bottom + 1)
                End If

            ElseIf i = nLevel Then
                If nd.VisibleNodesCount > 1 Then
                    bDrawVertical = True
                    e.Graphics.DrawLine(p, e.Bounds.Left + nSignWidth * i + nMargin, CInt(e.Bounds.Top + e.Bounds.Height / 2) + 7, e.Bounds.Left + nSignWidth * i + nMargin, e.Bounds.Bottom + 1)
                End If

            End If

            If nLevel > 0 Then
                e.Graphics.DrawLine(p, e.Bounds.Left + nSignWidth * (nLevel - 1) + nMargin, e.Bounds.Top + e.Bounds.Height / 2, e.Bounds.Left + nSignWidth * (nLevel - 1) + nMargin + 10, e.Bounds.Top + e.Bounds.Height / 2)
            End If
        Next i

        p.Dispose()

        ' The box is drawn at the same offset Grid_File_Click tests, so the two must change
        ' together; collapsed nodes get the extra vertical stroke that turns the minus into a
        ' plus.
        If nd.ChildrenCount > 0 Then
            Dim rc As Rectangle = New Rectangle(e.Bounds.Left + 2 + nLevel * nSignWidth, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
            e.Graphics.FillRectangle(Brushes.White, rc)
            e.Graphics.DrawRectangle(Pens.Black, rc)
            If nd.Expanded Then
                e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
            Else
                e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                e.Graphics.DrawLine(Pens.Black, rc.Left + 4, rc.Top + 2, rc.Left + 4, rc.Bottom - 2)
            End If
        End If
        If nd.IsDirectory Then
            e.Graphics.DrawIcon(m_FolderIcon, New Rectangle(e.Bounds.Left + nLevel * nSignWidth + 18, e.Bounds.Top + (e.Bounds.Height - 16) / 2, 16, 16))
        Else
            e.Graphics.DrawIcon(m_FileIcon, New Rectangle(e.Bounds.Left + nLevel * nSignWidth + 18, e.Bounds.Top + (e.Bounds.Height - 16) / 2, 16, 16))
        End If
        Dim c As Cell = Grid_File.Cell(e.Row, e.Col)
        e.Graphics.DrawString(c.Text, c.Font, Brushes.Black, e.Bounds.Left + nLevel * nSignWidth + 35, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
        c = Nothing
        e.Handled = True
    End Sub

#End Region

#Region "MouseDown 事件"
    ''' <summary>
    ''' On a right-click in column 2 selects the cell and enables only the menu actions that fit the
    ''' node: expand or collapse by state, no remove, move or level change for the level-1 root,
    ''' level-down only with a previous sibling, level-up only below level 2.
    ''' </summary>
    Private Sub Grid_File_MouseDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid_File.MouseDown
        If Grid_File.EditorVisible Then
            Return
        End If
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then '检查单元格是否right 点击
            Return
        End If

        Dim c As FlexCell.Cell = Grid_File.HitTest(e.X, e.Y)
        If c Is Nothing Then
            Return
        End If

        If c.Row < 1 OrElse c.Col <> 2 Then
            Return
        End If
        Grid_File.Range(c.Row, c.Col, c.Row, c.Col).SelectCells()
        Dim nd As Node = m_Tree.FindNode(c.Row - 1 + 2)
        If nd Is Nothing Then
            Return
        End If
        If nd.ChildrenCount > 0 Then
            If nd.Expanded Then
                mnuExpand.Enabled = False
                mnuCollapse.Enabled = True
            Else
                mnuExpand.Enabled = True
                mnuCollapse.Enabled = False
            End If
        Else
            mnuExpand.Enabled = False
            mnuCollapse.Enabled = False
        End If
        If nd.Level = 1 Then
            mnuRemove.Enabled = False
            mnuLevelDown.Enabled = False
        Else
            mnuRemove.Enabled = True
            If nd.PrevNode Is Nothing Then
                mnuLevelDown.Enabled = False
            Else
                mnuLevelDown.Enabled = True
            End If
        End If

        If nd.Level > 2 Then
            mnuLevelUp.Enabled = True
        Else
            mnuLevelUp.Enabled = False
        End If

        If nd.PrevNode Is Nothing Then
            mnuMoveUp.Enabled = False
        Else
            If (nd.Level > 1) Then
                mnuMoveUp.Enabled = True
            Else
                mnuMoveUp.Enabled = False
            End If
        End If

        If nd.NextNode Is Nothing Then
            mnuMoveDown.Enabled = False
        Else
            If nd.Level > 1 Then
                mnuMoveDown.Enabled = True
            Else
                mnuMoveDown.Enabled = False
            End If
        End If
        ContextMenuStrip1.Show(Control.MousePosition.X, Control.MousePosition.Y)


    End Sub

#End Region

    ''' <summary>
    ''' A left click inside the plus/minus box toggles the node and hides or shows the next
    ''' ChildrenCount rows, which relies on children occupying the rows directly under their parent
    ''' as Btn_refresh_Click adds them.
    ''' </summary>
    Private Sub Grid_File_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid_File.Click
        If Grid_File.EditorVisible Then
            Return
        End If

        Dim p As Point = Grid_File.PointToClient(Cursor.Position)
        Dim c As FlexCell.Cell = Grid_File.HitTest(p.X, p.Y)
        If Not c Is Nothing Then  '左键点击去工作表里查--  展开还是收缩目录
            If c.Row >= 1 AndAlso c.Col = 2 Then
                Dim nSignWidth As Integer = 20
                Dim nd As Node = m_Tree.FindNode(c.Row - 1 + 2)
                If Not nd Is Nothing Then
                    ' Same rectangle as the one drawn in Grid_File_OwnerDrawCell, using Level - 1
                    ' as nLevel.
                    Dim rc As New Rectangle(c.Bounds.Left + 2 + (nd.Level - 1) * nSignWidth, c.Bounds.Top + (c.Bounds.Height - 9) / 2, 8, 8)
                    If rc.Contains(p) Then
                        If nd.Expanded Then
                            nd.Collapse()

                            Grid_File.AutoRedraw = False
                            Dim n, j As Integer

                            n = nd.ChildrenCount
                            For j = 1 To n
                                Grid_File.Row(c.Row + j).Visible = False
                            Next j
                            Grid_File.AutoRedraw = True
                            Grid_File.Refresh()
                        Else
                            nd.Expand()
                            Grid_File.AutoRedraw = False
                            Dim n, j As Integer

                            n = nd.ChildrenCount
                            For j = 1 To n
                                ' On expand only rows whose child node reports Visible are shown
                                ' again.
                                If nd.FindNode(j + 1).Visible Then
                                    Grid_File.Row(c.Row + j).Visible = True
                                End If
                            Next j
                            Grid_File.AutoRedraw = True
                            Grid_File.Refresh()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "选中行处理"
    ''' <summary>
    ''' Writes "1" or "0" into the checkbox of every row, including the folder row. When the flag
    ''' was set by the file-untick branch of Grid_File_CellChange, this one call is skipped and the
    ''' flag cleared, so unticking one file clears the folder's tick without unticking all other
    ''' files.
    ''' </summary>
    Sub ALLDirectory(IsAll As Boolean)
        If g_isCheckBox1CheckedChanged = True Then ' 防止死锁
            g_isCheckBox1CheckedChanged = False
            Return
        End If
        Grid_File.AutoRedraw = False
        For i = 1 To Grid_File.Rows - 1
            Grid_File.Cell(i, 1).Text = IIf(IsAll, "1", "0")
        Next
        Grid_File.AutoRedraw = True
        Grid_File.Refresh()
    End Sub
    Dim g_isCheckBox1CheckedChanged As Boolean = False
    ''' <summary>
    ''' Maps a grid row number to the file name in column 2; row numbers go stale after a refresh,
    ''' so callers clear it around each rebuild.
    ''' </summary>
    Dim g_RowFileDic As Dictionary(Of Integer, String)   ' 存放行号与-文件名  resulst 赋值。
    ''选中行处理
    Private Sub Grid_File_CellChange(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid_File.CellChange
        ' Only checkbox changes below the header matter. A folder row tick or untick cascades to
        ' all rows; a file row tick records the file, in automatic mode only when
        ' TimeDriverJudgement finds it older than ten minutes; a file untick drops it and unticks
        ' the folder row.
        If e.Row > 0 AndAlso e.Col = 1 Then
            If Grid_File.Cell(e.Row, 4).Text.Equals("Directory") Then '    activity  判断是: 一级文件夹的变换
                If Grid_File.Cell(e.Row, 1).Text.Equals("1") Then  '状态转换为1
                    ' Clears any flag left by an earlier untick so this tick does reach all rows.
                    g_isCheckBox1CheckedChanged = False
                    ALLDirectory(True)

                Else '状态转变为0
                    ALLDirectory(False)
                End If
            Else ''   activity  判断是，二级文件状态变换。
                If Grid_File.Cell(e.Row, 1).Text.Equals("1") Then  '当二级文件标记——1 时
                    If g_RowFileDic.ContainsKey(e.Row) Then         '字典
                        g_RowFileDic(e.Row) = Grid_File.Cell(e.Row, 2).Text
                    Else
                        If IsAuto Then       '  启动自动化
                            If TimeDriverJudgement(e.Row) Then  '自动化时, 判断时间差在10分钟时选中
                                g_RowFileDic.Add(e.Row, Grid_File.Cell(e.Row, 2).Text)
                            Else
                                ' Reverts the tick so a file still being written is not parsed in
                                ' this batch.
                                Grid_File.Cell(e.Row, 1).Text = "0"
                            End If
                        Else
                            g_RowFileDic.Add(e.Row, Grid_File.Cell(e.Row, 2).Text)
                        End If
                    End If
                Else '  改变状态1-0 时 
                    If g_RowFileDic.ContainsKey(e.Row) Then
                        g_RowFileDic.Remove(e.Row)
                    End If
                    ' Set before the folder row is unticked so the cascade that untick causes
                    ' stops at ALLDirectory.
                    g_isCheckBox1CheckedChanged = True
                    Grid_File.Cell(1, 1).Text = "0"
                End If
            End If

        End If
    End Sub


#End Region


#Region "Mysql 操作"
    ''' <summary>
    ''' Starts a batch only when no analysis thread is running and at least one file is ticked;
    ''' otherwise it just traces.
    ''' </summary>
    Private Sub btn_analysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_analysis.Click
        If IsNothing(g_fileAnalysisThread) OrElse Not g_fileAnalysisThread.IsAlive Then
            Console.WriteLine(g_RowFileDic.Count)
            If (g_RowFileDic.Count > 0) Then
                StartfileAnalysisThread()
            End If
        Else
            Debug.WriteLine("正在同步")
            Trace.WriteLine("正在同步")
        End If

    End Sub

    Dim g_fileAnalysisThread As Thread
    ''' <summary>
    ''' Always starts a fresh Thread, because a .NET thread that has run cannot be started again; a
    ''' running one is left alone.
    ''' </summary>
    Sub StartfileAnalysisThread()
        If IsNothing(g_fileAnalysisThread) Then
            g_fileAnalysisThread = New Thread(AddressOf FileDataToSqlRuning)
        Else
            If g_fileAnalysisThread.IsAlive Then
                Return
            End If
        End If
        Try
            g_fileAnalysisThread = New Thread(AddressOf FileDataToSqlRuning)
            g_fileAnalysisThread.Start()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker thread: parses each ticked file, joined to the input folder path, into
    ''' the output folder in TextBox1, timing each parse and driving both progress bars.
    ''' </summary>
    Sub FileDataToSqlRuning()  '遍历 字典内容
        Dim thisanalysis = New LogParsing()
        ' The batch is the files ticked when it starts, copied on the UI thread that changes the
        ' dictionary, so a tick made during the parse waits for the next batch.
        Dim fileNames As List(Of String) = Me.Invoke(New Func(Of List(Of String))(Function() g_RowFileDic.Values.ToList()))
        ' LogParsing raises Fileschedule during each parse; SetUIProgressBar2 turns those reports
        ' into the per-file bar.
        AddHandler thisanalysis.Fileschedule, AddressOf SetUIProgressBar2
        ' The first call sets the bar maximum to the file count; the loop sets values 0 to count -
        ' 1 and the last call sets value equal to the maximum, which ends the batch. Example: 3
        ' files give maximum 3, values 0, 1, 2, then 3.
        SetUIProgressBar1("", 0, fileNames.Count)
        For i = 0 To (fileNames.Count - 1)
            SetUIProgressBar1(fileNames(i), i, 0) '设置大进度条
            Dim fullFile As String = DirPath_txt.Text + "\" + fileNames(i)
            Dim functiontime As DateTime = DateTime.Now()
            thisanalysis.Parsefile(TextBox1.Text, fullFile)
            Dim diff As TimeSpan = Now - functiontime
            Console.WriteLine(String.Format("文件{0}解析时间：", fileNames(i)) & diff.TotalMilliseconds)
        Next
        SetUIProgressBar1("", fileNames.Count, 0)
    End Sub


    Public Delegate Sub delegate_MatchingInfo_Change(ByVal filename As String, ByVal berval As Integer, ByVal bervalmax As Integer)
    '创建一个委托变量
    Public Sub SetUIProgressBar1(ByVal filename As String, ByVal berval As Integer, Optional ByVal bervalmax As Integer = 0)
        If Me.InvokeRequired Then
            Dim DoProgressBar As New delegate_MatchingInfo_Change(AddressOf SetUIProgressBar1)
            '第一个参数：所在窗体名称、
            '第二个参数：方法中所需要的参数、类型任意 
            Me.Invoke(DoProgressBar, filename, berval, bervalmax)
        Else
            If bervalmax > 0 Then
                PBar_1.Maximum = bervalmax
            End If
            PBar_1.Value = berval
            If Not String.IsNullOrEmpty(filename) Then
                Lab_4.Text = filename
            End If
            If PBar_1.Maximum = berval Then
                g_RowFileDic.Clear()
                Btn_refresh_Click(Nothing, Nothing)
            End If

        End If
    End Sub

    Public Delegate Sub delegate_MatchingInfo(ByVal berval As Integer, ByVal ismax As Boolean)
    '创建一个委托变量
    Public Sub SetUIProgressBar2(ByVal berval As Integer, ByVal ismax As Boolean)
        If Me.InvokeRequired Then
            Dim DoProgressBar As New delegate_MatchingInfo(AddressOf SetUIProgressBar2)
            '第一个参数：所在窗体名称、
            '第二个参数：方法中所需要的参数、类型任意 
            Me.Invoke(DoProgressBar, berval, ismax)
        Else
            If ismax Then
                PBar_2.Value = berval
            Else
                PBar_2.Maximum = berval
                PBar_2.Value = 0
            End If

        End If
    End Sub


    ''' <summary>
    ''' Returning to the file tab refreshes the list only if ticks are pending; opening the table
    ''' tab reloads the table list.
    ''' </summary>
    Private Sub toopBtn_Fileloading_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles toopBtn_Fileloading.Selected

        If toopBtn_Fileloading.SelectedIndex = 0 Then
            If g_RowFileDic.Count > 0 Then
                Btn_refresh.PerformClick()
            End If
        ElseIf toopBtn_Fileloading.SelectedIndex = 1 Then
            GetTablename()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds Tree_View2 with one database node and a child per table name from LogParsing, keeps
    ''' the database node in Tag for the delete handlers, and loads the first table.
    ''' </summary>
    Sub GetTablename()
        Dim thisanalysis As LogParsing = New LogParsing()
        Dim DBnode As New TreeNode("LogService.db")
        Dim Tablen As List(Of String) = thisanalysis.Gettablename()
        Tree_View2.Nodes.Clear()
        Tree_View2.Nodes.Add(DBnode)  '主根节点添加
        Tree_View2.Tag = DBnode
        DBnode.Expand()
        If IsNothing(Tablen) OrElse Tablen.Count = 0 Then
            Return
        End If
        For Each itable In Tablen
            Dim TREENode As New TreeNode(itable)

            DBnode.Nodes.Add(TREENode)
        Next
        If DBnode.Nodes.Count > 0 Then
            Tree_View2.SelectedNode = DBnode.Nodes.Item(0)
            Tree_View2_NodeMouseClick(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Loads the clicked node, e.Node (a click is raised before the selection moves); GetTablename
    ''' calls this with Nothing, and then SelectedNode is read. Only level 1 nodes, the tables under
    ''' the database node, are loaded.
    ''' </summary>
    Private Sub Tree_View2_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles Tree_View2.NodeMouseClick
        Dim CurrentNode As TreeNode = If(e Is Nothing, Tree_View2.SelectedNode, e.Node)
        Dim thisanalysis As LogParsing = New LogParsing()
        If CurrentNode Is Nothing Then
            Return
        End If
        If CurrentNode.Level <> 1 Then
            Return
        End If

        Label6.Text = CurrentNode.Text
        ' A running search paints cells of the grid about to be rebound, so it is aborted and the
        ' search controls re-enabled.
        If Not IsNothing(g_TableLookup) Then
            If g_TableLookup.IsAlive Then
                g_TableLookup.Abort()
                txt_find.ReadOnly = False
                Button1.Enabled = True
            End If
        End If
        ' Forgets the highlighted row, since its row number and colours belong to the old data.
        g_OldRowColor.Clear()

        Dim tabledata As DataTable = thisanalysis.QueryDatabase(CurrentNode.Text)
        Grid_tab.AutoRedraw = False
        Grid_tab.SetDataBinding(tabledata)
        SetGridStyle()
        Grid_tab.AutoRedraw = True
        Grid_tab.Refresh()
    End Sub
    ''' <summary>
    ''' Hides columns 0, 2, 3, 6, 7 and 8, the same data columns the search skips, and sets widths
    ''' up to column 25, so the bound table needs at least 26 columns.
    ''' </summary>
    Public Sub SetGridStyle()
        Grid_tab.Column(0).Visible = False
        Grid_tab.Column(2).Visible = False
        Grid_tab.Column(3).Visible = False
        Grid_tab.Column(6).Visible = False
        Grid_tab.Column(7).Visible = False
        Grid_tab.Column(8).Visible = False
        Grid_tab.Range(1, 1, Grid_tab.Rows - 1, Grid_tab.Cols - 1).Alignment = AlignmentEnum.CenterCenter
        Grid_tab.AllowUserSort = True
        Grid_tab.Column(1).Width = 20
        Grid_tab.Column(4).Width = 130
        Grid_tab.Column(5).Width = 220
        Grid_tab.Column(9).Width = 25
        Grid_tab.Column(10).Width = 20
        Grid_tab.Column(11).Width = 130
        Grid_tab.Column(12).Width = 40
        Grid_tab.Column(13).Width = 20
        Grid_tab.Column(14).Width = 200
        Grid_tab.Column(15).Width = 80
        Grid_tab.Column(16).Width = 100
        Grid_tab.Column(17).Width = 80
        Grid_tab.Column(18).Width = 80
        Grid_tab.Column(19).Width = 80
        Grid_tab.Column(20).Width = 180
        Grid_tab.Column(21).Width = 180
        Grid_tab.Column(22).Width = 180
        Grid_tab.Column(23).Width = 180
        Grid_tab.Column(24).Width = 180
        Grid_tab.Column(25).Width = 180

    End Sub
    ''' <summary>
    ''' After the password prompt, drops the selected table and its tree node; if it was the one on
    ''' display, stops any search and binds the grid to Insqlite_UserTest instead.
    ''' </summary>
    Private Sub btn_delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_delete.Click
        Dim pass As String = InputBox("请输入密码", "密码确认")
        If pass <> "<DELETE_PASSWORD>" Then
            Return
        End If
        Dim CurrentNode As TreeNode = Tree_View2.SelectedNode
        Dim thisanalysis As LogParsing = New LogParsing()
        If CurrentNode Is Nothing Then
            Return
        End If
        If CurrentNode.Level <> 1 Then
            Return
        End If
        thisanalysis.DeleteTable(CurrentNode.Text)
        Dim BaseNode As TreeNode = Tree_View2.Tag
        BaseNode.Nodes.Remove(CurrentNode)
        If Label6.Text.Equals(CurrentNode.Text) Then
            Label6.Text = "----------"
            Grid_tab.AutoRedraw = False
            If Not IsNothing(g_TableLookup) Then
                If g_TableLookup.IsAlive Then
                    g_TableLookup.Abort()
                    txt_find.ReadOnly = False
                    Button1.Enabled = True
                End If
            End If
            g_OldRowColor.Clear()
            Dim tabledata As DataTable = thisanalysis.QueryDatabase("Insqlite_UserTest")
            Grid_tab.AutoRedraw = False
            Grid_tab.SetDataBinding(tabledata)
            SetGridStyle()
            Grid_tab.AutoRedraw = True
            Grid_tab.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Drops every table listed under the database node; the nodes are cleared only after the loop,
    ''' since removing them inside For Each would break the enumeration.
    ''' </summary>
    Private Sub delete_all_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_all.Click
        Dim pass As String = InputBox("请输入密码", "密码确认")
        If pass <> "<DELETE_PASSWORD>" Then
            Return
        End If
        Dim thisanalysis As LogParsing = New LogParsing()
        Dim BaseNode As TreeNode = Tree_View2.Tag
        For Each ChildNode As TreeNode In BaseNode.Nodes
            thisanalysis.DeleteTable(ChildNode.Text)
            If Label6.Text.Equals(ChildNode.Text) Then
                Label6.Text = "----------"
                Grid_tab.AutoRedraw = False
                If Not IsNothing(g_TableLookup) Then
                    If g_TableLookup.IsAlive Then
                        g_TableLookup.Abort()
                        txt_find.ReadOnly = False
                        Button1.Enabled = True
                    End If
                End If
                g_OldRowColor.Clear()
                Dim tabledata As DataTable = thisanalysis.QueryDatabase("Insqlite_UserTest")
                Grid_tab.AutoRedraw = False
                ' Unlike btn_delete_Click, binds only when the fallback table has rows.
                If tabledata.Rows.Count > 0 Then
                    Grid_tab.SetDataBinding(tabledata)
                End If
                SetGridStyle()
                Grid_tab.AutoRedraw = True
                Grid_tab.Refresh()
            End If
        Next
        BaseNode.Nodes.Clear()
    End Sub
    ''' <summary>
    ''' Exports Grid_tab to an .xls file named after the table label in the chosen folder; Finally
    ''' disposes the dialog on every path.
    ''' </summary>
    Private Sub Table_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Table_save.Click
        Dim dialog As New FolderBrowserDialog
        Try
            dialog.Description = "保存到"
            dialog.SelectedPath = My.Settings.FileDir
            If dialog.ShowDialog = DialogResult.OK Then

                Grid_tab.ExportToExcel(dialog.SelectedPath + $"\{Label6.Text}.xls", "数据表", True, False)

            Else
                Return
            End If
        Finally
            dialog.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Applies the chosen family at size 9 to the selected cells only.
    ''' </summary>
    Private Sub systemfont_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles systemfont.TextChanged
        Dim newFamily As String = systemfont.SelectedItem.ToString()  '设定字体
        Dim selectionFont As Font = New Font(newFamily, 9)
        Grid_tab.Selection.Font = selectionFont
    End Sub
    Private Sub Textsize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textsize.TextChanged
        Grid_tab.Selection.FontSize = CInt(Textsize.Text)
    End Sub
    ''' <summary>
    ''' The new state is the opposite of the active cell's, so a mixed selection takes one uniform
    ''' state; for example, a bold active cell makes the whole selection plain.
    ''' </summary>
    Private Sub btn_bold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_bold.Click
        Grid_tab.Selection.FontBold = Not Grid_tab.ActiveCell.FontBold
    End Sub

    Private Sub btn_lean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_lean.Click
        Grid_tab.Selection.FontItalic = Not Grid_tab.ActiveCell.FontItalic
    End Sub
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Grid_tab.Selection.FontUnderline = Not Grid_tab.ActiveCell.FontUnderline
    End Sub
    ''' <summary>
    ''' Reapplies the colour last chosen from the drop-down, stored in the button's ForeColor; a
    ''' selection starting at the header row is left alone.
    ''' </summary>
    Private Sub btn_txtcolor_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_txtcolor.ButtonClick
        If Not IsNothing(Grid_tab.Selection) Then
            If Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.ForeColor = btn_txtcolor.ForeColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opening the drop-down shows the colour dialog, stores the choice on the button for later
    ''' clicks, and applies it at once.
    ''' </summary>
    Private Sub btn_txtcolor_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_txtcolor.DropDownOpening
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            btn_txtcolor.ForeColor = ColorDialog1.Color
            If Not IsNothing(Grid_tab.Selection) AndAlso Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.ForeColor = btn_txtcolor.ForeColor
            End If
        End If
    End Sub
    Private Sub btn_bcolor_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_bcolor.DropDownOpening
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            btn_bcolor.ForeColor = ColorDialog1.Color
            If Not IsNothing(Grid_tab.Selection) AndAlso Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.BackColor = btn_bcolor.ForeColor
            End If
        End If
    End Sub

    Private Sub btn_bcolor_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_bcolor.ButtonClick
        If Not IsNothing(Grid_tab.Selection) Then
            If Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.BackColor = btn_bcolor.ForeColor
            End If

        End If

    End Sub
    ''' <summary>
    ''' Each alignment menu item carries its alignment code in Tag; copying image and Tag to
    ''' btn_center lets a plain click on it reapply the last choice.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click, ToolStripMenuItem5.Click, ToolStripMenuItem4.Click
        Dim TypeSelect As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        btn_center.Image = TypeSelect.Image
        btn_center.Tag = TypeSelect.Tag

        If Not IsNothing(Grid_tab.Selection) Then
            If Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.Alignment = CShort(btn_center.Tag)
            End If

        End If
    End Sub
    Private Sub btn_center_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_center.ButtonClick
        If Not IsNothing(Grid_tab.Selection) Then
            If Grid_tab.Selection.FirstRow <> 0 Then
                Grid_tab.Selection.Alignment = CShort(btn_center.Tag)
            End If
        End If
    End Sub

    Dim g_OldRowColor As Dictionary(Of Integer, Color())
    ''' <summary>
    ''' Restores the highlighted row's colours but keeps the record.
    ''' </summary>
    Private Sub Grid_tab_MouseLeave(sender As Object, e As EventArgs) Handles Grid_tab.MouseLeave
        If g_OldRowColor.Count > 0 Then  ' 恢复原来色彩
            For j = 0 To Grid_tab.Cols - 1
                If g_OldRowColor.Count > 0 Then
                    Grid_tab.Cell(g_OldRowColor.Keys(0), j).BackColor = g_OldRowColor.Values(0)(j)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Highlights the row under the mouse in yellow from column 1 and copies its cells 1 onward
    ''' into Grid_RowConfig. Moving within the same row returns at once; otherwise, for each column,
    ''' the old row's colour is restored before the new row's colour is saved, and the record then
    ''' holds only the new row.
    ''' </summary>
    Private Sub Grid_tab_MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid_tab.MouseMove
        Dim IntervalRow As Integer = Grid_tab.MouseRow
        If IntervalRow < 1 Then
            Return
        End If
        If g_OldRowColor.Count > 0 Then
            If IntervalRow = g_OldRowColor.Keys(0) Then
                Return
            End If
        End If

        Dim newRowcolor As List(Of Color) = New List(Of Color)
        For j = 0 To Grid_tab.Cols - 1     '染色
            If g_OldRowColor.Count > 0 Then
                Grid_tab.Cell(g_OldRowColor.Keys(0), j).BackColor = g_OldRowColor.Values(0)(j)
            End If
            newRowcolor.Add(Grid_tab.Cell(IntervalRow, j).BackColor)
            If j = 0 Then
                Continue For
            End If
            Grid_RowConfig.Cell(j, 2).Text = Grid_tab.Cell(IntervalRow, j).Text
        Next
        g_OldRowColor.Clear()
        g_OldRowColor.Add(IntervalRow, newRowcolor.ToArray)
        Grid_tab.Range(IntervalRow, 1, IntervalRow, Grid_tab.Cols - 1).BackColor = Color.Yellow

    End Sub

    ''' <summary>
    ''' Up and Down highlight the row the active cell is moving to, computed as its current row plus
    ''' or minus one; Up stops at row 1 and Down at the last row, with the same restore-then-save
    ''' steps as the hover handler.
    ''' </summary>
    Private Sub Grid_tab_KeyDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid_tab.KeyDown
        If e.KeyData = Keys.Up Then                       '向上
            Dim IntervalRow As Integer = Grid_tab.ActiveCell.Row - 1
            If IntervalRow < 1 Then
                Return
            End If
            If g_OldRowColor.Count > 0 Then
                If IntervalRow = g_OldRowColor.Keys(0) Then
                    Return
                End If
            End If

            Dim newRowcolor As List(Of Color) = New List(Of Color)
            For j = 0 To Grid_tab.Cols - 1
                If g_OldRowColor.Count > 0 Then
                    Grid_tab.Cell(g_OldRowColor.Keys(0), j).BackColor = g_OldRowColor.Values(0)(j)
                End If
                newRowcolor.Add(Grid_tab.Cell(IntervalRow, j).BackColor)
                If j = 0 Then
                    Continue For
                End If
                Grid_RowConfig.Cell(j, 2).Text = Grid_tab.Cell(IntervalRow, j).Text
            Next
            g_OldRowColor.Clear()
            g_OldRowColor.Add(IntervalRow, newRowcolor.ToArray)
            Grid_tab.Range(IntervalRow, 1, IntervalRow, Grid_tab.Cols - 1).BackColor = Color.Yellow
        ElseIf (e.KeyData = Keys.Down) Then                                                                 '   向下
            Dim IntervalRow As Integer = Grid_tab.ActiveCell.Row + 1
            If IntervalRow > Grid_tab.Rows - 1 Then
                Return
            End If
            If g_OldRowColor.Count > 0 Then
                If IntervalRow = g_OldRowColor.Keys(0) Then
                    Return
                End If
            End If

            Dim newRowcolor As List(Of Color) = New List(Of Color)
            For j = 0 To Grid_tab.Cols - 1
                If g_OldRowColor.Count > 0 Then
                    Grid_tab.Cell(g_OldRowColor.Keys(0), j).BackColor = g_OldRowColor.Values(0)(j)
                End If
                newRowcolor.Add(Grid_tab.Cell(IntervalRow, j).BackColor)
                If j = 0 Then
                    Continue For
                End If
                Grid_RowConfig.Cell(j, 2).Text = Grid_tab.Cell(IntervalRow, j).Text
            Next
            g_OldRowColor.Clear()
            g_OldRowColor.Add(IntervalRow, newRowcolor.ToArray)
            Grid_tab.Range(IntervalRow, 1, IntervalRow, Grid_tab.Cols - 1).BackColor = Color.Yellow
        End If
    End Sub


    ''' <summary>
    ''' Reloads the displayed table by its label, which drops search and hover colours and any
    ''' formatting; it reads the first tree node, so the table tab must have been loaded.
    ''' </summary>
    Private Sub delete_flag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_flag.Click
        Dim DBnode As TreeNode = Tree_View2.Nodes.Item(0)
        If DBnode.Nodes.Count > 0 Then
            Dim thisanalysis As LogParsing = New LogParsing()
            If Not IsNothing(g_TableLookup) Then
                If g_TableLookup.IsAlive Then
                    g_TableLookup.Abort()
                    txt_find.ReadOnly = False
                    Button1.Enabled = True
                End If
            End If
            g_OldRowColor.Clear()
            Dim tabledata As DataTable = thisanalysis.QueryDatabase(Label6.Text)
            Grid_tab.AutoRedraw = False
            Grid_tab.SetDataBinding(tabledata)
            SetGridStyle()
            Grid_tab.AutoRedraw = True
            Grid_tab.Refresh()
        End If

    End Sub
    Public g_TableLookup As Thread
    ''' <summary>
    ''' Locks the search box and button, then starts a search thread unless one is running; in that
    ''' case it returns with the controls locked and the running search unlocks them when it ends.
    ''' </summary>
    Public Sub FuzzyLookup()
        txt_find.ReadOnly = True
        Button1.Enabled = False
        If IsNothing(g_TableLookup) Then    '查找线程未启动
            g_TableLookup = New Thread(AddressOf StartTableLookup)
            g_TableLookup.Start()
        Else
            If g_TableLookup.IsAlive Then
                Return
            End If
            g_TableLookup = New Thread(AddressOf StartTableLookup)
            g_TableLookup.Start()
        End If
    End Sub
    ''' <summary>
    ''' Runs on a worker thread: compares each cell outside the hidden columns with the search text,
    ''' exact match in LightSalmon when CheckBox1 is checked, otherwise substring match in
    ''' LightPink. A final Red call is the end signal that unlocks the controls; an empty search
    ''' sends only that signal.
    ''' </summary>
    Public Sub StartTableLookup()
        Dim functiontime As DateTime = Now
        If String.IsNullOrEmpty(txt_find.Text) Then
            ThreadSetTableCell(Grid_tab, 1, 1, Color.Red)
            Return
        End If

        For Itemrow = 1 To Grid_tab.Rows - 1
            For Itemcol = 1 To Grid_tab.Cols - 1
                If Itemcol = 2 OrElse Itemcol = 3 OrElse Itemcol = 6 OrElse Itemcol = 8 OrElse Itemcol = 7 Then
                    Continue For
                End If
                If IsLookupflag Then
                    If Grid_tab.Cell(Itemrow, Itemcol).Text.Equals(txt_find.Text) Then
                        ThreadSetTableCell(Grid_tab, Itemrow, Itemcol, Color.LightSalmon)
                    End If
                Else
                    If Grid_tab.Cell(Itemrow, Itemcol).Text.Contains(txt_find.Text) Then
                        ThreadSetTableCell(Grid_tab, Itemrow, Itemcol, Color.LightPink)
                    End If
                End If
            Next

        Next
        ThreadSetTableCell(Grid_tab, 1, 1, Color.Red)
        Dim diff As TimeSpan = Now - functiontime
        Console.WriteLine(String.Format("查找耗时：{0}", diff.TotalMilliseconds))
    End Sub


    Public Delegate Sub IsThreadSetTableCell(ByVal Gridtab As Grid, ByVal Inrow As Integer, ByVal Incol As Integer, ByVal thecolor As Color)

    '创建一个委托变量
    Public Sub ThreadSetTableCell(ByVal Gridtab As Grid, ByVal Inrow As Integer, ByVal Incol As Integer, ByVal thecolor As Color)
        If Me.InvokeRequired Then
            Dim DoProgressBar As New IsThreadSetTableCell(AddressOf ThreadSetTableCell)
            '第一个参数：所在窗体名称、
            '第二个参数：方法中所需要的参数、类型任意 
            Me.Invoke(DoProgressBar, Gridtab, Inrow, Incol, thecolor)
        Else
            If thecolor = Color.Red Then
                txt_find.ReadOnly = False
                Button1.Enabled = True
            Else
                Gridtab.Cell(Inrow, Incol).BackColor = thecolor
            End If

        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Forgets the hovered row so a later hover no longer writes its saved colours back onto
        ' that row, where search colours may now be painted.
        g_OldRowColor.Clear()
        FuzzyLookup()

    End Sub
    Dim IsLookupflag As Boolean = False
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        IsLookupflag = CheckBox1.Checked
    End Sub
#End Region

#Region "文件自动化"
    Public AutoTime As DateTime
    Dim IsAuto As Boolean
    ''' <summary>
    ''' Toggles automatic scanning; turning it off aborts the analysis thread if one exists. While
    ''' it is on, the manual path, refresh, count and analyse controls are disabled.
    ''' </summary>
    Private Sub ONOFF_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ONOFF_btn.Click
        IsAuto = Not IsAuto
        If IsAuto Then
            '  启动自动化  判断是否为最新文件，多不分割文件。
            ONOFF_btn.Text = "停止循环扫描"
            ONOFF_btn.ForeColor = Color.Red
        Else
            ONOFF_btn.Text = "开始循环扫描"
            ONOFF_btn.ForeColor = Color.Black
            If Not IsNothing(g_fileAnalysisThread) Then
                g_fileAnalysisThread.Abort()
            End If

        End If
        DirPath_txt.Enabled = Not IsAuto
        SelectFile_btn.Enabled = Not IsAuto
        Btn_refresh.Enabled = Not IsAuto
        Count_txt.Enabled = Not IsAuto
        btn_analysis.Enabled = Not IsAuto
    End Sub
    ''' <summary>
    ''' Parses the row's date from column 3 and returns True only when the file was last written
    ''' more than 600 seconds before AutoTime. Example: AutoTime 12:00:00 and a file at 11:49:00
    ''' give 660 seconds, so the file is taken.
    ''' </summary>
    Function TimeDriverJudgement(ByVal Trow As Integer) As Boolean
        Dim fmtime As DateTime = DateTime.Parse(Grid_File.Cell(Trow, 3).Text)
        Dim s As Double = (Me.AutoTime - fmtime).TotalSeconds

        If s > 600 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs at most one pass: Exit Do or Return always leaves the loop. It needs
    ''' g_fileAnalysisThread to exist, which the Load handler ensures.
    ''' </summary>
    Public Sub AutoDirToMySQL()
        Do While (IsAuto And Not g_fileAnalysisThread.IsAlive)
            AutoTime = Now '  自动获取TFTP 目录  FlexCell
            ' Nothing to do while every file was written in the last ten minutes.
            If IsNewAnalyzeFile(DirPath_txt.Text, AutoTime) Then
                Return
            End If


            Console.WriteLine((Now - AutoTime).TotalSeconds)
            ' Refresh first so the rows exist, then clear row numbers left from the old list, then
            ' tick the folder row; CellChange cascades the tick and TimeDriverJudgement keeps only
            ' files older than ten minutes.
            Btn_refresh_Click(Nothing, Nothing)
            g_RowFileDic.Clear()
            ' The integer 1 becomes the text "1", which is the value Grid_File_CellChange checks
            ' for.
            Grid_File.Cell(1, 1).Text = 1
            btn_analysis_Click(Nothing, Nothing)
            Console.WriteLine((Now - AutoTime).TotalSeconds)
            Exit Do
        Loop

    End Sub
    ''' <summary>
    ''' Picks the output folder that Parsefile receives and the 03:00 cleanup deletes from; a cancel
    ''' leaves TextBox1 unchanged.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Using dialog As New FolderBrowserDialog
            dialog.Description = "请选择文件解析后存放文件夹路径！"
            If String.IsNullOrEmpty(DirPath_txt.Text) Or Not System.IO.Directory.Exists(DirPath_txt.Text) Then
                dialog.SelectedPath = My.Settings.FileDir
            Else
                dialog.SelectedPath = DirPath_txt.Text
            End If
            If dialog.ShowDialog = DialogResult.OK Then
                TextBox1.Text = dialog.SelectedPath
            Else
                Return
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Toggles the clock label between two caption colours on each click.
    ''' </summary>
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        If Label3.BackColor = System.Drawing.SystemColors.ActiveCaption Then
            Me.Label3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Else
            Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
        End If
    End Sub
#End Region
End Class
