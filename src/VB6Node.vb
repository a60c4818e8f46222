Imports System.ComponentModel

''' <summary>
''' The Nodes collection of a VB6TreeView: every node of the tree, by its Index (the order it was
''' added in, from 1) or its Key; Add places a node relative to another one.
''' </summary>
<VB6Object("MSComctlLib.Nodes", DefaultMember:="Item")>
Public Class VB6Nodes
    Inherits VB6ControlItemCollectionBase(Of VB6TreeView, VB6Node, TreeNodeCollection, TreeNode)

    ''' <summary>
    ''' Runs before the tree is touched, so if it raises, no TreeNode has been placed and no wrapper
    ''' has been listed.
    ''' </summary>
    Friend Sub New(ByVal control As VB6TreeView)
        MyBase.New(control, Nothing, 1)
    End Sub

    ''' <summary>
    ''' Adds a node: without a relative at the end of the top level (or its start for tvwFirst);
    ''' with one, as its first or last sibling, right after or before it, or as its last child.
    ''' The relative may be a node, an Index or a Key.
    ''' </summary>
    Public Function Add(Optional ByVal relative As Object = Nothing, Optional ByVal relationship As MSComctlLib.TreeRelationshipConstants = MSComctlLib.TreeRelationshipConstants.tvwNext, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing, Optional ByVal image As Object = Nothing, Optional ByVal selectedImage As Object = Nothing) As VB6Node
        OnAddItem(-1, key)
        Dim relativeNode As VB6Node = Nothing
        ' A relative that is Nothing or Missing (an argument left out of a late-bound call) means
        ' there is no relative; a VB6Node is used as it is, and any other value is looked up by
        ' FindItem as an Index or a Key.
        If relative IsNot Nothing AndAlso Not TypeOf relative Is System.Reflection.Missing Then
            relativeNode = If(TryCast(relative, VB6Node), FindItem(relative, True))
        End If

        Dim treeNode As New TreeNode()
        ' With no relative, tvwFirst inserts at position 0 of the top level, and every other
        ' relationship, tvwChild included, appends to the top level.
        If relativeNode Is Nothing Then
            If relationship = MSComctlLib.TreeRelationshipConstants.tvwFirst Then
                ParentControl.Nodes_.Insert(0, treeNode)
            Else
                ParentControl.Nodes_.Add(treeNode)
            End If
        Else
            Dim target As TreeNode = relativeNode.Object
            ' The target's siblings are its parent's Nodes, or the tree's top-level collection
            ' when the target has no parent.
            Dim siblings As TreeNodeCollection = If(target.Parent Is Nothing, ParentControl.Nodes_, target.Parent.Nodes)
            Select Case relationship
                Case MSComctlLib.TreeRelationshipConstants.tvwChild : target.Nodes.Add(treeNode)
                Case MSComctlLib.TreeRelationshipConstants.tvwFirst : siblings.Insert(0, treeNode)
                Case MSComctlLib.TreeRelationshipConstants.tvwLast : siblings.Add(treeNode)
                ' TreeNode.Index is the target's position among its siblings; with the target at
                ' position 2, tvwPrevious inserts at 2 and pushes the target to 3, while tvwNext
                ' inserts at 3.
                Case MSComctlLib.TreeRelationshipConstants.tvwPrevious : siblings.Insert(target.Index, treeNode)
                Case MSComctlLib.TreeRelationshipConstants.tvwNext : siblings.Insert(target.Index + 1, treeNode)
                ' The new TreeNode was never put into a collection, so a bad relationship leaves
                ' the tree and the lists as they were.
                Case Else : Err.Raise(35603, , "Invalid relationship")
            End Select
        End If

        ' ItemList keeps the wrappers in the order they were added, which Index reads. ItemTable
        ' maps each TreeNode back to its wrapper, which the navigation properties need through
        ' FindVB6Item.
        Dim node As New VB6Node(treeNode, Me)
        ItemList.Add(node)
        ItemTable.Add(treeNode, node)
        ' Text and Key are set only when they are passed. The Key setter goes through
        ' ChangeItemKey.
        If text IsNot Nothing Then node.Text = text
        If key IsNot Nothing Then node.Key = key
        ' ConvertImageListIndex turns 0, Missing and "" into Nothing (no image). Image has to be
        ' set before SelectedImage, because a SelectedImage of Nothing falls back to the image
        ' stored here.
        node.Image = VB6Utils.ConvertImageListIndex(image, True)
        node.SelectedImage = VB6Utils.ConvertImageListIndex(selectedImage, True)
        Return node
    End Function

    Public Overrides Sub Clear()
        ' The WinForms nodes are cleared first, then the base collection's own lists.
        ParentControl.Nodes_.Clear()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' Removes a node and all the nodes under it.
    ''' </summary>
    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        Dim node As VB6Node = FindItem(indexOrKey, True)
        ' The children are copied to a list because each recursive Remove changes this Nodes
        ' collection. Each child's Index is looked up again at that moment, since earlier removals
        ' shift the indexes. The removal goes depth first, so the wrappers of all descendants
        ' leave the collection.
        For Each child As TreeNode In node.Object.Nodes.Cast(Of TreeNode)().ToList()
            Remove(FindVB6Item(child).Index)
        Next
        ' The TreeNode is detached from the tree before its wrapper is dropped by its current
        ' Index.
        node.Object.Remove()
        MyBase.Remove(node.Index)
    End Sub

End Class

''' <summary>
''' A node of a VB6TreeView, wrapping a WinForms TreeNode. Image, SelectedImage and
''' ExpandedImage are positions (from 1) or keys of the tree's ImageList.
''' </summary>
<VB6Object("MSComctlLib.Node", DefaultMember:="Text")>
Public Class VB6Node
    Inherits VB6ControlItemBase(Of VB6Nodes, TreeNode)

    ''' <summary>
    ''' Key reads "" until a key is set.
    ''' </summary>
    Private m_Key As String = ""
    ''' <summary>
    ''' The image values are stored exactly as they were given, a position or a key, so the getters
    ''' return what was set and not the WinForms index.
    ''' </summary>
    Private m_Image As Object
    Private m_SelectedImage As Object
    Private m_ExpandedImage As Object

    Friend Sub New(ByVal node As TreeNode, ByVal collection As VB6Nodes)
        MyBase.New(node, collection)
    End Sub

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            ' The stored key is whatever ChangeItemKey returns, not necessarily the value passed
            ' in.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            ' The index is computed on each read, so it shifts when nodes added earlier are
            ' removed.
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property Text As String
        Get
            Return [Object].Text
        End Get
        Set(ByVal value As String)
            [Object].Text = value
        End Set
    End Property

    Public Property Tag As Object

    ''' <summary>
    ''' A string is an ImageList key. A number is a position from 1, turned into a zero-based index,
    ''' so 3 becomes ImageIndex 2. Nothing becomes -1.
    ''' </summary>
    Private Shared Sub SetImage(ByVal value As Object, ByVal setKey As Action(Of String), ByVal setIndex As Action(Of Integer))
        If TypeOf value Is String Then
            setKey(CStr(value))
        Else
            setIndex(If(value Is Nothing, -1, CInt(value) - 1))
        End If
    End Sub

    Public Property Image As Object
        Get
            Return m_Image
        End Get
        Set(ByVal value As Object)
            m_Image = value
            SetImage(value, Sub(k) [Object].ImageKey = k, Sub(i) [Object].ImageIndex = i)
        End Set
    End Property

    Public Property SelectedImage As Object
        Get
            Return m_SelectedImage
        End Get
        Set(ByVal value As Object)
            m_SelectedImage = value
            ' Without a selected image of its own the node keeps its image when selected.
            SetImage(If(value, m_Image), Sub(k) [Object].SelectedImageKey = k, Sub(i) [Object].SelectedImageIndex = i)
        End Set
    End Property

    ''' <summary>
    ''' The image shown instead of Image while the node is expanded.
    ''' </summary>
    Public Property ExpandedImage As Object
        Get
            Return m_ExpandedImage
        End Get
        Set(ByVal value As Object)
            m_ExpandedImage = value
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return [Object].BackColor
        End Get
        Set(ByVal value As Color)
            [Object].BackColor = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return [Object].ForeColor
        End Get
        Set(ByVal value As Color)
            [Object].ForeColor = value
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            ' Bold reads False while the node has no font of its own, even if the tree's font is
            ' bold.
            Return [Object].NodeFont IsNot Nothing AndAlso [Object].NodeFont.Bold
        End Get
        Set(ByVal value As Boolean)
            ' The new font starts from the node's own font, or the tree's font when it has none.
            ' It keeps the family and size and turns only the Bold bit on or off.
            Dim baseFont As Font = If([Object].NodeFont, Collection.ParentControl.Font)
            [Object].NodeFont = New Font(baseFont, If(value, baseFont.Style Or FontStyle.Bold, baseFont.Style And Not FontStyle.Bold))
        End Set
    End Property

    Public Property Checked As Boolean
        Get
            Return [Object].Checked
        End Get
        Set(ByVal value As Boolean)
            [Object].Checked = value
        End Set
    End Property

    Public Property Expanded As Boolean
        Get
            Return [Object].IsExpanded
        End Get
        Set(ByVal value As Boolean)
            If value Then
                [Object].Expand()
            Else
                [Object].Collapse()
            End If
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return [Object].IsSelected
        End Get
        Set(ByVal value As Boolean)
            ' Setting False does nothing. True makes this node the tree's selected node.
            If value Then [Object].TreeView.SelectedNode = [Object]
        End Set
    End Property

    ''' <summary>
    ''' The node this one hangs under, or Nothing at the top level; setting it moves the node
    ''' there as its last child.
    ''' </summary>
    <Browsable(False)>
    Public Property Parent As VB6Node
        Get
            Return Collection.FindVB6Item([Object].Parent)
        End Get
        Set(ByVal value As VB6Node)
            ' The TreeNode has to leave its current collection before it is added to another. The
            ' wrapper's Index is unchanged because ItemList order is not touched.
            [Object].Remove()
            If value Is Nothing Then
                Collection.ParentControl.Nodes_.Add([Object])
            Else
                value.Object.Nodes.Add([Object])
            End If
        End Set
    End Property

    Public ReadOnly Property Children As Integer
        Get
            Return [Object].Nodes.Count
        End Get
    End Property

    Public ReadOnly Property Child As VB6Node
        Get
            ' FindVB6Item maps the WinForms node back to its wrapper. FirstNode, NextNode and
            ' PrevNode are Nothing when there is no such node.
            Return Collection.FindVB6Item([Object].FirstNode)
        End Get
    End Property

    Public ReadOnly Property [Next] As VB6Node
        Get
            Return Collection.FindVB6Item([Object].NextNode)
        End Get
    End Property

    Public ReadOnly Property Previous As VB6Node
        Get
            Return Collection.FindVB6Item([Object].PrevNode)
        End Get
    End Property

    Public ReadOnly Property Root As VB6Node
        Get
            Dim node As TreeNode = [Object]
            ' Climbs the parents to the top-level ancestor. A top-level node returns itself.
            Do While node.Parent IsNot Nothing
                node = node.Parent
            Loop
            Return Collection.FindVB6Item(node)
        End Get
    End Property

    Public ReadOnly Property FullPath As String
        Get
            Return [Object].FullPath
        End Get
    End Property

    Public Function EnsureVisible() As Boolean
        ' Returns True whatever EnsureVisible did.
        [Object].EnsureVisible()
        Return True
    End Function

End Class
