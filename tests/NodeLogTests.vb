Imports RCU_LogAgent_sqllite.AdminLog

Public Class NodeLogTests
    <Fact>
    Public Sub J23_ApplicationLogWritesDailyFile()
        Dim dir As String = NewFolder()
        ' LogDirPath and LogFilePrefix are shared settings, so they are set before any write and
        ' the file lands in the fresh folder as prefix_yyyyMMdd.Log.
        ApplicationLog.LogDirPath = dir
        ApplicationLog.LogFilePrefix = "Uts"
        ApplicationLog.WriteTraceLog("t1")
        ApplicationLog.WriteWarningLog("w1")
        ApplicationLog.WriteDatabaseLog("d1")
        ApplicationLog.WriteErrorLog(New InvalidOperationException("boom"))
        Dim logFile As String = Path.Combine(dir, $"Uts_{Now:yyyyMMdd}.Log")
        Assert.Equal(logFile, ApplicationLog.LogFilePath)
        Dim lines As String() = File.ReadAllLines(logFile)
        ' Each line starts with a timestamp whose milliseconds follow a colon and a trailing
        ' space, then a level tag padded to eight characters.
        Assert.Matches("^\[\d{4}-\d\d-\d\d \d\d:\d\d:\d\d:\d{3} \]\[Trace   \]t1$", lines(0))
        Assert.EndsWith("[Warning ]w1", lines(1))
        Assert.EndsWith("[Database]d1", lines(2))
        Assert.EndsWith("[Error   ]ErrorMessage:boom", lines(3))
        ' The error entry spans several lines: the message comes first and the exception type is
        ' on a line of its own.
        Assert.Contains(lines, Function(l) l = "ErrorType:System.InvalidOperationException")
    End Sub

    <Fact>
    Public Sub J24_TreeCountsVisibilityMovesAndFindNode()
        Dim root As New Node()
        Dim a As Node = root.Nodes.Add("a")
        Dim b As Node = root.Nodes.Add("b")
        a.Nodes.Add("a1")
        Dim a2 As Node = a.Nodes.Add("a2")
        Assert.Equal(4, root.ChildrenCount)
        ' ChildrenCount counts every descendant but not the root, while VisibleNodesCount includes
        ' the root, giving 4 and 5 here.
        Assert.Equal(5, root.VisibleNodesCount)
        ' FindNode is 1-based in depth-first display order with the root as node 1, and it returns
        ' Nothing past the last node.
        Assert.Equal({"", "a", "a1", "a2", "b"}, Enumerable.Range(1, 5).Select(Function(i) root.FindNode(i).Text))
        Assert.Null(root.FindNode(6))

        a.Collapse()
        Assert.False(a2.Visible)
        ' Collapsing hides a1 and a2 from the visible count, leaving root, a and b, but
        ' ChildrenCount stays 4.
        Assert.Equal(3, root.VisibleNodesCount)
        Assert.Equal(4, root.ChildrenCount)
        a.Expand()
        Assert.True(a2.Visible)
        Assert.Equal(5, root.VisibleNodesCount)

        a2.MoveUp()
        Assert.Equal({"a2", "a1"}, {root.FindNode(3).Text, root.FindNode(4).Text})
        root.FindNode(3).MoveDown()
        Assert.Equal({"a1", "a2"}, {root.FindNode(3).Text, root.FindNode(4).Text})
        a.Nodes.InsertBefore(root.FindNode(3).Key, "a0", "")
        ' After a0 is inserted at position 3, position 5 holds a2, so a3 goes right after it.
        a.Nodes.InsertAfter(root.FindNode(5).Key, "a3", "")
        Assert.Equal({"a0", "a1", "a2", "a3", "b"}, Enumerable.Range(3, 5).Select(Function(i) root.FindNode(i).Text))

        ' LevelDown makes b a child of its previous sibling a, at level 2 and last in display
        ' order, which leaves the root one direct child.
        b.LevelDown()
        Dim movedB As Node = root.FindNode(7)
        Assert.Equal({"b", "2"}, {movedB.Text, movedB.Level.ToString()})
        Assert.Equal(1, root.Nodes.Count())
        ' a1 moves under a0 at level 3 without changing its display position 4, and LevelUp then
        ' restores level 2.
        root.FindNode(4).LevelDown()
        Dim a1 As Node = root.FindNode(4)
        Assert.Equal({"a1", "3"}, {a1.Text, a1.Level.ToString()})
        a1.LevelUp()
        Assert.Equal({"a1", "2"}, {root.FindNode(4).Text, root.FindNode(4).Level.ToString()})

        ' Removing a by key drops its whole subtree, b included, so only the root stays visible.
        root.Nodes.Remove(a.Key)
        Assert.Equal(0, root.ChildrenCount)
        Assert.Equal(1, root.VisibleNodesCount)
        root.Nodes.Add(2)
        root.Nodes.Clear()
        Assert.Equal(0, root.ChildrenCount)
    End Sub

    <Fact>
    Public Sub J24_MovedEntryKeepsChildOrderAndFolderFlag()
        Dim root As New Node()
        Dim a As Node = root.Nodes.Add("a")
        root.Nodes.Add("b")
        a.IsDirectory = True
        a.Nodes.Add("a1")
        a.Nodes.Add("a2").MoveUp()
        a.MoveDown()
        ' a.MoveDown swaps a with b and carries its children along in their swapped order a2, a1.
        Assert.Equal({"b", "a", "a2", "a1"}, Enumerable.Range(2, 4).Select(Function(i) root.FindNode(i).Text))
        Assert.True(root.FindNode(3).IsDirectory)
        ' b is already at level 1, so LevelUp leaves it where it is at that level.
        root.FindNode(2).LevelUp()
        Assert.Equal({"b", "1"}, {root.FindNode(2).Text, root.FindNode(2).Level.ToString()})
    End Sub
End Class
