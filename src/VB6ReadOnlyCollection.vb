Imports System.Collections

''' <summary>
''' The list keeps insertion order for index access, and keys maps names to the same items. Only Add
''' and Clear change them, and both update the two together.
''' </summary>
Public MustInherit Class VB6ReadOnlyCollection(Of T)
   Implements IEnumerable(Of T)

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42117 ' Method doesn't return a value on all code paths
   Private list As New List(Of T)
   Protected keys As New Dictionary(Of String, T)
#Enable Warning BC42117 ' Method doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

   Protected Friend Sub Add(key As String, item As T)
      ' Checked before list.Add so a duplicate leaves both stores unchanged. A Nothing key makes
      ' ContainsKey throw.
      If keys.ContainsKey(key) Then Throw New ArgumentException("Duplicate key")
      list.Add(item)
      keys.Add(key, item)
   End Sub

   Default Public Overridable ReadOnly Property Item(key As String) As T
      Get
         ' A missing key throws KeyNotFoundException.
         Return keys(key)
      End Get
   End Property


   Default Public Overridable ReadOnly Property Item(index As Integer) As T
      Get
         ' Zero-based. An index out of range throws ArgumentOutOfRangeException.
         Return list.Item(index)
      End Get
   End Property

   Public ReadOnly Property Count As Integer
      Get
         Count = list.Count
      End Get
   End Property

   Protected Overridable Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return list.GetEnumerator()
   End Function

   Protected Overridable Function GetEnumeratorOfT() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
      Return list.GetEnumerator()
   End Function

   Protected Friend Sub Clear()
      list.Clear()
      keys.Clear()
   End Sub

End Class

Public MustInherit Class VB6CaseInsensitiveReadOnlyCollection(Of T)
   Inherits VB6ReadOnlyCollection(Of T)

   Protected Sub New()
      ' Replaces the base dictionary while it is still empty, so every key added later compares
      ' case-insensitively.
      keys = New Dictionary(Of String, T)(New InsensitiveStringComparer)
   End Sub

   Friend Class InsensitiveStringComparer
      Implements IEqualityComparer(Of String)

      Public Overloads Function Equals(x As String, y As String) As Boolean _
      Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
         Equals = String.Compare(x, y, True) = 0
      End Function

      Public Overloads Function GetHashCode(obj As String) As Integer _
      Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
         ' The upper-case hash puts "abc" and "ABC" in the same bucket, matching Equals. Nothing
         ' hashes to 0.
         If obj IsNot Nothing Then GetHashCode = obj.ToUpper.GetHashCode
      End Function
   End Class
End Class
