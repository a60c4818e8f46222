''' <summary>
''' The base of the item collections of the common controls (Buttons, Panels, Tabs,
''' ListItems ...): it keeps a VB6 wrapper for each item of the control's .NET collection, finds
''' them by position from BaseIndex or by key, and raises the VB6 errors: 35600 for an index out
''' of bounds, 35601 for an unknown key, 35602 for a key already in use.
''' </summary>
Public MustInherit Class VB6ControlItemCollectionBase(Of TControl, TItem As VB6ControlItemBase, TCollection, TNetItem)
    Implements IEnumerable(Of TItem)

    Private ReadOnly m_ParentControl As TControl
    Private ReadOnly m_Collection As TCollection
    Protected ReadOnly BaseIndex As Integer
    ''' <summary>
    ''' The wrappers, in the order they were added.
    ''' </summary>
    Protected ReadOnly ItemList As New List(Of TItem)
    ''' <summary>
    ''' The wrapper of each .NET item.
    ''' </summary>
    Protected ReadOnly ItemTable As New Dictionary(Of TNetItem, TItem)
    ''' <summary>
    ''' The wrappers by key, whatever its case.
    ''' </summary>
    Protected ReadOnly ItemDict As New StringDictionary(Of TItem)

    Protected Sub New(ByVal control As TControl, ByVal collection As TCollection, ByVal baseIndex As Integer)
        m_ParentControl = control
        m_Collection = collection
        Me.BaseIndex = baseIndex
    End Sub

    Friend ReadOnly Property ParentControl As TControl
        Get
            Return m_ParentControl
        End Get
    End Property

    ''' <summary>
    ''' The control's own collection of .NET items.
    ''' </summary>
    Protected ReadOnly Property Collection As TCollection
        Get
            Return m_Collection
        End Get
    End Property

    ''' <summary>
    ''' The wrappers in the order of the control's collection; items of it that have no wrapper,
    ''' such as a list item's own text among its sub-items, are passed over.
    ''' </summary>
    Private Function OrderedItems() As List(Of TItem)
        If m_Collection Is Nothing Then Return New List(Of TItem)(ItemList)
        Dim result As New List(Of TItem)
        For Each netItem As Object In CType(CObj(m_Collection), IEnumerable)
            Dim item As TItem = Nothing
            If TypeOf netItem Is TNetItem AndAlso ItemTable.TryGetValue(CType(netItem, TNetItem), item) Then result.Add(item)
        Next
        Return result
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return ItemList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal indexOrKey As Object) As TItem
        Get
            Return FindItem(indexOrKey, True)
        End Get
    End Property

    ''' <summary>
    ''' An item by its position (from BaseIndex) or its key; Nothing, or the VB6 error when
    ''' raiseError is set, where there is none.
    ''' </summary>
    Protected Function FindItem(ByVal indexOrKey As Object, ByVal raiseError As Boolean) As TItem
        Dim item As TItem = Nothing
        If TypeOf indexOrKey Is String Then
            If ItemDict.TryGetValue(CStr(indexOrKey), item) Then Return item
            If raiseError Then Err.Raise(35601, , "Element not found")
            Return Nothing
        End If
        Dim items As List(Of TItem) = OrderedItems()
        Dim position As Integer = CInt(indexOrKey) - BaseIndex
        If position >= 0 AndAlso position < items.Count Then Return items(position)
        If raiseError Then Err.Raise(35600, , "Index out of bounds")
        Return Nothing
    End Function

    ''' <summary>
    ''' The wrapper of a .NET item, or Nothing.
    ''' </summary>
    Friend Function FindVB6Item(ByVal netItem As TNetItem) As TItem
        Dim item As TItem = Nothing
        If netItem IsNot Nothing Then ItemTable.TryGetValue(netItem, item)
        Return item
    End Function

    ''' <summary>
    ''' An item's position from BaseIndex; BaseIndex - 1 while it isn't in the collection yet.
    ''' </summary>
    Friend Function GetItemIndex(ByVal item As TItem) As Short
        Return CShort(OrderedItems().IndexOf(item) + BaseIndex)
    End Function

    ''' <summary>
    ''' Moves an item to a new key and returns it; a key another item has raises error 35602.
    ''' </summary>
    Friend Function ChangeItemKey(ByVal item As TItem, ByVal newKey As String) As String
        Dim other As TItem = Nothing
        If Not String.IsNullOrEmpty(newKey) AndAlso ItemDict.TryGetValue(newKey, other) AndAlso other IsNot item Then Err.Raise(35602, , "Key is not unique in collection")
        If Not String.IsNullOrEmpty(item.Key) AndAlso ItemDict.TryGetValue(item.Key, other) AndAlso other Is item Then ItemDict.Remove(item.Key)
        If Not String.IsNullOrEmpty(newKey) Then ItemDict(newKey) = item
        Return If(newKey, "")
    End Function

    ''' <summary>
    ''' Checks a new item's key before anything is added: a key in use raises error 35602.
    ''' </summary>
    Protected Sub OnAddItem(ByVal index As Integer, ByVal key As String)
        If Not String.IsNullOrEmpty(key) AndAlso ItemDict.ContainsKey(key) Then Err.Raise(35602, , "Key is not unique in collection")
    End Sub

    Public Overridable Sub Clear()
        If m_Collection IsNot Nothing Then CObj(m_Collection).Clear()
        ItemList.Clear()
        ItemTable.Clear()
        ItemDict.Clear()
    End Sub

    Public Overridable Sub Remove(ByVal indexOrKey As Object)
        Dim item As TItem = FindItem(indexOrKey, True)
        If m_Collection IsNot Nothing Then CObj(m_Collection).Remove(item.Object)
        ItemList.Remove(item)
        ItemTable.Remove(CType(item.Object, TNetItem))
        If Not String.IsNullOrEmpty(item.Key) Then ItemDict.Remove(item.Key)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of TItem) Implements IEnumerable(Of TItem).GetEnumerator
        Return OrderedItems().GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

End Class
