''' <summary>
''' Represents VB6 Missing, Empty and Null with marker strings and the VB6Variant wrapper, tests
''' which state a value is in, and wraps VB string functions so that Null propagates. The Is*6 tests
''' look through a VB6Variant to its own flags or value. The string wrappers pass each argument to
''' CheckIsNull in turn, which either reports a Null VB6Variant or unwraps the argument before the
''' plain VB function runs.
''' </summary>
Public Module VB6VariantMethods
    ''' <summary>
    ''' The tests compare with Equals, so only a string with exactly this text, trailing control
    ''' characters included, counts as a marker.
    ''' </summary>
    Public Const VB6Missing As String = "(Missing Value)" & Chr(11) & Chr(12)
    Public Const VB6Empty As String = "(Empty value)" & Chr(11) & Chr(12)
    Public Const VB6Null As String = "(Null Value)" & Chr(11) & Chr(12)

    Public Function CVar6(ByVal value As Object) As VB6Variant
        Return New VB6Variant(value)
    End Function

    Public Function IsMissing6(ByVal value As Object) As Boolean
        ' Any zero-length array counts as missing, as does the VB6Missing marker; Nothing does
        ' not.
        Dim arr As Array = TryCast(value, Array)
        If arr IsNot Nothing AndAlso arr.Length = 0 Then
            Return True
        End If
        Return VB6Missing.Equals(value)
    End Function

    ''' <summary>
    ''' Nothing counts as an object here, and a VB6Variant is judged by what it wraps, even through
    ''' nested wrappers. Only strings and value types are non-objects, so arrays and class instances
    ''' return True.
    ''' </summary>
    Public Function IsObject6(ByVal value As Object) As Boolean
        If value Is Nothing Then
            Return True
        ElseIf TypeOf value Is VB6Variant Then
            Return IsObject6(DirectCast(value, VB6Variant).Value)
        End If
        If TypeOf value Is String OrElse _
           value.GetType.IsValueType Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Nothing is both Null here and Empty in IsEmpty6, and a VB6Variant answers from its own
    ''' IsNull flag rather than its contents.
    ''' </summary>
    Public Function IsNull6(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return True
        ElseIf TypeOf obj Is VB6Variant Then
            Return DirectCast(obj, VB6Variant).IsNull
        ElseIf TypeOf obj Is DBNull Then
            Return True
        ElseIf VB6Null.Equals(obj) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsEmpty6(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return True
        ElseIf TypeOf obj Is VB6Variant Then
            Return DirectCast(obj, VB6Variant).IsEmpty
        ElseIf VB6Empty.Equals(obj) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region " Conversion of VB6 methods that accept and auto-unbox VB6Variants to Nullable values "
    ''' <summary>
    ''' A Null VB6Variant argument is returned untouched as the result; any other VB6Variant is
    ''' swapped for its Value. A plain Nothing or DBNull is not intercepted and goes on to the VB
    ''' function.
    ''' </summary>
    Public Function Chr6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Chr(CInt(obj)).ToString
    End Function

    Public Function CurDir6(Optional ByVal obj As Object = "") As Object
        If CheckIsNull(obj) Then Return obj
        ' Nothing or zero-length text gives the current drive's directory; otherwise only the
        ' first character is used, so "D:\Work" asks for drive D.
        If obj Is Nothing OrElse obj.ToString.Length = 0 Then
            Return CurDir()
        Else
            Return CurDir(CStr(obj).Chars(0))
        End If
    End Function

    Public Function Environ6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        ' A string is looked up as a variable name; anything else is converted to Integer and used
        ' as a position in the environment table.
        If TypeOf obj Is String Then
            Return Environ(obj.ToString)
        Else
            Return Environ(CInt(obj))
        End If
    End Function

    Public Function Hex6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Hex(obj)
    End Function

    Public Function LCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return LCase(CStr(obj))
    End Function

    Public Function Left6(ByVal obj As Object, ByVal length As Object) As Object
        ' The text is checked before the length, so a Null in either argument becomes the result.
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(length) Then Return length
        Return Left(CStr(obj), CInt(length))
    End Function

    Public Function LTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return LTrim(CStr(obj))
    End Function

    Public Function Mid6(ByVal obj As Object, ByVal start As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(start) Then Return start
        Return Mid(CStr(obj), CInt(start))
    End Function

    Public Function Mid6(ByVal obj As Object, ByVal start As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(start) Then Return start
        If CheckIsNull(length) Then Return length
        Return Mid(CStr(obj), CInt(start), CInt(length))
    End Function

    Public Function Oct6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Oct(obj)
    End Function

    Public Function Right6(ByVal obj As Object, ByVal length As Object) As Object
        If CheckIsNull(obj) Then Return obj
        If CheckIsNull(length) Then Return length
        Return Right(CStr(obj), CInt(length))
    End Function

    Public Function RTrim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return RTrim(CStr(obj))
    End Function

    Public Function Space6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Space(CInt(obj))
    End Function

    Public Function Trim6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return Trim(CStr(obj))
    End Function

    Public Function UCase6(ByVal obj As Object) As Object
        If CheckIsNull(obj) Then Return obj
        Return UCase(CStr(obj))
    End Function

    ''' <summary>
    ''' Because obj is ByRef, a non-Null VB6Variant is replaced in the caller's variable by its
    ''' Value, which lets the wrapper's later CStr or CInt see the underlying value.
    ''' </summary>
    Private Function CheckIsNull(ByRef obj As Object) As Boolean
        If obj IsNot Nothing AndAlso TypeOf obj Is VB6Variant Then
            Dim value As VB6Variant = DirectCast(obj, VB6Variant)
            If value.IsNull Then
                Return True
            Else
                obj = value.Value
            End If
        End If
        Return False
    End Function
#End Region

End Module
