' Keeps VB6DataBinding entries in a private list and exposes them read-only: a one-based numeric
' indexer, a case-insensitive lookup by PropertyName, and enumeration in list order.
Imports System.Collections.Generic
Imports System.Collections

<VB6Object("VBRUN.DataBindings")>
Public Class VB6DataBindings
    Implements IEnumerable

    Private dataBindings As New List(Of VB6DataBinding)

    Public ReadOnly Property Count As Integer
        Get
            Return dataBindings.Count
        End Get
    End Property

    ''' <summary>
    ''' A one-based index: Item(1) returns list element 0, and 0 or Count+1 throws from the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6DataBinding
        Get
            Return dataBindings(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' A linear scan that compares both sides lowercased, so "Caption" matches "caption". With
    ''' duplicate names the first one wins, and no match raises error 5 before the Return.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As String) As VB6DataBinding
        Get
            For Each dataBinding In dataBindings
                If dataBinding.PropertyName.ToLower = key.ToLower Then
                    Return dataBinding
                End If
            Next
            Err.Raise(5)
            Return Nothing
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return dataBindings.GetEnumerator()
    End Function

End Class
