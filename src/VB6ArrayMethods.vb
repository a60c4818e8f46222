''' <summary>
''' Array functions work differently than in VB6 if array isn't initialized
''' </summary>
Public Module VB6ArrayMethods

#Region "Erase6"
    ''' <summary>
    ''' Erases an array (clears its content)
    ''' </summary>
    ''' <remarks>This method also accepts VB6Array objects</remarks>
    Public Sub Erase6(ByVal ParamArray arrays() As Object)
        ' Each argument is handled on its own. A Nothing entry is skipped, so erasing a variable
        ' that was never dimensioned is not an error.
        For Each arr As Object In arrays
            If arr Is Nothing Then
                Continue For
            ElseIf TypeOf arr Is Array Then
                Dim realArray As Array = DirectCast(arr, Array)
                ' The array is cleared in place rather than reassigned, because ParamArray
                ' elements are copies of the caller's references. The array keeps its length, and
                ' every element returns to its type's default: Nothing for reference types, zero
                ' for numbers.
                Array.Clear(realArray, 0, realArray.Length)
            ElseIf TypeOf arr Is IVB6Array Then
                DirectCast(arr, IVB6Array).Clear()
            Else
                ' This is raised only after the earlier arguments were already cleared, so a bad
                ' argument in the middle leaves the preceding ones erased.
                Err.Raise(13) ' Type mismatch
            End If
        Next arr
    End Sub
#End Region

#Region "Redim6"
    ''' <summary>
    ''' Initializes an array with one dimension
    ''' </summary>
    ''' <param name="array">The actual array to be initialized</param>
    ''' <param name="lbound">The lower boundary of the single dimension</param>
    ''' <param name="ubound">The upper boundary of the single dimension</param>
    Public Sub Redim6(Of T As New)(ByRef [array]() As T, ByVal lbound As Integer, ByVal ubound As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound)
        ' create a new array and initialize all its elements
        [array] = New T(ubound) {}
        ' Lower bounds are forced to zero, so New T(ubound) {} has ubound + 1 slots and all of
        ' them are filled. For example, ubound 4 gives indices 0 to 4, five new elements. Any
        ' array the caller held before is dropped, not reused.
        InitializeSubArray([array], lbound, ubound)
    End Sub

    ''' <summary>
    ''' Initializes an array with two dimensions
    ''' </summary>
    ''' <param name="array">The actual array to be initialized</param>
    ''' <param name="lbound">The lower boundary of the first dimension</param>
    ''' <param name="ubound">The upper boundary of the first dimension</param>
    ''' <param name="lbound2">The lower boundary of the second dimension</param>
    ''' <param name="ubound2">The upper boundary of the second dimension</param>
    Public Sub Redim6(Of T As New)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2)
        ' create a new array and initialize all its elements
        array = New T(ubound, ubound2) {}
        ' The same rule applies per dimension: (0, 2, 0, 3) gives a 3 x 4 array with all twelve
        ' elements constructed.
        InitializeSubArray([array], lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' Initializes an array with three dimensions
    ''' </summary>
    ''' <param name="array">The actual array to be initialized</param>
    ''' <param name="lbound">The lower boundary of the first dimension</param>
    ''' <param name="ubound">The upper boundary of the first dimension</param>
    ''' <param name="lbound2">The lower boundary of the second dimension</param>
    ''' <param name="ubound2">The upper boundary of the second dimension</param>
    ''' <param name="lbound3">The lower boundary of the third dimension</param>
    ''' <param name="ubound3">The upper boundary of the third dimension</param>
    Public Sub Redim6(Of T As New)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        ' create a new array and initialize all its elements
        array = New T(ubound, ubound2, ubound3) {}
        ' Bounds (0, 1, 0, 1, 0, 1) give eight constructed elements.
        InitializeSubArray([array], lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' Initializes a VB6Array or an unspecified object that can be converted to a VB6Array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks>The caller is responsible for setting the default value.</remarks>
    Public Sub Redim6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
        ' No bound checking or element construction happens here; the VB6Array constructor
        ' receives the raw bounds.
        array = New VB6Array(Of T)(bounds)
    End Sub

    ''' <summary>
    ''' Initializes an array of unknown or generic type
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="bounds"></param>
    Public Sub Redim6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)
        ' The new array takes its element type from obj but its rank from the bounds count, so
        ' this overload can change the rank. obj must already hold an array, otherwise error 13 is
        ' raised. Old contents are discarded.
        obj = CreateArray(obj, bounds)
    End Sub
#End Region

#Region "RedimPreserve6"
    ''' <summary>
    ''' Resizes an array with one dimension
    ''' </summary>
    ''' <param name="array">The actual array to be resized</param>
    ''' <param name="lbound">The lower boundary of the single dimension</param>
    ''' <param name="ubound">The upper boundary of the single dimension</param>
    Public Sub RedimPreserve6(Of T As New)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound)
        ' Only the slots beyond the old upper bound are constructed, so existing elements keep
        ' their values. Resizing from old ubound 2 to 5 initializes 3 to 5. When shrinking, lbound
        ' exceeds ubound and nothing is constructed. A Nothing array keeps lbound 0, so every slot
        ' is filled.
        If array IsNot Nothing Then lbound = array.GetUpperBound(0) + 1
        ' create a new array and copy existing value
        ReDim Preserve array(ubound)
        ' initialize new elements
        InitializeSubArray(array, lbound, ubound)
    End Sub

    ''' <summary>
    ''' Resizes an array with two dimensions
    ''' </summary>
    ''' <param name="array">The actual array to be resized</param>
    ''' <param name="lbound">The lower boundary of the first dimension</param>
    ''' <param name="ubound">The upper boundary of the first dimension</param>
    ''' <param name="lbound2">The lower boundary of the second dimension</param>
    ''' <param name="ubound2">The upper boundary of the second dimension</param>
    Public Sub RedimPreserve6(Of T As New)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2)
        ' Only the last dimension may change in a preserving resize. A different first upper bound
        ' raises error 9 before anything is copied.
        If Not array Is Nothing AndAlso array.GetUpperBound(0) <> ubound Then Err.Raise(9) ' Subscript out of range
        ' New columns start after the old last column and are filled across every row. Growing old
        ' bounds (3, 1) to (3, 4) constructs columns 2 to 4 in rows 0 to 3.
        If array IsNot Nothing Then lbound2 = array.GetUpperBound(1) + 1
        ' create a new array and copy existing value
        ReDim Preserve array(ubound, ubound2)
        ' initialize new elements
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' Resizes an array with three dimensions
    ''' </summary>
    ''' <param name="array">The actual array to be resized</param>
    ''' <param name="lbound">The lower boundary of the first dimension</param>
    ''' <param name="ubound">The upper boundary of the first dimension</param>
    ''' <param name="lbound2">The lower boundary of the second dimension</param>
    ''' <param name="ubound2">The upper boundary of the second dimension</param>
    ''' <param name="lbound3">The lower boundary of the third dimension</param>
    ''' <param name="ubound3">The upper boundary of the third dimension</param>
    Public Sub RedimPreserve6(Of T As New)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        If Not array Is Nothing Then
            ' Both leading upper bounds must stay as they are; only the third can grow or shrink.
            If array.GetUpperBound(0) <> ubound OrElse _
                array.GetUpperBound(1) <> ubound2 Then Err.Raise(9) ' Subscript out of range
        End If
        ' Only the new third-dimension slots are constructed; existing ones keep their values.
        If array IsNot Nothing Then lbound3 = array.GetUpperBound(2) + 1
        ' create a new array and copy existing value
        ReDim Preserve array(ubound, ubound2, ubound3)
        ' initialize new elements
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' Resizes a VB6Array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    Public Sub RedimPreserve6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
        ' With no existing array this acts as a plain Redim6.
        If array Is Nothing Then
            array = New VB6Array(Of T)(bounds)
        Else
            ' AndAlso binds tighter than OrElse, so this reads as two separate tests. Rank 2 or
            ' more compares bounds(1), the first upper bound; rank 3 or more also compares
            ' bounds(3), the second upper bound. UBound counts ranks from 1.
            If array.Rank >= 2 AndAlso _
                array.UBound(1) <> bounds(1) OrElse _
                array.Rank >= 3 AndAlso _
                array.UBound(2) <> bounds(3) Then Err.Raise(9) ' Subscript out of range
            ' No element construction happens in this path.
            array.ReDimPreserve(bounds)
        End If
    End Sub

    ''' <summary>
    ''' Resizes an array of unknown or generic type, with any number of dimensions
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="bounds"></param>
    Public Sub RedimPreserve6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)
        ' The new array is built first, so a non-array obj or bad bounds fail before any copying.
        Dim newObj As System.Array = CreateArray(obj, bounds)
        Dim oldObj As System.Array = TryCast(obj, System.Array)
        ' Rank is taken from the bounds count, and a preserving resize cannot change it.
        If oldObj.Rank <> newObj.Rank Then
            Throw New ArgumentException("Redim Preserve can't change the rank of an array")
        ElseIf oldObj.Rank = 1 Then
            ' This copies the overlap: growing leaves the new tail at the element type's default,
            ' and shrinking drops the excess. Unlike the generic overloads, no constructors run
            ' here.
            System.Array.Copy(oldObj, newObj, Math.Min(oldObj.Length, newObj.Length))
        ElseIf oldObj.Rank = 2 Then
            ' check that first dimension isn't change
            If Not oldObj Is Nothing AndAlso oldObj.GetUpperBound(0) <> newObj.GetUpperBound(0) Then Err.Raise(9) ' Subscript out of range
            ' Rows match after the check above, so copying the shared column range keeps every
            ' surviving element.
            For i As Integer = 0 To Math.Min(oldObj.GetUpperBound(0), newObj.GetUpperBound(0))
                For j As Integer = 0 To Math.Min(oldObj.GetUpperBound(1), newObj.GetUpperBound(1))
                    newObj.SetValue(oldObj.GetValue(i, j), i, j)
                Next
            Next
        ElseIf oldObj.Rank = 3 Then
            ' check that first two dimensions are not changed
            If Not oldObj Is Nothing Then
                If oldObj.GetUpperBound(0) <> newObj.GetUpperBound(0) OrElse _
                    oldObj.GetUpperBound(1) <> newObj.GetUpperBound(1) Then Err.Raise(9) ' Subscript out of range
            End If
            ' The first two upper bounds were checked equal, so the old ones can drive the outer
            ' loops.
            For i As Integer = 0 To oldObj.GetUpperBound(0)
                For j As Integer = 0 To oldObj.GetUpperBound(1)
                    For k As Integer = 0 To Math.Min(oldObj.GetUpperBound(2), newObj.GetUpperBound(2))
                        newObj.SetValue(oldObj.GetValue(i, j, k), i, j, k)
                    Next
                Next
            Next
        Else
            ' Only ranks 1 to 3 are supported.
            Throw New ArgumentException("RedimPreserve6 isn't defined for arrays with this number of dimensions")
        End If

        ' obj is replaced only after all copying has succeeded; any error above leaves the
        ' caller's array untouched.
        obj = newObj
    End Sub
#End Region

#Region "CreateArray6"
    ''' <summary>
    ''' Creates a one-dimension array
    ''' </summary>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <returns></returns>
    Public Function CreateArray6(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer) As T()
        Dim result() As T
        ' check bounds
        CheckArrayBounds(lbound, ubound)
        ' create a new array and initialize all its elements
        result = New T(ubound) {}
        ' This uses the same construction rule as Redim6: every slot from 0 to ubound is filled.
        InitializeSubArray(result, lbound, ubound)
        Return result
    End Function

    ''' <summary>
    ''' Creates a two-dimension array
    ''' </summary>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <returns></returns>
    Public Function CreateArray6(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer) As T(,)
        Dim result(,) As T
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2)
        ' create a new array and initialize all its elements
        result = New T(ubound, ubound2) {}
        InitializeSubArray(result, lbound, ubound, lbound2, ubound2)
        Return result
    End Function

    ''' <summary>
    ''' Creates a three-dimension array
    ''' </summary>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <returns></returns>
    Public Function CreateArray6(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer) As T(,,)
        Dim result(,,) As T
        ' check bounds
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        ' create a new array and initialize all its elements
        result = New T(ubound, ubound2, ubound3) {}
        InitializeSubArray(result, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        Return result
    End Function

#End Region

#Region "LBound6 and UBound6"
    ''' <summary>
    ''' Implements LBound function
    ''' </summary>
    ''' <param name="arr">An array (any type or rank)</param>
    ''' <param name="rank">Rank in [1,Rank(arr)].</param>
    ''' <returns>The lower bound of the specified rank</returns>
    ''' <remarks>Accepts also a VB6Array object</remarks>
    Public Function LBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
        ' Error 9 matches calling LBound on an array that was never dimensioned.
        If arr Is Nothing Then
            Err.Raise(9) ' Subscript out of range
        ElseIf TypeOf arr Is System.Array Then
            ' rank is 1-based as in VB6 and is shifted because System.Array dimensions are
            ' 0-based, so rank 2 reads GetLowerBound(1). An out-of-range rank surfaces as the
            ' framework's exception rather than a VB6 error.
            Return DirectCast(arr, System.Array).GetLowerBound(rank - 1)
        ElseIf TypeOf arr Is IVB6Array Then
            ' The VB6 wrappers receive the 1-based rank unchanged.
            Return DirectCast(arr, IVB6Array).LBound(rank)
        ElseIf TypeOf arr Is VB6Variant Then
            Return DirectCast(arr, VB6Variant).LBound(rank)
        Else
            Err.Raise(13) '  Type mismatch
        End If
    End Function

    ''' <summary>
    ''' Implements UBound function
    ''' </summary>
    ''' <param name="arr">An array (any type or rank)</param>
    ''' <param name="rank">Rank in [1,Rank(arr)].</param>
    ''' <returns>The upper bound of the specified rank</returns>
    ''' <remarks>Accept also a VB6Array object. If rank isn't specified it defaults to 1.</remarks>
    Public Function UBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
        ' Error 9 matches calling UBound on an array that was never dimensioned.
        If arr Is Nothing Then
            Err.Raise(9) ' Subscript out of range
        ElseIf TypeOf arr Is System.Array Then
            ' rank is 1-based here too; the default of 1 reads dimension 0.
            Return DirectCast(arr, System.Array).GetUpperBound(rank - 1)
        ElseIf TypeOf arr Is IVB6Array Then
            Return DirectCast(arr, IVB6Array).UBound(rank)
        ElseIf TypeOf arr Is VB6Variant Then
            Return DirectCast(arr, VB6Variant).UBound(rank)
        Else
            Err.Raise(13) '  Type mismatch
        End If
    End Function

#End Region

#Region "TransposeArray6"
    ''' <summary>
    ''' Implements the transpose of a 2D array.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks>Note: you can avoid making this call by changing the order of For Each loops in your code</remarks>
    <System.Obsolete("Delete the call to TransposeArray method if process order in next For Each loop isn't significant")> _
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)> _
    Public Function TransposeArray6(Of T)(ByVal arr As T(,)) As T(,)
        Return TransposeArrayCore(arr)
    End Function

    ''' <summary>
    ''' The loops start at 0, so this assumes zero lower bounds. The result swaps dimensions: a 2 x
    ''' 3 input (upper bounds 1, 2) becomes 3 x 2.
    ''' </summary>
    Friend Function TransposeArrayCore(Of T)(ByVal arr As T(,)) As T(,)
        Dim i, j As Integer

        Dim res(arr.GetUpperBound(1), arr.GetUpperBound(0)) As T
        For i = 0 To arr.GetUpperBound(0)
            For j = 0 To arr.GetUpperBound(1)
                res(j, i) = arr(i, j)
            Next
        Next
        Return res
    End Function

    ''' <summary>
    ''' Implements the transpose of a 3D array.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks>Note: you can avoid making this call by changing the order of For Each loops in your code</remarks>
    <System.Obsolete("Delete the call to TransposeArray method if process order in next For Each loop isn't significant")> _
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)> _
    Public Function TransposeArray6(Of T)(ByVal arr As T(,,)) As T(,,)
        Return TransposeArrayCore(arr)
    End Function

    ''' <summary>
    ''' This reverses the order of all three dimensions. Element (i, j, k) moves to (k, j, i) and
    ''' the middle dimension keeps its place, so upper bounds (1, 2, 3) become (3, 2, 1).
    ''' </summary>
    Friend Function TransposeArrayCore(Of T)(ByVal arr As T(,,)) As T(,,)
        Dim i, j, k As Integer

        Dim iSize As Integer = arr.GetUpperBound(0)
        Dim jSize As Integer = arr.GetUpperBound(1)
        Dim kSize As Integer = arr.GetUpperBound(2)
        Dim res(kSize, jSize, iSize) As T
        For i = 0 To iSize
            For j = 0 To jSize
                For k = 0 To kSize
                    res(k, j, i) = arr(i, j, k)
                Next
            Next
        Next
        Return res
    End Function

    ''' <summary>
    ''' Implements the transpose of a 2D VB6Array.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks>Note: you can avoid making this call by changing the order of For Each loops in your code</remarks>
    <System.Obsolete("Delete the call to TransposeArray method if process order in next For Each loop isn't significant")> _
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)> _
    Public Function TransposeArray6(Of T)(ByVal arr As VB6Array(Of T)) As System.Collections.IEnumerable
        Return TransposeArrayCore(arr)
    End Function

    Friend Function TransposeArrayCore(Of T)(ByVal arr As VB6Array(Of T)) As System.Collections.IEnumerable
        Dim i, j, k As Integer

        ' A one-dimensional array is returned as the same instance, not a copy.
        If arr.Rank = 1 Then Return arr
        If arr.Rank = 2 Then
            ' UBound6 takes 1-based dimension numbers. The result is a plain .NET array rather
            ' than a VB6Array.
            Dim res(UBound6(arr, 2), UBound6(arr, 1)) As T
            For i = 0 To UBound6(arr, 1)
                For j = 0 To UBound6(arr, 2)
                    res(j, i) = arr(i, j)
                Next
            Next
            Return res
        Else
            Dim res(UBound6(arr, 3), UBound6(arr, 2), UBound6(arr, 1)) As T
            For i = 0 To UBound6(arr, 1)
                For j = 0 To UBound6(arr, 2)
                    For k = 0 To UBound6(arr, 3)
                        res(k, j, i) = arr(i, j, k)
                    Next
                Next
            Next
            Return res
        End If
    End Function
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Bounds come in (lower, upper) pairs. Only lower bounds are checked, and each must be zero;
    ''' upper bounds are not validated here. An empty list passes.
    ''' </summary>
    Private Sub CheckArrayBounds(ByVal ParamArray bounds() As Integer)
        If bounds.Length Mod 2 <> 0 Then Throw New ArgumentException("Even number of array bounds is required")
        For i As Integer = 0 To bounds.Length - 1 Step 2
            If bounds(i) <> 0 Then Throw New ArgumentException("Lower array bounds can only be zero")
        Next
    End Sub

    Private Function CreateArray(ByVal oldArr As Object, ByVal bounds() As Integer) As System.Array
        ' an error is raised if it's not an array
        If Not oldArr.GetType.IsArray Then Err.Raise(13) ' Type mismatch
        ' new bounds must have an even number of values
        CheckArrayBounds(bounds)

        ' There is one length per pair, so six bounds give a three-element lengths array.
        Dim newBounds((bounds.Length \ 2) - 1) As Integer

        ' convert bounds
        For i As Integer = 1 To bounds.Length - 1 Step 2
            ' The odd positions hold the upper bounds, and a zero-based upper bound u means u + 1
            ' elements. Bounds (0, 4, 0, 9) give lengths {5, 10}, and an upper bound of -1 gives
            ' an empty dimension.
            newBounds(i \ 2) = bounds(i) + 1
        Next i
        ' find the type of array elements
        Dim elemType As System.Type = oldArr.GetType.GetElementType
        ' create a new array with the same number of dimensions
        Dim newArr As System.Array = System.Array.CreateInstance(elemType, newBounds)
        ' Elements hold their type's default; no constructors run.
        Return newArr
    End Function

    ''' <summary>
    ''' This fills array(lbound) to array(ubound) inclusive and does nothing when lbound &gt;
    ''' ubound. Reference types always get New T. Value types are constructed only through a
    ''' constructor taking one Boolean, called with True, and are otherwise left as they were.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T As New)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)
        ' initialize all elements of this dimension
        Dim consToCall As Reflection.ConstructorInfo = Nothing
        Dim consArgs() As Object = Nothing
        ' value types are initialized only if they have a Boolean constructor
        If GetType(T).IsValueType Then
            consToCall = GetType(T).GetConstructor(New Type() {GetType(Boolean)})
            ' Without such a constructor the elements are left untouched. An Integer array keeps
            ' its zeros, and on a preserve its existing values too.
            If consToCall Is Nothing Then
                Exit Sub
            End If
            consArgs = New Object() {True}
        End If
        For i As Integer = lbound To ubound
            If consToCall Is Nothing Then
                array(i) = New T
            Else
                ' Activator picks the constructor by the argument list, so the True argument
                ' selects the Boolean overload found above.
                array(i) = CType(Activator.CreateInstance(GetType(T), Reflection.BindingFlags.CreateInstance, Nothing, consArgs, Nothing), T)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The same rules as the one-dimensional version apply over the rectangle lbound..ubound by
    ''' lbound2..ubound2.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T As New)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)
        ' initialize all elements of this dimension
        Dim consToCall As Reflection.ConstructorInfo = Nothing
        Dim consArgs() As Object = Nothing
        ' value types are initialized only if they have a Boolean constructor
        If GetType(T).IsValueType Then
            consToCall = GetType(T).GetConstructor(New Type() {GetType(Boolean)})
            If consToCall Is Nothing Then
                Exit Sub
            End If
            consArgs = New Object() {True}
        End If
        For i As Integer = lbound To ubound
            For j As Integer = lbound2 To ubound2
                If consToCall Is Nothing Then
                    array(i, j) = New T
                Else
                    array(i, j) = CType(Activator.CreateInstance(GetType(T), Reflection.BindingFlags.CreateInstance, Nothing, consArgs, Nothing), T)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The same rules apply over three inclusive ranges.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T As New)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)
        ' initialize all elements of this dimension
        Dim consToCall As Reflection.ConstructorInfo = Nothing
        Dim consArgs() As Object = Nothing
        ' value types are initialized only if they have a Boolean constructor
        If GetType(T).IsValueType Then
            consToCall = GetType(T).GetConstructor(New Type() {GetType(Boolean)})
            If consToCall Is Nothing Then
                Exit Sub
            End If
            consArgs = New Object() {True}
        End If
        For i As Integer = lbound To ubound
            For j As Integer = lbound2 To ubound2
                For k As Integer = lbound3 To ubound3
                    If consToCall Is Nothing Then
                        array(i, j, k) = New T
                    Else
                        array(i, j, k) = CType(Activator.CreateInstance(GetType(T), Reflection.BindingFlags.CreateInstance, Nothing, consArgs, Nothing), T)
                    End If

                Next
            Next
        Next
    End Sub
#End Region

End Module
