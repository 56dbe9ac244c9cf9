' Represents one entry of an outline tree. Each entry links to its parent, to its previous and
' next siblings, and to a Nodes list of children that is created on first use. It caches two
' counts, kept current by passing changes upward: all descendants, and the entries shown under it.
' AbsIndex and FindNode map between an entry and its 1-based pre-order position among all entries.
' The FindNext and FindPrev visible methods step through the entries whose ancestors are all
' expanded. Moves build a copy at the new place through the Nodes insert methods, then remove the
' original.
Option Strict Off
Option Explicit On

Public Class Node
	
	''変数の定義
	Private mstrKey As String
	Private mstrText As String
	Private mstrTag As String
    Private mblnExpanded As Boolean
	''' <summary>
	''' Counts all descendants at every depth, not only direct children. UpdateChildrenCount keeps
	''' it current as entries are added or removed below.
	''' </summary>
	Private mintChildrenCount As Integer
	''' <summary>
	''' Entries shown for this entry and below: 1 for itself, plus the children's visible counts
	''' while expanded, so a collapsed entry holds exactly 1.
	''' </summary>
	Private mintVisibleNodesCount As Integer
	''' <summary>
	''' Depth below the root: 0 for the entry with no parent, and each child is created at its
	''' owner's level plus one.
	''' </summary>
	Private mintLevel As Integer
	''' <summary>
	''' Created on the first read of Nodes, so HasChildren reports whether a list exists, not
	''' whether it holds entries.
	''' </summary>
	Private mobjNodes As Nodes
	Private mobjParent As Node
	Private mobjPrevNode As Node
    Private mobjNextNode As Node
    Public IsDirectory As Boolean = False
	
    '上のノードを探す
	Friend ReadOnly Property AbsIndex() As Integer
		Get
			Dim objNode As Node
			Dim intIndex As Integer
			objNode = Me
			intIndex = 1
			' Each earlier sibling adds itself plus all its descendants, then the parent's own
			' index is added. For example, with the parent at 3 and earlier siblings holding 0 and
			' 2 descendants, the result is 1 + 1 + 3 + 3 = 8. Collapse is ignored, so on the root
			' this matches FindNode.
			Do 
				If objNode.PrevNode Is Nothing Then
					If mobjParent IsNot Nothing Then
						intIndex = intIndex + mobjParent.AbsIndex
					End If
					Exit Do
				Else
					objNode = objNode.PrevNode
					intIndex = intIndex + 1 + objNode.ChildrenCount
				End If
			Loop 
			AbsIndex = intIndex
		End Get
	End Property
	
	Friend Property PrevNode() As Node
		Get
			PrevNode = mobjPrevNode
		End Get
		Set(value As Node)
			mobjPrevNode = Value
		End Set
    End Property
	
	Friend Property NextNode() As Node
		Get
			NextNode = mobjNextNode
		End Get
		Set(value As Node)
			mobjNextNode = Value
		End Set
    End Property
	
	Friend ReadOnly Property Root() As Node
		Get
			If mobjParent Is Nothing Then
				Root = Me
			Else
				Root = mobjParent.Root
			End If
		End Get
	End Property
	
	Friend ReadOnly Property VisibleNodesCount() As Integer
		Get
			VisibleNodesCount = mintVisibleNodesCount
		End Get
	End Property
	
	
	Public Property Parent() As Node
		Get
			Parent = mobjParent
		End Get
		Set(value As Node)
			mobjParent = Value
		End Set
	End Property
	
	Public ReadOnly Property Level() As Integer
		Get
			Level = mintLevel
		End Get
	End Property
	
	Public Property Key() As String
		Get
			Key = mstrKey
		End Get
		Set(value As String)
			mstrKey = Value
		End Set
	End Property
	
	Public Property Text() As String
		Get
			Text = mstrText
		End Get
		Set(value As String)
			mstrText = Value
		End Set
	End Property
	
	Public Property Tag() As String
		Get
			Tag = mstrTag
		End Get
		Set(value As String)
			mstrTag = Value
		End Set
	End Property
	
	Public ReadOnly Property HasChildren() As Boolean
		Get
			If mobjNodes Is Nothing Then
				HasChildren = False
			Else
				HasChildren = True
			End If
		End Get
	End Property
	
	Public ReadOnly Property Nodes() As Nodes
		Get
			If mobjNodes Is Nothing Then
				mobjNodes = New Nodes(Me)
			End If
			Nodes = mobjNodes
		End Get
	End Property
	
	Public ReadOnly Property Expanded() As Boolean
		Get
			Expanded = mblnExpanded
		End Get
	End Property
	
	Public ReadOnly Property Visible() As Boolean
		Get
			Dim i As Integer
			Dim objTmpNode As Node
			If mintLevel = 0 Then
				Visible = True
			Else
				objTmpNode = mobjParent
				' Checks every ancestor up to the root; the root can't be collapsed, so a level 0
				' entry is always visible.
				For i = mintLevel To 1 Step -1
					If Not objTmpNode.Expanded Then
						Visible = False
						Exit Property
					End If
					objTmpNode = objTmpNode.Parent
				Next 
				Visible = True
			End If
		End Get
	End Property
	
	Public ReadOnly Property ChildrenCount() As Integer
		Get
			ChildrenCount = mintChildrenCount
		End Get
	End Property
	
	'ノードをコピーするためのルーチン
    Private Sub CopyNode(ByVal SourceNode As Node, ByVal TargetNode As Node)
		' Rebuilds the source's subtree under the target with fresh keys, walking children along
		' the sibling chain, so a reordered subtree keeps its order. A collapsed target is collapsed
		' before children are added, so its visible count stays 1.
		Dim i As Integer
		Dim strText, strTag As String
		Dim objTmpNode As Node
		Dim objSrcNode As Node
		
		TargetNode.IsDirectory = SourceNode.IsDirectory
		If Not SourceNode.Expanded Then
			TargetNode.Collapse
		End If
		
		If SourceNode.ChildrenCount > 0 Then
			objSrcNode = SourceNode.Nodes.FirstNode
			For i = 1 To SourceNode.Nodes.Count()
				strText = objSrcNode.Text
				strTag = objSrcNode.Tag
				objTmpNode = TargetNode.Nodes.Add(strText, strTag)
				If Not objSrcNode.Expanded Then
					objTmpNode.Collapse
				End If
				CopyNode(objSrcNode, objTmpNode)
				objSrcNode = objSrcNode.NextNode
			Next 
		End If
	End Sub
	
	Friend Sub UpdateChildrenCount(ByVal diff As Integer)
		' Descendant counts rise along every ancestor up to the root, whatever their expanded
		' state.
		mintChildrenCount = mintChildrenCount + diff
		If (Not mobjParent Is Nothing) Then
			mobjParent.UpdateChildrenCount(diff)
		End If
	End Sub
	
	Friend Sub UpdateVisibleNodesCount(ByVal diff As Integer)
		mintVisibleNodesCount = mintVisibleNodesCount + diff
		' Unlike descendant counts, the change stops at the first collapsed parent, since a
		' collapsed entry counts only itself.
		If (Not mobjParent Is Nothing) Then
			If mobjParent.Expanded Then
				mobjParent.UpdateVisibleNodesCount(diff)
			End If
		End If
	End Sub
	
	Friend Function FindNextVisibleNode() As Node
		FindNextVisibleNode = FindNextVisibleNode(False)
    End Function

    ''下のノードを探す
    Friend Function FindNextVisibleNode(ByVal FindNext As Boolean) As Node
		Dim i As Integer
		Dim objNode, objTmpNode As Node
		
		objNode = Nothing
		If mintLevel > 0 Then
			objTmpNode = mobjParent
			' Keeps the highest collapsed ancestor, because a hidden entry is shown through it and
			' the next visible entry comes after that ancestor.
			For i = mintLevel To 1 Step -1
				If Not objTmpNode.Expanded Then
					objNode = objTmpNode
				End If
				objTmpNode = objTmpNode.Parent
			Next 
		End If
		
		If Not objNode Is Nothing Then
			FindNextVisibleNode = objNode.FindNextVisibleNode()
		ElseIf (Not FindNext) AndAlso mblnExpanded AndAlso (mintChildrenCount > 0) Then 
			FindNextVisibleNode = mobjNodes.FirstNode
		ElseIf mobjNextNode Is Nothing Then 
			' A level 1 entry with no next sibling ends the walk, so it never climbs to the root.
			If mobjParent Is Nothing OrElse mintLevel = 1 Then
				FindNextVisibleNode = Nothing
			Else
				FindNextVisibleNode = mobjParent.FindNextVisibleNode(True)
			End If
		Else
			FindNextVisibleNode = mobjNextNode
		End If
	End Function
	
	Friend Function FindLastVisibleChildNode() As Node
		' A visible count of 1 means collapsed or childless, so this entry is the last shown;
		' otherwise the answer is the deepest visible entry under the last child.
		If mintVisibleNodesCount = 1 Then
			FindLastVisibleChildNode = Me
		Else
			FindLastVisibleChildNode = mobjNodes.LastNode.FindLastVisibleChildNode()
		End If
    End Function

    ''上のノードを探す
    Friend Function FindPrevVisibleNode() As Node
		Dim i As Integer
		Dim objNode, objTmpNode As Node
		
		objNode = Nothing
		If mintLevel > 0 Then
			objTmpNode = mobjParent
			For i = mintLevel To 1 Step -1
				If Not objTmpNode.Expanded Then
					objNode = objTmpNode
				End If
				objTmpNode = objTmpNode.Parent
			Next 
		End If
		
		' A hidden entry steps back to its highest collapsed ancestor. Otherwise the previous
		' sibling's deepest visible descendant comes first, and a first child falls back to its
		' parent.
		If Not objNode Is Nothing Then
			FindPrevVisibleNode = objNode
		ElseIf Not mobjPrevNode Is Nothing Then 
			FindPrevVisibleNode = mobjPrevNode.FindLastVisibleChildNode()
		ElseIf mobjParent Is Nothing Then 
			FindPrevVisibleNode = Nothing
		Else
			FindPrevVisibleNode = mobjParent
		End If
    End Function

    'デフォルト コンストラクタ
    Public Sub New()
        MyBase.New()
		mstrKey = ""
		mstrText = ""
		mstrTag = ""
        mintLevel = 0
        ' Entries start expanded with a visible count of 1 for themselves, so added children raise
        ' the count at once.
        mblnExpanded = True
		mintChildrenCount = 0
		mintVisibleNodesCount = 1
		
	End Sub
	
    Public Sub New(ByVal Key As String, ByVal Text As String, ByVal Tag As String, ByVal Level As Integer, ByVal Parent As Node)
        MyBase.New()
        mstrKey = Key
        mstrText = Text
        mstrTag = Tag
        mintLevel = Level
        mobjParent = Parent
        mblnExpanded = True
        mintChildrenCount = 0
        mintVisibleNodesCount = 1
    End Sub

    'ノードを閉じる
    Public Sub Collapse()
		' The root can't be collapsed, and a repeated call does nothing, so counts aren't reduced
		' twice.
		If (mintLevel = 0) OrElse Not mblnExpanded Then
			Exit Sub
		End If
		
		mblnExpanded = False
		' For example, an entry showing 5 passes -4, leaving itself at 1 and taking 4 from each
		' expanded ancestor.
		UpdateVisibleNodesCount((1 - mintVisibleNodesCount))
	End Sub
	
    'ノードを開く
    Public Sub Expand()
		Dim i As Integer
		
		If mblnExpanded Then
			Exit Sub
		End If
		mblnExpanded = True
		
		If (Not mobjNodes Is Nothing) Then
			' Each child's visible count is added back, and a collapsed child adds only 1.
			' Collection order is fine here because only the sum matters.
			For i = 1 To mobjNodes.Count()
				UpdateVisibleNodesCount(mobjNodes.Item(i).VisibleNodesCount)
			Next 
		End If
	End Sub
	
	Public Sub ExpandAll()
		Dim i As Integer
		
		' Expanding this entry first lets each child's later expansion pass its counts up through
		' this entry.
		Call Expand()
		
		If (Not mobjNodes Is Nothing) Then
			For i = 1 To mobjNodes.Count()
				mobjNodes.Item(i).ExpandAll()
			Next 
		End If
	End Sub
	
	Public Sub LevelUp()
		Dim objNewNode As Node
		
		' An entry never moves up to level 1 this way, and a top-level entry has nowhere to go.
		If mobjParent.Level <= 1 Then
			Exit Sub
		End If
		
		' The copy goes right after the parent in the grandparent's list. This object is then
		' removed and its children cleared, so the moved entry is the new object, with a new key,
		' and it isn't returned.
		objNewNode = mobjParent.Parent.Nodes.InsertAfter(mobjParent.Key, mstrText, mstrTag)
		CopyNode(Me, objNewNode)
		mobjParent.Nodes.Remove(mstrKey)
	End Sub
	
	Public Sub LevelDown()
		Dim objNewNode As Node
		
		If mobjPrevNode Is Nothing Then
			Exit Sub
		End If
		
		' The entry becomes the last child of its previous sibling. Copying must come before
		' Remove, because Remove clears this entry's children.
		objNewNode = mobjPrevNode.Nodes.Add(mstrText, mstrTag)
		CopyNode(Me, objNewNode)
		mobjParent.Nodes.Remove(mstrKey)
	End Sub
	
	Public Sub MoveUp()
		Dim objNewNode As Node
		
		If mobjPrevNode Is Nothing Then
			Exit Sub
		End If
		
		' Inserting before the previous sibling and removing the original swaps the two in sibling
		' order; MoveDown mirrors this with the next sibling.
		objNewNode = mobjParent.Nodes.InsertBefore(mobjPrevNode.Key, mstrText, mstrTag)
		CopyNode(Me, objNewNode)
		mobjParent.Nodes.Remove(mstrKey)
	End Sub
	
	Public Sub MoveDown()
		Dim objNewNode As Node
		
		If mobjNextNode Is Nothing Then
			Exit Sub
		End If
		
		objNewNode = mobjParent.Nodes.InsertAfter(mobjNextNode.Key, mstrText, mstrTag)
		CopyNode(Me, objNewNode)
		mobjParent.Nodes.Remove(mstrKey)
	End Sub
	
	Public Function FindNode(ByVal Index As Integer) As Node
		Dim intIndex As Integer
		' Index is 1-based in pre-order over this entry, its descendants and its later siblings,
		' ignoring collapse. For example, with 3 descendants, Index 6 skips them (5 - 3 = 2) and
		' becomes index 2 of the next sibling, its first child. Past the last sibling the result
		' is Nothing.
		If (Index = 1) Then
			FindNode = Me
		Else
			intIndex = Index - 1
			If ChildrenCount >= intIndex Then
				FindNode = Nodes.FirstNode.FindNode(intIndex)
			Else
				intIndex = intIndex - ChildrenCount
				If NextNode Is Nothing Then
					FindNode = Nothing
				Else
					FindNode = NextNode.FindNode(intIndex)
				End If
			End If
		End If
	End Function
End Class
