' Holds the children of one owner entry in two structures: a Collection keyed for lookup, and a
' FirstNode/LastNode chain through each Node's PrevNode and NextNode that fixes their order. Every
' add, insert, remove and clear updates both structures. It then reports the change to the owner's
' descendant and visible counts, which Node passes upward. Keys are N plus a counter that only
' grows, so a key isn't reused within one list.
Option Strict Off
Option Explicit On

Public Class Nodes


	''' <summary>
	''' Collection position is insertion order, which differs from sibling order once InsertBefore
	''' or InsertAfter has run.
	''' </summary>
	Private mobjNodes As New Collection
	Private mOwner As Node
	Private mobjFirstNode As Node
	Private mobjLastNode As Node
	Private mintKey As Integer
	
	Public ReadOnly Property FirstNode() As Node
		Get
			FirstNode = mobjFirstNode
		End Get
	End Property
	
	Public ReadOnly Property LastNode() As Node
		Get
			LastNode = mobjLastNode
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As Object) As Node
		Get
			Dim objNode As Node
			
			' A String key is looked up by key and a number by collection position; a missing key
			' or position gives Nothing instead of an error.
			On Error GoTo NOTFOUND
			
			objNode = mobjNodes.Item(Key)
			
			Item = objNode
			Exit Property
			
NOTFOUND: 
			
            Item = Nothing
		End Get
	End Property
	
	Public Sub New(ByVal Owner As Node)
		MyBase.New()
		mOwner = Owner
	End Sub
	
    Public Overloads Sub Dispose()
        Dispose(True)
    End Sub

    Public Function Add() As Node
        Return Add("", "")
    End Function

    Public Function Add(ByVal Text As String) As Node
        Return Add(Text, "")
    End Function

    Public Function Add(ByVal Text As String, ByVal Tag As String) As Node
		Dim objNewNode As Node
		
		mintKey = mintKey + 1
		' New children sit one level below the owner and point back to it, so count updates reach
		' the owner's ancestors.
		objNewNode = New Node("N" & mintKey, Text, Tag, mOwner.Level + 1, mOwner)
		If (mobjNodes.Count() = 0) Then
			mobjFirstNode = objNewNode
			mobjLastNode = objNewNode
		Else
			mobjLastNode.NextNode = objNewNode
			objNewNode.PrevNode = mobjLastNode
			mobjLastNode = objNewNode
		End If
		mobjNodes.Add(objNewNode, objNewNode.Key)
		
		mOwner.UpdateChildrenCount(1)
		
		' A collapsed owner stays at a visible count of 1, so a new child adds to it only while
		' the owner is expanded.
		If mOwner.Expanded Then
			mOwner.UpdateVisibleNodesCount(1)
		End If
		
		Add = objNewNode
	End Function
	
	Public Sub Add(ByVal Count As Integer)
		Dim i As Integer
		For i = 1 To Count
			Add()
		Next 
	End Sub
	
	Public Sub Clear()
		Dim i As Integer
		Dim objNode As Node
		
		If (Not mobjNodes Is Nothing) Then
			If mobjNodes.Count() = 0 Then
				Exit Sub
			End If
			
			' Only the direct children are subtracted here; each child's own Clear below subtracts
			' its descendants and passes that up through this owner.
			mOwner.UpdateChildrenCount(-mobjNodes.Count())
			If mOwner.Expanded Then
				mOwner.UpdateVisibleNodesCount(-mobjNodes.Count())
			End If
			
			mobjLastNode = Nothing
			mobjFirstNode = Nothing
            ' Removing from the end keeps the remaining positions valid.
            For i = mobjNodes.Count() To 1 Step -1

                objNode = mobjNodes.Item(i)
				If objNode.HasChildren Then
					objNode.Nodes.Clear()
				End If
				Call mobjNodes.Remove(i)
			Next 

		End If
	End Sub
	
	Public Function Count() As Integer
		Count = mobjNodes.Count()
	End Function
	
    Public Function InsertBefore(ByVal Key As String, ByVal Text As String, ByVal Tag As String) As Node
        Dim objNode As Node
        Dim objPrevNode As Node
        Dim objNewNode As Node
        mintKey = mintKey + 1
        ' Key must name an entry of this list; an unknown key raises the collection's error before
        ' anything is linked.
        objNode = mobjNodes.Item(Key)
        objPrevNode = objNode.PrevNode
        objNewNode = New Node("N" & mintKey, Text, Tag, mOwner.Level + 1, mOwner)
        objNewNode.NextNode = objNode
        objNewNode.PrevNode = objPrevNode
        objNode.PrevNode = objNewNode
        If objPrevNode Is Nothing Then
            mobjFirstNode = objNewNode
        Else
            objPrevNode.NextNode = objNewNode
        End If
        mobjNodes.Add(objNewNode, objNewNode.Key)
        mOwner.UpdateChildrenCount(1)
        If mOwner.Expanded Then
            mOwner.UpdateVisibleNodesCount(1)
        End If
        InsertBefore = objNewNode
    End Function
	
	Public Function InsertAfter(ByVal Key As String, ByVal Text As String, ByVal Tag As String) As Node
		Dim objNode As Node
		Dim objNextNode As Node
		Dim objNewNode As Node

		mintKey = mintKey + 1
		objNode = mobjNodes.Item(Key)
		objNextNode = objNode.NextNode
		objNewNode = New Node("N" & mintKey, Text, Tag, mOwner.Level + 1, mOwner)
		objNewNode.PrevNode = objNode
		objNewNode.NextNode = objNextNode
		objNode.NextNode = objNewNode
		If (objNextNode Is Nothing) Then
			mobjLastNode = objNewNode
		Else
			objNextNode.PrevNode = objNewNode
		End If
		mobjNodes.Add(objNewNode, objNewNode.Key)
		
		mOwner.UpdateChildrenCount(1)
		
		If mOwner.Expanded Then
			mOwner.UpdateVisibleNodesCount(1)
        End If

		InsertAfter = objNewNode
	End Function
	
	Public Sub Remove(ByVal Key As Object)
		Dim objNode As Node
		
		objNode = mobjNodes.Item(Key)
		' A one-entry list becomes empty. Otherwise the neighbours are joined, and FirstNode or
		' LastNode moves when an end entry is removed.
		If (mobjNodes.Count() <= 1) Then
			mobjFirstNode = Nothing
			mobjLastNode = Nothing
		Else
			If objNode.PrevNode Is Nothing Then
				mobjFirstNode = objNode.NextNode
				mobjFirstNode.PrevNode = Nothing
			Else
				objNode.PrevNode.NextNode = objNode.NextNode
			End If
			If objNode.NextNode Is Nothing Then
				mobjLastNode = objNode.PrevNode
				mobjLastNode.NextNode = Nothing
			Else
				objNode.NextNode.PrevNode = objNode.PrevNode
			End If
		End If
		
		' The removed entry's descendants are subtracted by its own Clear, which still reaches
		' this owner through its Parent link, so only 1 is subtracted below.
		If objNode.HasChildren Then
			objNode.Nodes.Clear()
		End If
		Call mobjNodes.Remove(Key)
		
		mOwner.UpdateChildrenCount(-1)
		If mOwner.Expanded Then
			mOwner.UpdateVisibleNodesCount(-1)
		End If
	End Sub
	
	Protected Overloads Overrides Sub Finalize()
		Call Dispose(False)
    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Clear adjusts the owner's counts before the collection is dropped; afterwards the guard
        ' in Clear makes a repeated call do nothing.
        Clear()
        mobjNodes = Nothing
        If disposing Then
            GC.SuppressFinalize(Me)
        End If
    End Sub

End Class
