Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized

' A Scripting.Dictionary object is the equivalent of a PERL associative array. 
' Items, which can be any form of data, are stored in the array. 
' Each item is associated with a unique key. The key is used to retrieve an individual item and is usually an integer or a string, but can be anything except an array.
<VB6Object("Scripting.Dictionary", DefaultMember:="Item")> _
Public Class VB6Dictionary

    ''' <summary>
    ''' The hashtable serves lookups, while the two lists keep insertion order for Keys and
    ''' Items. Position i in m_Keys and m_Items is the same pair, so all three must always
    ''' change together.
    ''' </summary>
    Private m_Hashtable As New Hashtable
    Private m_Keys As New List(Of Object)
    Private m_Items As New List(Of Object)
    Private m_CompareMode As Scripting.CompareMethod = Scripting.CompareMethod.BinaryCompare

    ' Adds a key and item pair to a Dictionary. 
    Public Sub Add(key As Object, item As Object)
        Add(key, item, -1)
    End Sub

    ''' <summary>
    ''' An index of -1 appends the pair. Any other index inserts it at that position, which lets
    ''' a renamed key keep its place. A duplicate key raises error 457 before anything changes.
    ''' </summary>
    Private Sub Add(key As Object, item As Object, ByVal index As Integer)
        If Exists(key) Then
            Err.Raise(457)
        End If
        If index > -1 Then
            m_Keys.Insert(index, key)
            m_Items.Insert(index, item)
        Else
            m_Keys.Add(key)
            m_Items.Add(item)
        End If
        m_Hashtable.Add(key, item)
    End Sub

    'Sets and returns the comparison mode to compare key values in a Scripting.Dictionary object. It cannot be changed in a filled dictionary.
    Public Property CompareMode As Scripting.CompareMethod
        Get
            Return m_CompareMode
        End Get
        Set(value As Scripting.CompareMethod)
            ' The mode can change only while the dictionary is empty; otherwise error 5 is
            ' raised. Text mode uses a case-insensitive hashtable, so Exists and Item ignore
            ' case.
            If m_Keys.Count = 0 Then
                m_CompareMode = value
                If m_CompareMode = Scripting.CompareMethod.BinaryCompare Then
                    m_Hashtable = New Hashtable
                Else
                    m_Hashtable = CollectionsUtil.CreateCaseInsensitiveHashtable
                End If
            Else
                Err.Raise(5)
            End If
        End Set
    End Property

    ' Returns the number of key and item pairs currently in a Scripting.Dictionary object. 
    Public ReadOnly Property Count As Integer
        Get
            Return m_Keys.Count
        End Get
    End Property

    ' Returns a Boolean value that indicates whether a specified key exists in a Scripting.Dictionaryobject.
    Public Function Exists(key As Object) As Boolean
        Return m_Hashtable.ContainsKey(key)
    End Function

    ' Sets and returns an item for a specified key in a Scripting.Dictionaryobject. 
    Public Default Property Item(ByVal key As Object) As Object
        Get
            ' Reading a missing key adds it with an empty string, so a lookup alone increases
            ' Count.
            If Not Exists(key) Then
                Add(key, "")
                Return ""
            Else
                Return m_Hashtable(key)
            End If
        End Get
        Set(ByVal value As Object)
            If Not Exists(key) Then
                Add(key, value)
            Else
                m_Hashtable(key) = value
                Dim index As Integer = GetKeyIndex(key)
                If index > -1 Then m_Items(index) = value
            End If
        End Set
    End Property

    ' Returns an array containing all the existing values in a Scripting.Dictionary object. 
    Public Function Items() As Object()
        Return m_Items.ToArray
    End Function

    ' Sets a key in a Scripting.Dictionary object.
    Public WriteOnly Property Key(ByVal k As Object) As Object
        Set(ByVal value As Object)
            ' The item is kept, and the pair is removed and re-added at the same index, so the
            ' order does not change. A value of Nothing keeps the old key. A missing key
            ' raises error 32811.
            Dim index As Integer = GetKeyIndex(k)
            If index > -1 Then
                Dim currentItem = m_Items(index)
                Remove(k)
                Add(If(value, k), currentItem, index)
            Else
                Err.Raise(32811)
            End If
        End Set
    End Property

    ' Returns an array containing all existing keys in a Scripting.Dictionary object. 
    Public Function Keys() As Object()
        Return m_Keys.ToArray
    End Function

    ' Removes a key and item pair from a Scripting.Dictionary object. 
    Public Sub Remove(key As Object)
        ' The position is found through GetKeyIndex, so in text mode "ABC" removes the pair
        ' stored under "abc".
        Dim index As Integer = GetKeyIndex(key)
        If index > -1 Then
            m_Keys.RemoveAt(index)
            m_Items.RemoveAt(index)
            m_Hashtable.Remove(key)
        Else
            Err.Raise(32811)
        End If
    End Sub

    ' Removes all of the key, value pairs from this dictionary.
    Public Sub RemoveAll()
        m_Keys.Clear()
        m_Items.Clear()
        m_Hashtable.Clear()
    End Sub

    ''' <summary>
    ''' Returns the key's position in m_Keys, or -1 if it is not found. Binary mode accepts only
    ''' an exact match. Text mode tries an exact match first, then compares each key's lowercase
    ''' string, so "ABC" finds "abc".
    ''' </summary>
    Private Function GetKeyIndex(ByVal key As Object) As Integer
        Dim item As Integer
        If m_CompareMode = Scripting.CompareMethod.BinaryCompare Then
            'Binnary comparaison
            Return m_Keys.IndexOf(key)
        Else
            'Textual comparaison
            item = m_Keys.IndexOf(key)
            If item > -1 Then
                Return item
            Else
                key = key.ToString.ToLower
                For i As Integer = 0 To m_Keys.Count - 1
                    If m_Keys(i).ToString.ToLower = key Then Return i
                Next
            End If
        End If
        Return -1
    End Function

End Class
