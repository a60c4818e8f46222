''' <summary>
''' Implements a collection of VB6EventParameter objects
''' </summary>
''' <seealso cref="VB6EventParameter"/>
<VB6Object("VBRUN.EventParameters", DefaultMember:="Item")> _
Public Class VB6EventParameters
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Items are kept in insertion order, which is also the enumeration order and the order used
    ''' for numeric lookup.
    ''' </summary>
    Dim items As New System.Collections.Generic.List(Of VB6EventParameter)

    ''' <summary>
    ''' Creates a new instance of the VB6EventParameters class
    ''' </summary>
    ''' <remarks>This class should be used only internally</remarks>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' The number of event parameters
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return items.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets an event parameter knowing its index
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6EventParameter
        Get
            ' Indexes are 1-based as in VB6, so Item(1) is the first parameter. An index out of
            ' range raises the List's exception, not error 9.
            Return items(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' Gets an event parameter, knowing its name
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As VB6EventParameter
        Get
            For Each par As VB6EventParameter In items
                ' This returns the first match, so when names are duplicated the later ones cannot
                ' be reached by name.
                If par.Name = name Then Return par
            Next
            Err.Raise(9) ' Subscript out of range
            ' This is never reached, since Err.Raise throws; it satisfies the compiler's need for
            ' a return value.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Adds a new element. This function is used only internally.
    ''' </summary>
    ''' <param name="evPar"></param>
    ''' <remarks>This should be used only internally</remarks>
    Friend Sub Add(ByVal evPar As VB6EventParameter)
        ' There is no check for duplicate names or Nothing.
        items.Add(evPar)
    End Sub

    ''' <summary>
    ''' Implements a For Each statement
    ''' </summary>
    ''' <returns>The enumerator for this class</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return items.GetEnumerator
    End Function
End Class
