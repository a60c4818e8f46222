''' <summary>
''' Implements a VB6 Lower-bound index array. 
''' </summary>
Public Class VB6Array(Of T)
    Implements IVB6Array
    Implements IEnumerable
    Implements ICloneable
    Implements IDisposable

    'The array rank (one, two, or three)
    Protected Friend Rank As Int32
    'Upper- and lower-bound index
    Protected Friend LBound1 As Int32
    Protected Friend UBound1 As Int32
    Protected Friend LBound2 As Int32
    Protected Friend UBound2 As Int32
    Protected Friend LBound3 As Int32
    Protected Friend UBound3 As Int32
    'Number of items in three dimensions
    Protected Friend Length1 As Int32
    ''' <summary>
    ''' Length2 and Length3 stay 1 below rank 2 or 3, so Length1 * Length2 * Length3 is always the
    ''' item count.
    ''' </summary>
    Protected Friend Length2 As Int32 = 1
    Protected Friend Length3 As Int32 = 1
    'the single-dimensioned array that stores items
    Protected Friend Items() As T

    ''' <summary>
    ''' Initializes a new instance; you can pass upper- and lower-bound index values, as with VB6.
    ''' </summary>
    Public Sub New(ByVal ParamArray bounds() As Int32)
        ' Bounds come in lower/upper pairs, one pair per dimension. With no arguments, Rank stays
        ' 0 and Items stays unset until ReDim is called.
        Select Case bounds.Length
            Case 0
                Rank = 0
            Case 2, 4, 6
                ' Rank is set first, so ReDim checks the pair count against it rather than
                ' adopting a rank.
                Rank = bounds.Length \ 2
                Me.ReDim(bounds)
            Case Else
                Throw New ArgumentException("Invalid number of arguments")
        End Select
    End Sub

    ''' <summary>
    ''' Get or set an item.
    ''' </summary>
    Default Public Property Item(ByVal index As Int32) As T
        Get
            ' Getters pass reading = True so a derived class can fill empty slots on read; setters
            ' leave it False.
            Dim idx As Int32 = GetItemIndex(index, True)
            Return Items(idx)
        End Get
        Set(ByVal value As T)
            Dim idx As Int32 = GetItemIndex(index)
            Items(idx) = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set an item by its int (two rank arrays).
    ''' </summary>
    Default Public Property Item(ByVal index As Int32, ByVal index2 As Int32) As T
        Get
            Dim idx As Int32 = GetItemIndex(index, index2, True)
            Return Items(idx)
        End Get
        Set(ByVal value As T)
            Dim idx As Int32 = GetItemIndex(index, index2)
            Items(idx) = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set an item by its int (three-dimensional arrays).
    ''' </summary>
    Default Public Property Item(ByVal index As Int32, ByVal index2 As Int32, ByVal index3 As Int32) As T
        Get
            Dim idx As Int32 = GetItemIndex(index, index2, index3, True)
            Return Items(idx)
        End Get
        Set(ByVal value As T)
            Dim idx As Int32 = GetItemIndex(index, index2, index3)
            Items(idx) = value
        End Set
    End Property

    ''' <summary>
    ''' Copy the items between two arrays of the same rank.
    ''' </summary>
    Public Sub Copy(ByVal dest As VB6Array(Of T))
        ' Only cells inside both arrays' bounds are copied, dimension by dimension; the rest of
        ' dest keeps its values. Reads go through Me.Item, so VB6ArrayNew creates objects in empty
        ' source slots while copying.
        If rank <> dest.Rank Then
            Throw New ArgumentException("Copy between arrays with different rank isn't supported")
        End If

        If rank = 1 Then
            For i As Int32 = Math.Max(lBound1, dest.LBound1) To Math.Min(uBound1, dest.UBound1)
                dest.Item(i) = Me.Item(i)
            Next
        ElseIf rank = 2 Then
            For i2 As Int32 = Math.Max(lBound2, dest.LBound2) To Math.Min(uBound2, dest.UBound2)
                For i As Int32 = Math.Max(lBound1, dest.LBound1) To Math.Min(uBound1, dest.UBound1)
                    dest.Item(i, i2) = Me.Item(i, i2)
                Next
            Next
        Else
            For i3 As Int32 = Math.Max(lBound3, dest.LBound3) To Math.Min(uBound3, dest.UBound3)
                For i2 As Int32 = Math.Max(lBound2, dest.LBound2) To Math.Min(uBound2, dest.UBound2)
                    For i As Int32 = Math.Max(lBound1, dest.LBound1) To Math.Min(uBound1, dest.UBound1)
                        dest.Item(i, i2, i3) = Me.Item(i, i2, i3)
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Get an enumerator for this array.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumerates the flat storage, with the first index varying fastest.
        Return items.GetEnumerator()
    End Function

    ''' <summary>
    ''' Return a shallow copy of this instance.
    ''' </summary>
    Private Function PrivateClone() As Object Implements ICloneable.Clone
        ' MemberwiseClone would share Items with the original, so the storage array is cloned too;
        ' the elements themselves are still shared.
        Dim result As VB6Array(Of T) = DirectCast(Me.MemberwiseClone(), VB6Array(Of T))
        result.Items = DirectCast(Items.Clone(), T())
        Return result
    End Function

    ''' <summary>
    ''' Return a shallow copy of this instance.
    ''' </summary>
    Public Function Clone() As VB6Array(Of T)
        Return CType(PrivateClone(), VB6Array(Of T))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The check is on T itself, so elements are not visited when T does not implement
        ' IDisposable, even if their runtime type does.
        If Me.Items IsNot Nothing AndAlso GetType(IDisposable).IsAssignableFrom(GetType(T)) Then
            For Each item As T In Me.Items
                VB6SpecialMethods.SetNothing6(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as VB LBound() function.
    ''' </summary>
    Public Function LBound(Optional ByVal rank As Int32 = 1) As Int32 Implements IVB6Array.LBound
        ' A rank below 0 or above the array's rank raises error 9.
        If rank < 0 OrElse rank > Me.Rank Then
            Err.Raise(9)
        ElseIf rank = 1 Then
            Return Me.lBound1
        ElseIf rank = 2 Then
            Return Me.lBound2
        Else
            Return Me.lBound3
        End If
    End Function

    ''' <summary>
    ''' Same as VB UBound() function.
    ''' </summary>
    Public Function UBound(Optional ByVal rank As Int32 = 1) As Int32 Implements IVB6Array.UBound
        If rank < 0 OrElse rank > Me.Rank Then
            Err.Raise(9)
        ElseIf rank = 1 Then
            Return Me.UBound1
        ElseIf rank = 2 Then
            Return Me.UBound2
        Else
            Return Me.UBound3
        End If
    End Function

    ''' <summary>
    ''' Clear the array contents.
    ''' </summary>
    Public Sub Clear() Implements IVB6Array.Clear
        If Me.Items IsNot Nothing Then System.Array.Clear(Me.items, 0, Me.items.Length)
    End Sub

    ''' <summary>
    ''' Redimensionate the array passing pairs of lower- and upper-bound values.
    ''' </summary>
    Public Sub [ReDim](ByVal ParamArray bounds() As Int32)
        ' A rank-0 array takes its rank from the bounds; otherwise the pair count must match.
        ' ReDim never keeps old content.
        If Me.Rank = 0 Then
            Me.Rank = bounds.Length \ 2
        ElseIf (bounds.Length \ 2) <> Me.Rank Then
            Err.Raise(9)
        End If
        Me.lBound1 = bounds(0)
        Me.uBound1 = bounds(1)
        ' Length is inclusive: bounds 1 to 5 give 5 items.
        Me.Length1 = Me.uBound1 - Me.lBound1 + 1
        If rank >= 2 Then
            Me.lBound2 = bounds(2)
            Me.uBound2 = bounds(3)
            Me.Length2 = Me.uBound2 - Me.lBound2 + 1
        Else
            Me.Length2 = 1
        End If
        If rank >= 3 Then
            Me.lBound3 = bounds(4)
            Me.uBound3 = bounds(5)
            Me.Length3 = Me.uBound3 - Me.lBound3 + 1
        Else
            Me.Length3 = 1
        End If
        ReDim Me.items(Me.Length1 * Me.Length2 * Me.Length3 - 1)
    End Sub

    ''' <summary>
    ''' Same as VB ReDim Preserve operator.
    ''' </summary>
    Public Sub ReDimPreserve(ByVal ParamArray bounds() As Int32)
        ' An array with no bounds yet has nothing to keep, as in VB6.
        If Rank = 0 Then
            Me.ReDim(bounds)
            Return
        ElseIf (bounds.Length \ 2) <> Rank Then
            Err.Raise(9)
        End If
        ' The clone keeps the old content because ReDim replaces Items; Copy then restores the
        ' overlap of old and new bounds.
        Dim other As VB6Array(Of T) = Me.Clone()
        Me.Redim(bounds)
        other.Copy(Me)
    End Sub

    ''' <summary>
    ''' Return the content of the array.
    ''' </summary>
    Public Function ToArray() As System.Array
        If Me.Rank = 1 Then
            ' Returns the internal storage itself, so writes to the result change this array.
            ' Ranks 2 and 3 get a new zero-based copy.
            Return Me.items

        ElseIf Me.Rank = 2 Then
            Dim result(Length1 - 1, Length2 - 1) As T
            For i As Int32 = 0 To Length1 - 1
                For i2 As Int32 = 0 To Length2 - 1
                    result(i, i2) = Me.Item(i + LBound1, i2 + LBound2)
                Next
            Next
            Return result

        Else
            Dim result(Length1 - 1, Length2 - 1, Length3 - 1) As T
            For i As Int32 = 0 To Length1 - 1
                For i2 As Int32 = 0 To Length2 - 1
                    For i3 As Int32 = 0 To Length3 - 1
                        result(i, i2, i3) = Me.Item(i + LBound1, i2 + LBound2, i3 + LBound3)
                    Next
                Next
            Next
            Return result
        End If
    End Function

    ''' <summary>
    ''' Create a new instance from an array.
    ''' </summary>
    Public Shared Function FromArray(ByVal arr() As T) As VB6Array(Of T)
        Dim result As New VB6Array(Of T)(0, arr.Length - 1)
        ' The passed array becomes the storage without copying, and the result is zero-based.
        result.items = arr
        Return result
    End Function

    ''' <summary>
    ''' Create a new instance from an array.
    ''' </summary>
    Public Shared Function FromArray(ByVal arr(,) As T) As VB6Array(Of T)
        ' The result has lower bound 0 in every dimension and holds a copy of the elements.
        Dim result As New VB6Array(Of T)(0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1))
        For i As Int32 = 0 To result.Length1 - 1
            For i2 As Int32 = 0 To result.Length2 - 1
                result.Item(i, i2) = arr(i, i2)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Create a new instance from an array.
    ''' </summary>
    Public Shared Function FromArray(ByVal arr(,,) As T) As VB6Array(Of T)
        Dim result As New VB6Array(Of T)(0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1), 0, arr.GetUpperBound(2))
        For i As Int32 = 0 To result.Length1 - 1
            For i2 As Int32 = 0 To result.Length2 - 1
                For i3 As Int32 = 0 To result.Length3 - 1
                    result.Item(i, i2, i3) = arr(i, i2, i3)
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Return the rank of the Array.
    ''' </summary>
    Private ReadOnly Property RankImpl() As Int32 Implements IVB6Array.Rank
        Get
            Return rank
        End Get
    End Property

    ''' <summary>
    ''' Get the value of the specified element.
    ''' </summary>
    Private Function GetValue(ByVal ParamArray args() As Int32) As Object Implements IVB6Array.GetValue
        ' args must hold at least Rank indices; extra ones are ignored.
        If Rank = 1 Then
            Return Me.Item(args(0))
        ElseIf Rank = 2 Then
            Return Item(args(0), args(1))
        Else
            Return Item(args(0), args(1), args(2))
        End If
    End Function

    ''' <summary>
    ''' Set the value of the specified element.
    ''' </summary>
    Private Sub SetValue(ByVal value As Object, ByVal ParamArray args() As Int32) Implements IVB6Array.SetValue
        Dim typedValue As T = CType(value, T)
        If Rank = 1 Then
            Me.Item(args(0)) = typedValue
        ElseIf Rank = 2 Then
            Item(args(0), args(1)) = typedValue
        Else
            Item(args(0), args(1), args(2)) = typedValue
        End If
    End Sub

    ''' <summary>
    ''' Returns the type of this Array.
    ''' </summary>
    Private Function GetTypeImpl() As Type Implements IVB6Array.GetType
        ' Reports the type of the flat storage, a one-dimensional T array, whatever the rank.
        Return Me.Items.GetType()
    End Function

    ''' <summary>
    ''' Should be overridden by derived class.
    ''' </summary>
    Protected Overridable Function GetItemIndex(ByVal index As Int32, Optional ByVal reading As Boolean = False) As Int32
        If Me.Rank <> 1 Or index < LBound1 Or index > UBound1 Then
            Err.Raise(9)
        End If
        ' The index is shifted: index 7 with LBound1 5 maps to slot 2.
        Return index - lBound1
    End Function

    ''' <summary>
    ''' Should be overridden by derived class.
    ''' </summary>
    Protected Overridable Function GetItemIndex(ByVal index As Int32, ByVal index2 As Int32, Optional ByVal reading As Boolean = False) As Int32
        If Rank <> 2 Or index < LBound1 Or index > UBound1 Or index2 < LBound2 Or index2 > UBound2 Then
            Err.Raise(9)
        End If
        ' Storage runs with the first index fastest. With bounds (1,3, 0,1), Length1 is 3, and
        ' item (2,1) sits at 2-1 + (1-0)*3 = 4.
        Return index - lBound1 + (index2 - lBound2) * Length1
    End Function

    ''' <summary>
    ''' Should be overridden by derived class.
    ''' </summary>
    Protected Overridable Function GetItemIndex(ByVal index As Int32, ByVal index2 As Int32, ByVal index3 As Int32, Optional ByVal reading As Boolean = False) As Int32
        If Rank <> 3 Or index < LBound1 Or index > UBound1 Or index2 < LBound2 Or index2 > UBound2 Or index3 < LBound3 Or index3 > UBound3 Then
            Err.Raise(9)
        End If
        ' Same layout in three dimensions: each step of the third index moves Length1 * Length2
        ' slots.
        Return index - lBound1 + (index2 - lBound2 + (index3 - lBound3) * Length2) * Length1
    End Function

End Class
