''' <summary>
''' Wraps one value with a VariantType tag fixed at construction and gives it the loose typing of
''' the older Basic dialect: arithmetic, concatenation, comparison, truth tests and conversions,
''' each returning a new instance. Most operators come in three shapes: variant with primitive,
''' primitive with variant, and variant with variant. The reversed shape usually forwards to the
''' first, and the variant-with-variant shape unwraps its left Value to a primitive and re-enters
''' the primitive overloads, so the right operand's tag picks the final branch. Each Select-based
''' branch dispatches on Type, lets Null pass through, and raises error 13 through Err for tags it
''' has no case for. Subtraction is built from negation plus addition, and division, integer
''' division, power and the narrower integer comparisons funnel into a few central overloads, so a
''' change there reaches every caller.
''' </summary>
Public Structure VB6Variant
  Implements System.Collections.IEnumerable

  ''' <summary>
  ''' Type is derived once here from the value's runtime type and never recomputed. Type and Value
  ''' are ReadOnly, so every operator returns a new instance rather than changing this one.
  ''' </summary>
  Public Sub New(ByVal value As Object)
    ' Value is assigned before the tag is worked out. The If chain below only decides Type and
    ' never touches Value again, so Type and Value always describe the same object.
    Me.Value = value

    ' Empty and Null are classified before GetType is called on value, so anything IsEmpty6 or
    ' IsNull6 accepts never reaches the type lookup.
    If VB6VariantMethods.IsEmpty6(value) Then
      Me.Type = VariantType.Empty

    ElseIf VB6VariantMethods.IsNull6(value) Then
      Me.Type = VariantType.Null

    Else
      ' Reached only for values neither test accepts. A boxed Int32 gives Integer here and an
      ' Int32() gives Array Or Integer.
      Me.Type = GetVarType(value.GetType())

    End If
  End Sub

  ''' <summary>
  ''' Any IEnumerable value is enumerated directly, so a String yields its characters and an array
  ''' its elements. Otherwise, Nothing or a value IsObject6 rejects raises error 424, and any other
  ''' object raises error 438.
  ''' </summary>
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    ' A String is IEnumerable, so For Each over a String variant walks its Char values rather than
    ' yielding one String. A multi-dimensional array enumerates every element in row-major order,
    ' with the last index changing fastest.
    If TypeOf Value Is System.Collections.IEnumerable Then
      Return CType(Value, System.Collections.IEnumerable).GetEnumerator()

    Else
      ' OrElse short-circuits, so IsObject6 is only asked about a value that is not Nothing.
      If Value Is Nothing OrElse Not VB6VariantMethods.IsObject6(Value) Then
        Err.Raise(424)
      Else
        Err.Raise(438)
      End If

    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Maps a runtime type to its tag. An array combines the Array flag with its element tag, so
  ''' Int32() gives Array Or Integer, and a jagged Int32()() gives the same tag because the inner
  ''' Array flag is already set. The primitive and DateTime tests must stay above the IsValueType
  ''' test, since those types are value types too. Every value type not listed earlier, enums
  ''' included, becomes UserDefinedType.
  ''' </summary>
  Friend Shared Function GetVarType(ByVal ty As System.Type) As VariantType
    ' Rank is not recorded in the tag: Int32() and Int32(,) both give Array Or Integer, because
    ' only GetElementType is inspected.
    If ty.IsArray Then
      Return VariantType.Array Or GetVarType(ty.GetElementType())

    ElseIf ty Is GetType(Boolean) Then
      Return VariantType.Boolean

    ElseIf ty Is GetType(Byte) Then
      Return VariantType.Byte

    ElseIf ty Is GetType(Char) Then
      ' Char gets its own tag, but the Select-based arithmetic operators (+, - and *) have no Char
      ' case, so a Char variant raises error 13 there, and IsNumeric reports False for it.
      Return VariantType.Char

    ElseIf ty Is GetType(Int16) Then
      Return VariantType.Short

    ElseIf ty Is GetType(Int32) Then
      Return VariantType.Integer

    ElseIf ty Is GetType(Int64) Then
      Return VariantType.Long

    ElseIf ty Is GetType(Single) Then
      Return VariantType.Single

    ElseIf ty Is GetType(Double) Then
      Return VariantType.Double

    ElseIf ty Is GetType(Decimal) Then
      ' Decimal is tagged Currency, which is why the arithmetic branches test Currency and Decimal
      ' together.
      Return VariantType.Currency

    ElseIf ty Is GetType(String) Then
      Return VariantType.String

    ElseIf ty Is GetType(DateTime) Then
      Return VariantType.Date

    ElseIf GetType(Exception).IsAssignableFrom(ty) Then
      Return VariantType.Error

    ElseIf ty.IsValueType Then
      Return VariantType.UserDefinedType

    ElseIf ty Is GetType(DBNull) Then
      Return VariantType.Null

    ElseIf ty Is GetType(VB6Variant) Then
      Return VariantType.Variant

    Else
      ' Any other reference type, such as a collection or a class instance, is tagged Object. Such
      ' values fall to Case Else in the Select-based operators and raise error 13.
      Return VariantType.Object
    End If
  End Function

  ''' <summary>
  ''' Int32.TryParse uses integer style and the current culture. "12" passes, while "12.0", "1e3"
  ''' and anything beyond the Int32 range fail.
  ''' </summary>
  Private Shared Function IsInteger(ByVal text As String) As Boolean
    ' The parsed number is thrown away; only success matters, and callers convert the text again
    ' with CInt. Integer style allows surrounding spaces and a leading sign, so " -5 " passes.
    Dim d As Int32 = 0
    Return Int32.TryParse(text, d)
  End Function

  Private Shared Function IsDouble(ByVal text As String) As Boolean
    Dim d As Double = 0
    Return Double.TryParse(text, d)
  End Function

  ''' <summary>
  ''' Empty renders as "" and Null as the word "Null", which is why concatenation tests for both
  ''' before calling this. The "&gt;= Array" test catches every array tag, because Array is the
  ''' highest VariantType flag and all element tags are below it.
  ''' </summary>
  Public Overrides Function ToString() As String
    If Me.Type = VariantType.Empty Then
      Return ""

    ElseIf Me.Type = VariantType.Null Then
      Return "Null"

    ElseIf Me.Type >= VariantType.Array Then
      Err.Raise(13)

    Else
      ' Other values use their own ToString, so numbers and dates follow the current culture.
      Return Me.Value.ToString()
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Returns the tag exactly as the constructor set it. An array tag still carries the Array bit,
  ''' so a caller comparing against a plain element tag must mask that bit off first.
  ''' </summary>
  Friend ReadOnly Property VarType() As VariantType
    Get
      Return Type
    End Get
  End Property

  ''' <summary>
  ''' Currency, Boolean and Byte count as numeric. A String counts when Double.TryParse accepts it
  ''' under the current culture. Dates, Empty and Null do not count.
  ''' </summary>
  Friend ReadOnly Property IsNumeric() As Boolean
    Get
      ' The numeric list matches the set of tags the arithmetic Selects treat as numbers. Char,
      ' Date, Object, Error, UserDefinedType and array tags fall to Case Else.
      Select Case Me.Type
        Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, _
             VariantType.Currency, VariantType.Boolean, VariantType.[Decimal], VariantType.Byte, VariantType.Long
          Return True

        Case VariantType.String
          ' Only TryParse's success decides the answer, so "12", " 12 " and "1e3" count as
          ' numeric, while "abc" does not.
          Dim cv As String = CStr(Me.Value)
          Dim d As Double = 0
          Return Double.TryParse(cv, d)

        Case Else
          Return False

      End Select
    End Get
  End Property

  ''' <summary>
  ''' Tests only the Array flag bit, so an array of any element type counts.
  ''' </summary>
  Friend ReadOnly Property IsArray() As Boolean
    Get
      Return (Me.Type And VariantType.Array) <> 0
    End Get
  End Property

  Friend ReadOnly Property IsEmpty() As Boolean
    Get
      Return Me.Type = VariantType.Empty
    End Get
  End Property

  Friend ReadOnly Property IsNull() As Boolean
    Get
      Return Me.Type = VariantType.Null
    End Get
  End Property

  ''' <summary>
  ''' Type is Error only when the runtime type is Exception or a subclass, so this reports whether
  ''' the variant holds an exception object.
  ''' </summary>
  Friend ReadOnly Property IsError() As Boolean
    Get
      Return Me.Type = VariantType.Error
    End Get
  End Property

  ''' <summary>
  ''' Numbers come back as Double. Strings go through CDbl, which throws for unparsable text instead
  ''' of going through Err. Dates give whole days since 1900-01-01, with the time of day dropped.
  ''' </summary>
  Public Function ToNumber() As Double
    ' Currency and Decimal go through CDbl, so digits beyond Double precision (about 15
    ' significant digits) are lost when such a value is read back as a number.
    Select Case Me.Type
      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, _
           VariantType.Currency, VariantType.Boolean, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        ' CDbl(True) is -1, so a Boolean True gives -1.0 here, matching the -1 that arithmetic and
        ' comparisons use for True.
        Return CDbl(Me.Value)

      Case VariantType.Date
        ' TimeSpan.Days truncates toward zero. So 1900-01-03 18:00 gives 2, and 1899-12-31 12:00
        ' gives 0, not -1.
        Return CDate(Me.Value).Subtract(New DateTime(1900, 1, 1)).Days

      Case VariantType.String
        ' Unlike IsNumeric, this path does not test the text first. A caller that needs error 13
        ' instead of a thrown conversion exception has to check IsNumeric before calling.
        Return CDbl(Me.Value)

      Case Else
        ' Empty, Null, Char, Object, Error and array tags land here, so ToNumber of Empty raises
        ' error 13 rather than returning 0. The narrowing conversions and the date comparisons
        ' that call ToNumber inherit this.
        Err.Raise(13)

    End Select

    Return 0
  End Function

  ''' <summary>
  ''' Numbers count days from 1900-01-01, and any fraction becomes the time of day: 2.5 gives
  ''' 1900-01-03 12:00. Only whole days round-trip with ToNumber, since ToNumber drops the time.
  ''' </summary>
  Public Function ToDate() As DateTime
    Select Case Me.Type
      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, _
           VariantType.Currency, VariantType.Boolean, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        ' True adds -1 day, giving 1899-12-31, and Double 0.25 gives 1900-01-01 06:00. A count
        ' outside DateTime's range makes AddDays throw ArgumentOutOfRangeException.
        Return New DateTime(1900, 1, 1).AddDays(CDbl(Me.Value))

      Case VariantType.Date
        Return CDate(Me.Value)

      Case VariantType.String
        ' Text goes to CDate6 unchanged, so numeric text such as "2" is not read as a day count
        ' here. The narrowing DateTime conversion tests IsNumeric first and would give 1900-01-03
        ' for the same text.
        Return VB6Methods.CDate6(Me.Value)

      Case Else
        ' Empty lands here too, so ToDate has no default date for an unset variant.
        Err.Raise(13)

    End Select

    Return New DateTime(1900, 1, 1)
  End Function

  ''' <summary>
  ''' Uses the same day count as ToNumber's Date case, so date comparisons put both sides on one
  ''' scale.
  ''' </summary>
  Private Shared Function ToNumber(ByVal value As DateTime) As Double
    ' 1900-01-01 00:00 gives 0 and 1899-12-31 00:00 gives -1, so dates before the base day count
    ' negatively in whole days.
    Return value.Subtract(New DateTime(1900, 1, 1)).Days
  End Function

  ''' <summary>
  ''' rank is 1-based as in the older dialect and maps to the 0-based .NET dimension, so rank 1
  ''' reads dimension 0. A rank beyond the array's dimensions throws from GetLowerBound. A value
  ''' that is not an array raises error 13 before the cast.
  ''' </summary>
  Public Function LBound(Optional ByVal rank As Int32 = 1) As Int32
    ' The check has to come before the cast, since CType to Array on a non-array Value would throw
    ' InvalidCastException rather than raise error 13.
    If Not IsArray Then
      Err.Raise(13)
    End If

    Dim a As Array = CType(Me.Value, Array)
    ' Ordinary .NET arrays give 0 here, while an array created with other lower bounds reports its
    ' own. A rank of 0 or below becomes a negative dimension index and throws from GetLowerBound,
    ' just as a rank that is too large does.
    Return a.GetLowerBound(rank - 1)
  End Function

  ''' <summary>
  ''' Uses the same 1-based rank mapping as LBound.
  ''' </summary>
  Public Function UBound(Optional ByVal rank As Int32 = 1) As Int32
    If Not IsArray Then
      Err.Raise(13)
    End If

    Dim a As Array = CType(Me.Value, Array)
    ' For Int32(2,4), UBound(1) gives 2 and UBound(2) gives 4. A zero-length Int32() gives -1, one
    ' less than its lower bound.
    Return a.GetUpperBound(rank - 1)
  End Function

  ''' <summary>
  ''' Unary minus widens to a type that can hold the negated value. Boolean and Byte become Short:
  ''' CShort turns True into -1, so -True gives 1. Empty becomes Short 0, String becomes Double, and
  ''' Null stays Null.
  ''' </summary>
  Public Shared Operator -(ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(CShort(0))

      Case VariantType.Boolean
        Return New VB6Variant(CShort(-CShort(var.Value)))

      Case VariantType.Byte
        ' VB promotes a Byte to Short before negating it, so Byte 200 becomes Short -200 with no
        ' overflow.
        Return New VB6Variant(CShort(-CByte(var.Value)))

      Case VariantType.Short
        ' Short -32768 has no positive counterpart within Short, so negating it throws
        ' OverflowException here.
        Return New VB6Variant(CShort(-CShort(var.Value)))

      Case VariantType.Integer
        ' 0 - CInt keeps the result an Integer. Int32.MinValue overflows in the same way that
        ' Short -32768 does above, and the Long case below behaves alike for Int64.MinValue.
        Return New VB6Variant(0 - CInt(var.Value))

      Case VariantType.Long
        Return New VB6Variant(0 - CLng(var.Value))

      Case VariantType.Single
        Return New VB6Variant(-CSng(var.Value))

      Case VariantType.Double
        Return New VB6Variant(-CDbl(var.Value))

      Case VariantType.Currency, VariantType.Decimal
        ' Decimal.Negate flips the sign exactly, and Decimal's range is symmetric, so no value can
        ' overflow here.
        Return New VB6Variant([Decimal].Negate(CDec(var.Value)))

      Case VariantType.String
        ' Text is negated as a Double, so -"3" gives Double -3, and text that CDbl cannot read
        ' throws from CDbl.
        Return New VB6Variant(-CDbl(var.Value))

      Case Else
        ' Date, Char, Object, Error and array tags raise error 13. Every primitive-minus-variant
        ' overload is built as -var + num, so 5 - dateVariant raises error 13 here.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' This is what "If v Then" and loop conditions call. Null and Empty are False. Any other value
  ''' must turn into text that Boolean.TryParse accepts, which is "True" or "False" in any letter
  ''' case; anything else raises error 13.
  ''' </summary>
  Public Shared Operator IsTrue(ByVal var As VB6Variant) As Boolean
    ' Null and Empty are settled before Value.ToString is called below.
    If var.Type = VariantType.Null OrElse var.Type = VariantType.Empty Then
      Return False
    End If

    Dim b As Boolean = False
    ' The test goes through text, so numeric subtypes never pass. Integer 1 renders as "1", which
    ' Boolean.TryParse rejects, so If on a number raises error 13, while a String "true" is
    ' accepted.
    If Boolean.TryParse(var.Value.ToString(), b) Then
      Return b

    Else
      Err.Raise(13)

    End If

    Return False
  End Operator

  ''' <summary>
  ''' Defined through IsTrue so the two always agree: Null and Empty count as false here, and text
  ''' the Boolean parse rejects raises error 13 here too.
  ''' </summary>
  Public Shared Operator IsFalse(ByVal var As VB6Variant) As Boolean
    If var Then
      Return False
    Else
      Return True
    End If
  End Operator

  ''' <summary>
  ''' Empty turns into True and Null stays Null. A Boolean is inverted logically.
  ''' </summary>
  Public Shared Operator Not(ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(True)

      Case VariantType.Boolean
        Return New VB6Variant(Not CBool(var.Value))

      Case Else
        ' Other values are negated bitwise as Int32, after CInt rounds half to even. So Not 5 is
        ' -6, and Not 2.5 is Not 2, which is -3.
        Return New VB6Variant(Not CInt(var.Value))
    End Select
  End Operator

  ''' <summary>
  ''' Empty and Null join as nothing, so Null &amp; "x" gives "x". This test has to stay ahead of
  ''' ToString, which renders Null as the word "Null".
  ''' </summary>
  Public Shared Operator &(ByVal var As VB6Variant, ByVal str As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Empty, VariantType.Null
        Return New VB6Variant(str)

      Case Else
        ' An array tag reaches ToString here and raises error 13, so an array cannot be
        ' concatenated.
        Return New VB6Variant(var.ToString() & str)
    End Select
  End Operator

  Public Shared Operator &(ByVal str As String, ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Empty, VariantType.Null
        Return New VB6Variant(str)

      Case Else
        Return New VB6Variant(str & var.ToString())
    End Select
  End Operator

  Public Shared Operator &(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    ' Only two Nulls give Null. If just one side is Null or Empty, that side drops out and the
    ' other side is joined as text.
    If var.Type = VariantType.Null AndAlso var2.Type = VariantType.Null Then
      Return var

    ElseIf var.Type = VariantType.Empty OrElse var.Type = VariantType.Null Then
      ' The String & VB6Variant overload handles var2, so Empty & Integer 5 gives the String "5".
      Return "" & var2

    ElseIf var2.Type = VariantType.Empty OrElse var2.Type = VariantType.Null Then
      Return var & ""

    Else
      ' Both sides go through ToString, so an array on either side raises error 13. Numbers render
      ' in the current culture: Double 1.5 & Integer 2 gives "1.52" where the decimal separator is
      ' a point.
      Return New VB6Variant(var.ToString() + var2.ToString())

    End If
  End Operator

  ''' <summary>
  ''' A Boolean joins arithmetic as a Short where True is -1, so v + True subtracts 1.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' Even v + False builds a new variant under the Int16 widening rules rather than returning v
    ' as it was: Byte 5 + False gives Short 5.
    Return var + CShort(num)
  End Operator

  Public Shared Operator +(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' Byte plus Byte stays Byte, so 200 + 100 overflows in CByte instead of widening. An Empty left
  ''' takes num's type. String text is read with CDbl and the sum is Double: "2" + 3 gives 5.0.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        ' CShort(True) is -1, so True + Byte 1 gives Short 0.
        Return New VB6Variant(CShort(CShort(var.Value) + num))

      Case VariantType.Byte
        Return New VB6Variant(CByte(CByte(var.Value) + num))

      Case VariantType.Short
        Return New VB6Variant(CShort(CShort(var.Value) + num))

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        ' Every Byte converts to Decimal exactly, so a Currency sum loses nothing here.
        Return New VB6Variant([Decimal].Add(CDec(var.Value), CType(num, [Decimal])))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        ' A Date plus a Byte moves forward by whole days and keeps the time of day: 2000-01-01
        ' 12:00 + 3 gives 2000-01-04 12:00.
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        ' Char, Object, Error, UserDefinedType and array tags land here.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' With a Short on the right, Boolean, Byte and Short left values stay Short. A sum past the
  ''' Short range therefore overflows instead of widening to Integer.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(CShort(var.Value) + num))

      Case VariantType.Byte
        ' Byte plus Short widens to Short: Byte 200 + Short 100 gives Short 300, where Byte + Byte
        ' would overflow.
        Return New VB6Variant(CShort(CByte(var.Value) + num))

      Case VariantType.Short
        Return New VB6Variant(CShort(CShort(var.Value) + num))

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        ' num widens to Decimal implicitly, so the sum is exact.
        Return New VB6Variant([Decimal].Add(CDec(var.Value), num))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' With an Int32 on the right, VB widens Boolean, Byte and Short left values to Integer, so the
  ''' result is Integer. Long, floating-point and Currency left values keep their wider type.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        ' True reads as Short -1 and widens to Integer, so True + 1 gives Integer 0.
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Byte
        ' Byte 200 + 100 gives Integer 300 here, because the Byte widens instead of being clamped
        ' back into CByte.
        Return New VB6Variant(CByte(var.Value) + num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        ' Long keeps its own width: Long 1 + 1 gives Long 2.
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        ' In VB, Single plus Integer is Single, so large integers are rounded to Single precision:
        ' Single 0 + 16777217 gives 16777216.
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Add(CDec(var.Value), num))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        ' A negative num moves the date backwards. Date - Integer reaches this line through var +
        ' (0 - num).
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' With an Int64 on the right, Boolean, Byte, Short and Integer left values widen to Long.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        ' Boolean plus Long gives Long, with True counted as -1.
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) + num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        ' In VB, Single plus Long is Single, so the sum carries Single rounding.
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Add(CDec(var.Value), num))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        ' Text is read as a Double, so "1" + 2L gives Double 3 rather than Long 3.
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' With a Single on the right, integer left values give Single and Currency is converted to
  ''' Single. Only a Double left value keeps Double.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) + num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        ' Long plus Single gives Single, so a large Long is rounded to about 7 significant digits.
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        ' Convert.ToSingle rounds the Decimal to Single precision (about 7 significant digits)
        ' before adding.
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) + num)

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        ' A fractional num adds part of a day: + 0.5 adds 12 hours.
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        ' CDbl yields a Double and the Single widens to it, so String + Single is Double.
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' With a Double on the right, every integer, Single and Currency left value produces a Double
  ''' result.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) + num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) + num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) + num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) + num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) + num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) + num)

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        Return New VB6Variant(d.AddDays(num))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) + num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' Integer-like left values are promoted to Decimal and added exactly. Single and Double left
  ''' values convert num to their own float type, so the result stays floating-point.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(num)

      Case VariantType.Boolean
        ' New Decimal(Short) is exact, so True + 0.1D gives Decimal -0.9.
        Return New VB6Variant([Decimal].Add(New [Decimal](CShort(var.Value)), num))

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Add(New [Decimal](CByte(var.Value)), num))

      Case VariantType.Short
        Return New VB6Variant([Decimal].Add(New [Decimal](CShort(var.Value)), num))

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Add(New [Decimal](CInt(var.Value)), num))

      Case VariantType.Long
        Return New VB6Variant([Decimal].Add(New [Decimal](CLng(var.Value)), num))

      Case VariantType.Single
        ' num is rounded to Single first, so Single 0 + 0.1D gives the Single nearest to 0.1, not
        ' an exact tenth.
        Return New VB6Variant(CSng(var.Value) + Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) + Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Add(CDec(var.Value), num))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        ' The Decimal becomes a Double count of days, so 0.5D adds 12 hours.
        Return New VB6Variant(d.AddDays(Convert.ToDouble(num)))

      Case VariantType.String
        ' Text is read as a Double, so "1" + 0.5D gives Double 1.5 rather than a Decimal.
        Return New VB6Variant(CDbl(var.Value) + Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' A numeric left value is added to num as a count of days. A Date on the left adds the whole
  ''' days between 1900-01-01 and num, dropping num's time of day. Example: 2000-01-01 plus
  ''' 1900-01-11 gives 2000-01-11.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty plus a date returns that date unchanged as a Date variant.
        Return New VB6Variant(num)

      Case VariantType.Boolean
        ' CShort(True) is -1, so True plus a date moves it back one day.
        Return New VB6Variant(num.AddDays(CShort(var.Value)))

      Case VariantType.Byte
        Return New VB6Variant(num.AddDays(CByte(var.Value)))

      Case VariantType.Short
        Return New VB6Variant(num.AddDays(CShort(var.Value)))

      Case VariantType.Integer
        Return New VB6Variant(num.AddDays(CInt(var.Value)))

      Case VariantType.Long
        Return New VB6Variant(num.AddDays(CLng(var.Value)))

      Case VariantType.Single
        Return New VB6Variant(num.AddDays(CSng(var.Value)))

      Case VariantType.Double
        Return New VB6Variant(num.AddDays(CDbl(var.Value)))

      Case VariantType.Currency, VariantType.Decimal
        ' The Currency value is converted to Double days, so fractions of a day become a time of
        ' day.
        Return New VB6Variant(num.AddDays(Convert.ToDouble(CDec(var.Value))))

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        Dim t As TimeSpan = num.Subtract(New DateTime(1900, 1, 1))
        ' A date before 1900-01-01 gives a negative count and moves d backwards: 1899-12-25 adds
        ' -7 days.
        Return New VB6Variant(d.AddDays(t.Days))

      Case VariantType.String
        Return New VB6Variant(num.AddDays(CDbl(var.Value)))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator +(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var + num
  End Operator

  ''' <summary>
  ''' Adding text joins it to an Empty or String on the left, and Null stays Null. Any other value
  ''' adds the text as a number, and text that isn't numeric raises error 13.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal str As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty + "5" returns the String "5", not the number 5.
        Return New VB6Variant(str)

      Case VariantType.String
        ' Two Strings join without any numeric reading: "1" + "2" gives "12".
        Return New VB6Variant(CStr(var.Value) + str)

      Case Else
        ' Information.IsNumeric screens the text before CDbl reads it, and the Double overload
        ' then decides the result: Integer 2 + "3" gives Double 5, and a Date + "1" adds one day.
        If Information.IsNumeric(str) Then Return var + CDbl(str)
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' A String on the right is joined as text. Any other subtype goes to VB6Variant + String, where
  ''' only Empty and Null avoid error 13.
  ''' </summary>
  Public Shared Operator +(ByVal str As String, ByVal var As VB6Variant) As VB6Variant
    If var.Type = VariantType.String Then
      Return New VB6Variant(str + CStr(var.Value))
    Else
      ' For a numeric subtype, "3" + Integer 2 reaches the Else branch of VB6Variant + String and
      ' gives Double 5, so text on the left does not force concatenation.
      Return var + str
    End If
  End Operator

  ''' <summary>
  ''' A Null on the right is checked before the left side, so Null wins over every left subtype,
  ''' arrays included. Every other case unwraps the left value to its primitive and calls the
  ''' primitive + VB6Variant overload, which forwards to VB6Variant + primitive. The right operand's
  ''' subtype then picks the branch and the result type.
  ''' </summary>
  Public Shared Operator +(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty + v returns v unchanged with its own tag: Empty + "x" stays the String "x", and
        ' Empty + Byte 3 stays a Byte.
        Return var2

      Case VariantType.Boolean
        ' CShort unwraps the Boolean as -1 or 0, and the Int16 + VB6Variant overload swaps back to
        ' var2 + Short. True + Integer 5 becomes Integer 5 + Short -1, which is Integer 4.
        Return CShort(var.Value) + var2

      Case VariantType.Byte
        Return CByte(var.Value) + var2

      Case VariantType.Short
        Return CShort(var.Value) + var2

      Case VariantType.Integer
        Return CInt(var.Value) + var2

      Case VariantType.Long
        Return CLng(var.Value) + var2

      Case VariantType.Single
        Return CSng(var.Value) + var2

      Case VariantType.Double
        Return CDbl(var.Value) + var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) + var2

      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        ' var2.ToNumber raises error 13 for an Empty right side and reads a Date on the right as
        ' whole days since 1900-01-01.
        Return New VB6Variant(d.AddDays(var2.ToNumber()))

      Case VariantType.String
        ' String + VB6Variant joins when var2 is a String and otherwise adds as numbers: "1" +
        ' Integer 2 gives Double 3.
        Return CStr(var.Value) + var2

      Case Else
        ' Char, Object, Error, UserDefinedType and array tags raise error 13 even when the right
        ' side is a number.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' Subtraction is implemented as addition of the negated right operand, so it follows the
  ''' addition rules for result types.
  ''' </summary>
  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' CShort(True) is -1, which the Int16 overload negates to 1, so v - True adds 1: Integer 4 -
    ' True gives Integer 5.
    Return var - CShort(num)
  End Operator

  ''' <summary>
  ''' num - v is computed as -v + num. Unary minus keeps Null as Null and turns Empty into Short 0,
  ''' so 5 - Empty is 5.
  ''' </summary>
  Public Shared Operator -(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  ''' <summary>
  ''' In VB, negating a Byte yields a Short, so subtracting 200 adds -200 as a Short. A Byte on the
  ''' left is then widened to Short.
  ''' </summary>
  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    ' The most negative value this can produce is -255, which fits in Short.
    Return var + CShort(-num)
  End Operator

  Public Shared Operator -(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    ' num = -32768 has no Short negation, so that input throws OverflowException here.
    Return var + CShort(-num)
  End Operator

  Public Shared Operator -(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    ' 0 - num keeps the operand an Integer, so the Int32 addition rules apply: Integer 10 - 3
    ' becomes 10 + (-3), which is Integer 7.
    Return var + (0 - num)
  End Operator

  Public Shared Operator -(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    ' Computed as -var + num, so 10 - dateVariant raises error 13 in unary minus.
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    ' 0 - num keeps the operand a Long, so Integer 10 - 3L becomes Long 7.
    Return var + (0 - num)
  End Operator

  Public Shared Operator -(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Return var + (-num)
  End Operator

  Public Shared Operator -(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    ' Goes through the Double overload's Date case, so Date - 1.5 moves the date back 36 hours.
    Return var + (-num)
  End Operator

  Public Shared Operator -(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    ' Decimal.Negate is exact, so Currency minus Decimal stays exact.
    Return var + [Decimal].Negate(num)
  End Operator

  Public Shared Operator -(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    ' Integer 3 subtracted from 10D becomes -3 + 10D, which the Decimal overload adds exactly to
    ' give Decimal 7.
    Return -var + num
  End Operator

  ''' <summary>
  ''' The text picks the operand type. "5" passes Int32.TryParse and subtracts as Integer. "5.5" and
  ''' "3000000000" fail it and go through CDbl as Double. Text that neither accepts throws from
  ''' CDbl.
  ''' </summary>
  Public Shared Operator -(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    If IsInteger(num) Then
      Return var - CInt(num)
    Else
      Return var - CDbl(num)
    End If
  End Operator

  Public Shared Operator -(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    If IsInteger(num) Then
      ' Integer text becomes CInt(num) - var, which is -var + CInt(num): "10" - Short 3 gives
      ' Integer 7.
      Return CInt(num) - var
    Else
      Return CDbl(num) - var
    End If
  End Operator

  Public Shared Operator -(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      ' Empty minus x is -x with x's widened type, so Empty - 3 gives Integer -3.
      Case VariantType.Empty
        Return -var2

      Case VariantType.Boolean
        ' CShort(True) - var2 becomes -var2 + Short -1: True - Integer 1 gives Integer -2.
        Return CShort(var.Value) - var2

      Case VariantType.Byte
        Return CByte(var.Value) - var2

      Case VariantType.Short
        Return CShort(var.Value) - var2

      Case VariantType.Integer
        ' CInt(var.Value) - var2 negates var2 first, so a Date on the right raises error 13 in
        ' unary minus. A Date can only be the left operand of a subtraction.
        Return CInt(var.Value) - var2

      Case VariantType.Long
        Return CLng(var.Value) - var2

      Case VariantType.Single
        Return CSng(var.Value) - var2

      Case VariantType.Double
        Return CDbl(var.Value) - var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) - var2

      ' A Date minus any value moves back by the right side's ToNumber days. A Date on the right
      ' therefore counts as whole days since 1900-01-01.
      Case VariantType.Date
        Dim d As DateTime = CDate(var.Value)
        Return New VB6Variant(d.AddDays(-var2.ToNumber()))

      Case VariantType.String
        ' Text on the left goes through String - VB6Variant, which picks Integer or Double from
        ' the text: "10" - Integer 3 gives Integer 7, and "2.5" - Integer 1 gives Double 1.5.
        Return CStr(var.Value) - var2

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' True multiplies as Short -1, so v * True negates v under the Int16 rules: Integer 4 * True
    ' gives Integer -4.
    Return var * CShort(num)
  End Operator

  Public Shared Operator *(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  ''' <summary>
  ''' Byte times Byte stays Byte, so 16 * 16 overflows in CByte. Empty times anything returns the
  ''' Empty value itself. Dates have no case here and raise error 13.
  ''' </summary>
  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(CShort(var.Value) * num))

      Case VariantType.Byte
        Return New VB6Variant(CByte(CByte(var.Value) * num))

      Case VariantType.Short
        ' Short times Byte stays Short, so Short 200 * Byte 200 overflows in CShort at 40000.
        Return New VB6Variant(CShort(CShort(var.Value) * num))

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        ' Every Byte converts to Decimal exactly, so the product keeps Decimal precision.
        Return New VB6Variant([Decimal].Multiply(CDec(var.Value), New [Decimal](num)))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(CShort(var.Value) * num))

      Case VariantType.Byte
        ' Byte times Short widens to Short: Byte 200 * Short 2 gives Short 400.
        Return New VB6Variant(CShort(CByte(var.Value) * num))

      Case VariantType.Short
        Return New VB6Variant(CShort(CShort(var.Value) * num))

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Multiply(CDec(var.Value), New [Decimal](num)))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Byte
        ' Byte times Integer is Integer: Byte 200 * 200 gives Integer 40000.
        Return New VB6Variant(CByte(var.Value) * num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Multiply(CDec(var.Value), New [Decimal](num)))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Byte
        ' Byte times Long is Long, so the overflow limit becomes Int64's.
        Return New VB6Variant(CByte(var.Value) * num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        ' In VB, Single times Long gives Single, so the product carries Single rounding.
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Multiply(CDec(var.Value), New [Decimal](num)))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) * num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        ' The Decimal is rounded to Single precision before multiplying, so the result is Single,
        ' not Decimal.
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) * num)

      Case VariantType.String
        ' CDbl yields a Double and the Single widens to it, so String * Single is Double.
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) * num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) * num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) * num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) * num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) * num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) * num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  ''' <summary>
  ''' Integer-like left values are promoted to Decimal and multiplied exactly. Single and Double
  ''' left values convert num to their own float type.
  ''' </summary>
  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case VariantType.Boolean
        ' New Decimal(Short) is exact, so True * 2.5D gives Decimal -2.5.
        Return New VB6Variant([Decimal].Multiply(New [Decimal](CShort(var.Value)), num))

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Multiply(New [Decimal](CByte(var.Value)), num))

      Case VariantType.Short
        Return New VB6Variant([Decimal].Multiply(New [Decimal](CShort(var.Value)), num))

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Multiply(New [Decimal](CInt(var.Value)), num))

      Case VariantType.Long
        Return New VB6Variant([Decimal].Multiply(New [Decimal](CLng(var.Value)), num))

      Case VariantType.Single
        ' num is rounded to Single before multiplying, so the product carries Single rounding
        ' rather than Decimal precision.
        Return New VB6Variant(CSng(var.Value) * Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) * Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Multiply(CDec(var.Value), num))

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) * Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator *(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  ''' <summary>
  ''' Uses the same Int32-then-Double choice as subtraction: "4" multiplies as Integer, while "4.0"
  ''' multiplies as Double.
  ''' </summary>
  Public Shared Operator *(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    If IsInteger(num) Then
      Return var * CInt(num)
    Else
      Return var * CDbl(num)
    End If
  End Operator

  ''' <summary>
  ''' Multiplication is commutative, so the operands are swapped and passed on.
  ''' </summary>
  Public Shared Operator *(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator

  Public Shared Operator *(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' var2 is never inspected, so Empty times any non-Null value, a Date or text included,
        ' returns Empty.
        Return var

      Case VariantType.Boolean
        Return CShort(var.Value) * var2

      Case VariantType.Byte
        Return CByte(var.Value) * var2

      Case VariantType.Short
        Return CShort(var.Value) * var2

      Case VariantType.Integer
        ' Int32 * VB6Variant swaps back to var2 * Int32, so var2's tag picks the branch: Integer 3
        ' * Empty gives Empty, Integer 3 * Short 2 gives Integer 6, and Integer 3 * Date raises
        ' error 13.
        Return CInt(var.Value) * var2

      Case VariantType.Long
        Return CLng(var.Value) * var2

      Case VariantType.Single
        Return CSng(var.Value) * var2

      Case VariantType.Double
        Return CDbl(var.Value) * var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) * var2

      ' A String on the left reads both Values with CDbl and gives a Double, whatever the right
      ' subtype.
      Case VariantType.String
        ' CDbl reads var2's Value whatever its tag, so a right Value that CDbl cannot read throws
        ' from CDbl rather than raising error 13.
        Return New VB6Variant(CDbl(var.Value) * CDbl(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' All division overloads funnel into the two Double overloads, so / always returns a Double: 7 /
  ''' 2 gives 3.5.
  ''' </summary>
  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    ' CDbl(True) is -1, so True / v divides -1.0 by v.
    Return CDbl(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) / var
  End Operator

  ''' <summary>
  ''' The zero test runs before the Null and Empty checks, so Null / 0 raises error 6 instead of
  ''' returning Null. Empty divided by a nonzero number stays Empty. Every other left value is read
  ''' with CDbl.
  ''' </summary>
  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    If num = 0.0 Then
      ' num = 0.0 also holds for -0.0, so either zero raises error 6.
      Err.Raise(6)
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case Else
        ' CDbl reads Boolean True as -1, so True / 4.0 gives Double -0.25. A Value that CDbl
        ' cannot convert throws from CDbl rather than raising error 13.
        Return New VB6Variant(CDbl(var.Value) / num)

    End Select
  End Operator

  ''' <summary>
  ''' A Null divisor yields Null and an Empty divisor raises error 6. Any other divisor's Value is
  ''' read with CDbl, and a zero raises error 6 too.
  ''' </summary>
  Public Shared Operator /(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' An Empty divisor counts as zero and raises before its Value is read.
        Err.Raise(6)

      Case Else
        ' The divisor is read with CDbl and routed back through VB6Variant / Double, so that
        ' overload's zero test also covers divisors such as Integer 0 or the text "0".
        Return New VB6Variant(num) / CDbl(var.Value)

    End Select

    Err.Raise(13)
    Return Nothing
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Return var / Convert.ToDouble(num)
  End Operator

  Public Shared Operator /(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return Convert.ToDouble(num) / var
  End Operator

  Public Shared Operator /(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    ' Text divisors go through CDbl, so "0" raises error 6 and unparsable text throws from CDbl.
    Return var / CDbl(num)
  End Operator

  Public Shared Operator /(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    ' Text dividends are read as Double, so "7" / Integer 2 gives Double 3.5.
    Return CDbl(num) / var
  End Operator

  ''' <summary>
  ''' Empty / Empty raises error 6. Empty is 0 divided by any other value. Every other left
  ''' value reads both Values with CDbl; a zero divisor raises error 6, as in the Double overload.
  ''' </summary>
  Public Shared Operator /(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        If var2.Type = VariantType.Empty Then
          ' Err.Raise throws, so Empty / Empty never reaches the division below.
          Err.Raise(6)
        End If

        ' Goes through Double / VB6Variant, which raises error 6 when var2 reads as zero: Empty /
        ' Integer 5 gives Double 0.0.
        Return 0.0 / var2

      Case Else
        ' var2's Value is read with CDbl directly, so a String divisor is accepted: Integer 8 /
        ' "4" gives Double 2.
        Return var / CDbl(var2.Value)

    End Select
  End Operator

  ''' <summary>
  ''' Integer-division overloads funnel into the two Int32 overloads. CInt rounds half to even
  ''' before dividing, so 7.5 \ 2 is computed as 8 \ 2 = 4.
  ''' </summary>
  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' CInt(True) is -1, so v \ True negates v as an Integer: 7 \ True gives -7.
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  ''' <summary>
  ''' A zero divisor raises error 11 before the Null check, so Null \ 0 raises as well. The result
  ''' is Int32 whatever the left subtype, because the left value goes through CInt.
  ''' </summary>
  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    If num = 0 Then
      ' The zero test runs ahead of everything, so Empty \ 0 raises error 11 as well.
      Err.Raise(11)
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return var

      Case Else
        ' Integer division truncates toward zero after CInt rounds the left value: -7 \ 2 gives
        ' -3, and Double 6.5 \ 1 gives 6 because CInt rounds 6.5 to the even 6.
        Return New VB6Variant(CInt(var.Value) \ num)

    End Select
  End Operator

  ''' <summary>
  ''' An Empty divisor raises error 11 and a Null divisor yields Null. Any other divisor goes
  ''' through CInt.
  ''' </summary>
  Public Shared Operator \(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Err.Raise(11)

      Case Else
        ' A Value that rounds to zero, such as Double 0.4, reaches \ as 0 and throws
        ' DivideByZeroException from the integer division instead of raising error 11.
        Return New VB6Variant(num \ CInt(var.Value))

    End Select

    Err.Raise(13)
    Return Nothing
  End Operator

  ''' <summary>
  ''' Int64 is narrowed to Int32 here, so an operand outside the Int32 range overflows in CInt.
  ''' </summary>
  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    ' CInt rounds the Single half to even, so v \ 2.5! divides by 2, v \ 3.5! divides by 4, and v
    ' \ 0.4! becomes v \ 0, which raises error 11.
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    ' Convert.ToInt32 also rounds a Decimal half to even, so v \ 2.5D divides by 2.
    Return var \ Convert.ToInt32(num)
  End Operator

  Public Shared Operator \(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return Convert.ToInt32(num) \ var
  End Operator

  Public Shared Operator \(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    ' CInt reads the text as a number and rounds it, so v \ "2.5" divides by 2.
    Return var \ CInt(num)
  End Operator

  Public Shared Operator \(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return CInt(num) \ var
  End Operator

  ''' <summary>
  ''' Empty \ Empty raises error 11, and Empty \ anything else gives Short 0. All other values go
  ''' through CInt on both sides.
  ''' </summary>
  Public Shared Operator \(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        If var2.Type = VariantType.Empty Then
          Err.Raise(11)
        End If

        Return New VB6Variant(CShort(0))

      Case Else
        ' Here a zero divisor comes out of CInt, so Integer 5 \ Double 0.3 throws
        ' DivideByZeroException from \ instead of raising error 11.
        Return New VB6Variant(CInt(var.Value) \ CInt(var2.Value))

    End Select
  End Operator

  ''' <summary>
  ''' The power overloads convert both sides to Double and end in Math.Pow, so ^ always yields a
  ''' Double.
  ''' </summary>
  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    ' CDbl(True) is -1.0, so True ^ v computes (-1) ^ v.
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    If num = 0.0 AndAlso var.Type <> VariantType.Null Then
      ' Any non-Null left value raised to the power 0 gives 1.0 without its Value being read, so
      ' Empty ^ 0 and even an array ^ 0 return 1.
      Return New VB6Variant(1.0)
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty raised to a nonzero power returns the Empty value itself, not 0.
        Return var

      Case Else
        ' Math.Pow signals domain problems with special values rather than errors: (-8) ^ 0.5
        ' gives NaN, and 0 ^ -1 gives positive infinity.
        Return New VB6Variant(Math.Pow(CDbl(var.Value), num))

    End Select
  End Operator

  Public Shared Operator ^(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' An Empty exponent counts as 0, so num ^ Empty is 1 for every num.
        Return New VB6Variant(1.0)

      Case Else
        ' The exponent's Value is read with CDbl, so a text exponent such as "2" is accepted.
        Return New VB6Variant(Math.Pow(num, CDbl(var.Value)))

    End Select

    Err.Raise(13)
    Return Nothing
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Return var ^ Convert.ToDouble(num)
  End Operator

  Public Shared Operator ^(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return Convert.ToDouble(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Return var ^ CDbl(num)
  End Operator

  Public Shared Operator ^(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return CDbl(num) ^ var
  End Operator

  Public Shared Operator ^(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' OrElse keeps CDbl from being called on an Empty var2. The zero test makes Empty ^ 0 give
        ' 1.0, while Empty ^ 2 gives 0.0.
        If var2.Type = VariantType.Empty OrElse CDbl(var2.Value) = 0 Then
          Return New VB6Variant(1.0)
        End If

        Return New VB6Variant(0.0)

      Case Else
        ' Both sides go through CDbl, so "2" ^ Integer 3 gives Double 8.
        Return New VB6Variant(Math.Pow(CDbl(var.Value), CDbl(var2.Value)))

    End Select
  End Operator

  ''' <summary>
  ''' Boolean, Byte, Short and Int32 comparisons all funnel into the Int64 overload through CLng,
  ''' where True compares as -1.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' CLng(True) is -1, so v = True holds only when v reads as -1: Integer 1 = True is False, and
    ' Integer -1 = True is True.
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var = CLng(num)
  End Operator

  Public Shared Operator =(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var = CLng(num)
  End Operator

  ''' <summary>
  ''' The result is a VB6Variant holding a Boolean, or Null when the left side is Null.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty never equals a number through this overload; even Empty = 0 gives False.
        Return New VB6Variant(False)

      Case VariantType.Boolean
        ' CShort(True) is -1, so Boolean True = -1L is True.
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) = num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) = num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) = num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) = num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) = num)

      Case VariantType.Currency, VariantType.Decimal
        ' New Decimal(num) is exact for every Long, so Currency compares with no rounding.
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), New [Decimal](num)) = 0)

      Case VariantType.String
        ' Numeric text is read with CDbl, so "5.0" = 5L is True. Text that CDbl cannot read throws
        ' instead of giving False.
        Return New VB6Variant(CDbl(var.Value) = num)

      Case Else
        ' Date has no case here, so Date = 5 raises error 13.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(False)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) = num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) = num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) = num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) = num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) = num)

      Case VariantType.Currency, VariantType.Decimal
        ' The Decimal is rounded to Single first, so Currency 0.1 = 0.1! compares two Single
        ' roundings and is True.
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) = num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) = num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(False)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) = num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) = num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) = num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) = num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) = num)

      Case VariantType.Double
        ' The comparison is exact, so a Double holding the sum 0.1 + 0.2 does not equal 0.3.
        Return New VB6Variant(CDbl(var.Value) = num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) = num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) = num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  ''' <summary>
  ''' Integer-like left values are compared exactly as Decimal. Single and Double left values
  ''' convert num to their own float type first.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(False)

      Case VariantType.Boolean
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) = 0)

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Compare(New [Decimal](CByte(var.Value)), num) = 0)

      Case VariantType.Short
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) = 0)

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Compare(New [Decimal](CInt(var.Value)), num) = 0)

      Case VariantType.Long
        Return New VB6Variant([Decimal].Compare(New [Decimal](CLng(var.Value)), num) = 0)

      Case VariantType.Single
        ' num is rounded to Single before comparing, so Single 0.1! = 0.1D is True.
        Return New VB6Variant(CSng(var.Value) = Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) = Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), num) = 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) = Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  ''' <summary>
  ''' Only a Date can equal a DateTime. Every numeric and String left value gives False without
  ''' being converted.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(False)

      Case VariantType.Boolean
        Return New VB6Variant(False)

      Case VariantType.Byte
        Return New VB6Variant(False)

      Case VariantType.Short
        Return New VB6Variant(False)

      Case VariantType.Integer
        Return New VB6Variant(False)

      Case VariantType.Long
        Return New VB6Variant(False)

      Case VariantType.Single
        Return New VB6Variant(False)

      Case VariantType.Double
        Return New VB6Variant(False)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(False)

      Case VariantType.Date
        ' DateTime.Compare compares ticks, so two times that differ by any fraction of a second
        ' are unequal.
        Return New VB6Variant(DateTime.Compare(CDate(var.Value), num) = 0)

      Case VariantType.String
        Return New VB6Variant(False)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  ''' <summary>
  ''' Compares the left value's text with num, so formatting decides the result. Integer 5 equals
  ''' "5", but Double 1.5 does not equal "1.50". Number and date text follows the current culture.
  ''' Boolean left values raise error 13.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(False)

      Case VariantType.Byte, VariantType.Short, VariantType.Integer, VariantType.Long, VariantType.Single, _
           VariantType.Double, VariantType.Currency, VariantType.Decimal, VariantType.Date, VariantType.String
        ' Each Value renders with its own ToString: Currency 1.50D keeps its scale and renders as
        ' "1.50" where the separator is a point, so it equals "1.50" but not "1.5".
        Return New VB6Variant(var.Value.ToString() = num)

      Case Else
        ' Boolean, Char, Object, Error and array tags raise error 13.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator =(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var = num
  End Operator

  ''' <summary>
  ''' Null on either side gives Null. A Date left reads the right Value with CDate. A String left
  ''' reads it with CStr, so a number on the right is compared as text. Other left types are
  ''' unwrapped and routed through the primitive overloads.
  ''' </summary>
  Public Shared Operator =(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(VB6VariantMethods.IsEmpty6(var2))

      Case VariantType.Boolean
        ' CShort gives -1 for True and the comparison reaches var2 = -1L, so Boolean True =
        ' Integer -1 is True.
        Return CShort(var.Value) = var2

      Case VariantType.Byte
        Return CByte(var.Value) = var2

      Case VariantType.Short
        Return CShort(var.Value) = var2

      Case VariantType.Integer
        ' Integer 5 = String "5.0" reaches var2 = 5L, whose String case reads the text with CDbl,
        ' so the answer is True. The String-left case below compares text, so "5.0" = Integer 5 is
        ' False.
        Return CInt(var.Value) = var2

      Case VariantType.Long
        Return CLng(var.Value) = var2

      Case VariantType.Single
        Return CSng(var.Value) = var2

      Case VariantType.Double
        Return CDbl(var.Value) = var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) = var2

      Case VariantType.Date
        ' var2's Value goes through CDate rather than ToDate, so a number on the right is not read
        ' as a day count since 1900-01-01.
        Return New VB6Variant(DateTime.Compare(CDate(var.Value), CDate(var2.Value)) = 0)

      Case VariantType.String
        ' CStr turns var2's Value into text, so "5" = Integer 5 is True but "5.0" = Integer 5 is
        ' False.
        Return New VB6Variant(CStr(var.Value) = CStr(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' &lt;&gt; is Not applied to =. Not passes Null through, so a comparison with Null stays Null,
  ''' while a Boolean result is inverted.
  ''' </summary>
  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return Not (var = num)
  End Operator

  Public Shared Operator <>(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    Return Not (var = var2)
  End Operator

  ''' <summary>
  ''' The reverse-operand overloads swap the operator rather than the operands, so num &lt; v is
  ''' computed as v &gt; num.
  ''' </summary>
  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator <(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator <(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator <(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator <(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty counts as 0 here, though = against an Int64 always gives False for Empty: Empty <
        ' 1 is True.
        Return New VB6Variant(0 < num)

      Case VariantType.Boolean
        ' True reads as -1, so True < 0 is True.
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) < num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) < num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) < num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) < num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) < num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), New [Decimal](num)) < 0)

      Case VariantType.String
        ' Numeric text compares by value here: "10" < 9L is False, unlike the String overload,
        ' which compares text.
        Return New VB6Variant(CDbl(var.Value) < num)

      Case Else
        ' Date has no case here, so ordering a Date against a number raises error 13.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 < num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) < num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) < num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) < num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) < num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) < num)

      Case VariantType.Currency, VariantType.Decimal
        ' The Decimal is rounded to Single before comparing, so close Currency values can compare
        ' equal.
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) < num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) < num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 < num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) < num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) < num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) < num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) < num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) < num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) < num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) < num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) < num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Integer 0 widens to Decimal, so the test against num is exact.
        Return New VB6Variant(0 < num)

      Case VariantType.Boolean
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) < 0)

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Compare(New [Decimal](CByte(var.Value)), num) < 0)

      Case VariantType.Short
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) < 0)

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Compare(New [Decimal](CInt(var.Value)), num) < 0)

      Case VariantType.Long
        Return New VB6Variant([Decimal].Compare(New [Decimal](CLng(var.Value)), num) < 0)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) < Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) < Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), num) < 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) < Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  ''' <summary>
  ''' A number is compared with the whole-day count of num, whose time is dropped. Example: 5 &lt;
  ''' 1900-01-06 08:00 is evaluated as 5 &lt; 5, which is False.
  ''' </summary>
  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty against a date gives False without the date being read.
        Return New VB6Variant(False)

      Case VariantType.Boolean
        ' ToNumber gives -1 for True, and 1899-12-31 counts as -1, so True < 1899-12-31 compares
        ' -1 with -1 and is False.
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Byte
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Short
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Integer
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Long
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Single
        ' The left side keeps its fraction while the date side is whole days: 5.5 < 1900-01-06
        ' compares 5.5 with 5 and is False.
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Double
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case VariantType.String
        ' Text is read by ToNumber through CDbl, so "5" < 1900-01-07 compares 5 with 6 and is
        ' True, while non-numeric text throws.
        Return New VB6Variant(var.ToNumber() < ToNumber(num))

      Case Else
        ' A Date on the left has no case here, so two Date values cannot be ordered through this
        ' overload.
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  ''' <summary>
  ''' This compares text, not value: 10 &lt; "9" is True because "10" sorts before "9". Boolean and
  ''' Date left values raise error 13.
  ''' </summary>
  Public Shared Operator <(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty compares as the empty String, which sorts before any non-empty text, so Empty <
        ' "a" is True.
        Return New VB6Variant("" < num)

      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, _
           VariantType.String, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        Return New VB6Variant(var.Value.ToString() < num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var > num
  End Operator

  ''' <summary>
  ''' A String left compares as text with the right Value through CStr. Other left types are
  ''' unwrapped and flipped to var2 &gt; primitive.
  ''' </summary>
  Public Shared Operator <(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' 0 < var2 reaches var2 > 0L, so Empty < 3 is True, while Empty < "abc" reads the text
        ' with CDbl and throws.
        Return 0 < var2

      Case VariantType.Boolean
        Return CShort(var.Value) < var2

      Case VariantType.Byte
        Return CByte(var.Value) < var2

      Case VariantType.Short
        Return CShort(var.Value) < var2

      Case VariantType.Integer
        ' Integer 2 < "10" reaches var2 > 2L, whose String case reads "10" with CDbl, so it is
        ' True. "2" < Integer 10 compares "2" with "10" as text instead and is False.
        Return CInt(var.Value) < var2

      Case VariantType.Long
        Return CLng(var.Value) < var2

      Case VariantType.Single
        Return CSng(var.Value) < var2

      Case VariantType.Double
        Return CDbl(var.Value) < var2

      Case VariantType.Currency, VariantType.Decimal
        ' The Decimal on the left is flipped to var2 > Decimal, so var2's tag decides between
        ' exact Decimal and floating comparison.
        Return CDec(var.Value) < var2

      Case VariantType.String
        ' CStr turns var2's Value into text, so a number on the right is compared as text with the
        ' left String.
        Return New VB6Variant(CStr(var.Value) < CStr(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator >(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator >(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator >(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var > CLng(num)
  End Operator

  Public Shared Operator >(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var < CLng(num)
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty counts as 0, so Empty > -1 is True.
        Return New VB6Variant(0 > num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) > num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) > num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) > num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) > num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) > num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), New [Decimal](num)) > 0)

      Case VariantType.String
        ' Numeric text is read as a number here: "9" > 10L is False, unlike the String overload.
        Return New VB6Variant(CDbl(var.Value) > num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 > num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) > num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) > num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) > num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) > num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) > num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) > num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) > num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 > num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) > num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) > num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) > num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) > num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) > num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) > num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) > num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) > num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 > num)

      Case VariantType.Boolean
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) > 0)

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Compare(New [Decimal](CByte(var.Value)), num) > 0)

      Case VariantType.Short
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) > 0)

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Compare(New [Decimal](CInt(var.Value)), num) > 0)

      Case VariantType.Long
        Return New VB6Variant([Decimal].Compare(New [Decimal](CLng(var.Value)), num) > 0)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) > Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) > Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), num) > 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) > Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  ''' <summary>
  ''' Same day-count rule as for &lt;: 6 &gt; 1900-01-06 08:00 is 6 &gt; 5, which is True.
  ''' </summary>
  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty against a date gives False whatever the date.
        Return New VB6Variant(False)

      Case VariantType.Boolean
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Byte
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Short
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Integer
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Long
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Single
        ' The fraction survives on the left only: 5.5 > 1900-01-06 compares 5.5 with 5 and is
        ' True.
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Double
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case VariantType.String
        Return New VB6Variant(var.ToNumber() > ToNumber(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  ''' <summary>
  ''' Also a text comparison: Integer 9 &gt; "10" is True, because "9" sorts after "1".
  ''' </summary>
  Public Shared Operator >(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' The empty String sorts first, so Empty > any text is False.
        Return New VB6Variant("" > num)

      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, _
           VariantType.String, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        Return New VB6Variant(var.Value.ToString() > num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var < num
  End Operator

  Public Shared Operator >(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' 0 > var2 reaches var2 < 0L, so Empty > -1 is True.
        Return 0 > var2

      Case VariantType.Boolean
        Return CShort(var.Value) > var2

      Case VariantType.Byte
        Return CByte(var.Value) > var2

      Case VariantType.Short
        Return CShort(var.Value) > var2

      Case VariantType.Integer
        Return CInt(var.Value) > var2

      Case VariantType.Long
        Return CLng(var.Value) > var2

      Case VariantType.Single
        Return CSng(var.Value) > var2

      Case VariantType.Double
        Return CDbl(var.Value) > var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) > var2

      Case VariantType.String
        ' Both sides become text through CStr, so "9" > Integer 10 is True.
        Return New VB6Variant(CStr(var.Value) > CStr(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty counts as 0 here: Empty <= 0 is True, though Empty = 0 through the Int64 overload
        ' gives False.
        Return New VB6Variant(0 <= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) <= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) <= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) <= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) <= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case VariantType.Currency, VariantType.Decimal
        ' New Decimal(num) is exact for every Long, so the comparison has no rounding.
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), New [Decimal](num)) <= 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 <= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) <= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) <= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) <= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) <= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) <= num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 <= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) <= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) <= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) <= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) <= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) <= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) <= num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) <= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 <= num)

      Case VariantType.Boolean
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) <= 0)

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Compare(New [Decimal](CByte(var.Value)), num) <= 0)

      Case VariantType.Short
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) <= 0)

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Compare(New [Decimal](CInt(var.Value)), num) <= 0)

      Case VariantType.Long
        Return New VB6Variant([Decimal].Compare(New [Decimal](CLng(var.Value)), num) <= 0)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) <= Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) <= Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), num) <= 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) <= Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty against a date gives False whatever the date.
        Return New VB6Variant(False)

      Case VariantType.Boolean
        ' ToNumber gives -1 for True and 1899-12-31 counts as -1, so True <= 1899-12-31 is True.
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Byte
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Short
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Integer
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Long
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Single
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Double
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case VariantType.String
        Return New VB6Variant(var.ToNumber() <= ToNumber(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty compares as the empty String, so Empty <= any text is True.
        Return New VB6Variant("" <= num)

      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, _
           VariantType.String, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        Return New VB6Variant(var.Value.ToString() <= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator <=(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var >= num
  End Operator

  Public Shared Operator <=(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' 0 <= var2 reaches var2 >= 0L, so Empty <= Integer 0 is True.
        Return 0 <= var2

      Case VariantType.Boolean
        Return CShort(var.Value) <= var2

      Case VariantType.Byte
        Return CByte(var.Value) <= var2

      Case VariantType.Short
        Return CShort(var.Value) <= var2

      Case VariantType.Integer
        Return CInt(var.Value) <= var2

      Case VariantType.Long
        Return CLng(var.Value) <= var2

      Case VariantType.Single
        Return CSng(var.Value) <= var2

      Case VariantType.Double
        Return CDbl(var.Value) <= var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) <= var2

      Case VariantType.String
        ' CStr turns var2's Value into text, so "10" <= Integer 9 compares "10" with "9" and is
        ' True.
        Return New VB6Variant(CStr(var.Value) <= CStr(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
    Return var >= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
    Return var <= CLng(num)
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty counts as 0, so Empty >= 0 is True.
        Return New VB6Variant(0 >= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) >= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) >= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) >= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) >= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), New [Decimal](num)) >= 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 >= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) >= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) >= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) >= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) >= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToSingle(CDec(var.Value)) >= num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 >= num)

      Case VariantType.Boolean
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Byte
        Return New VB6Variant(CByte(var.Value) >= num)

      Case VariantType.Short
        Return New VB6Variant(CShort(var.Value) >= num)

      Case VariantType.Integer
        Return New VB6Variant(CInt(var.Value) >= num)

      Case VariantType.Long
        Return New VB6Variant(CLng(var.Value) >= num)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) >= num)

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(Convert.ToDouble(CDec(var.Value)) >= num)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) >= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As [Decimal]) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        Return New VB6Variant(0 >= num)

      Case VariantType.Boolean
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) >= 0)

      Case VariantType.Byte
        Return New VB6Variant([Decimal].Compare(New [Decimal](CByte(var.Value)), num) >= 0)

      Case VariantType.Short
        Return New VB6Variant([Decimal].Compare(New [Decimal](CShort(var.Value)), num) >= 0)

      Case VariantType.Integer
        Return New VB6Variant([Decimal].Compare(New [Decimal](CInt(var.Value)), num) >= 0)

      Case VariantType.Long
        Return New VB6Variant([Decimal].Compare(New [Decimal](CLng(var.Value)), num) >= 0)

      Case VariantType.Single
        Return New VB6Variant(CSng(var.Value) >= Convert.ToSingle(num))

      Case VariantType.Double
        Return New VB6Variant(CDbl(var.Value) >= Convert.ToDouble(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant([Decimal].Compare(CDec(var.Value), num) >= 0)

      Case VariantType.String
        Return New VB6Variant(CDbl(var.Value) >= Convert.ToDouble(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As [Decimal], ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty against a date gives False whatever the date.
        Return New VB6Variant(False)

      Case VariantType.Boolean
        ' The date side drops its time: Integer 5 >= 1900-01-06 23:59 compares 5 with 5 and is
        ' True.
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Byte
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Short
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Integer
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Long
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Single
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Double
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case VariantType.String
        Return New VB6Variant(var.ToNumber() >= ToNumber(num))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' Empty compares as the empty String, so Empty >= "a" is False.
        Return New VB6Variant("" >= num)

      Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, _
           VariantType.String, VariantType.[Decimal], VariantType.Byte, VariantType.Long
        Return New VB6Variant(var.Value.ToString() >= num)

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  Public Shared Operator >=(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    Return var <= num
  End Operator

  Public Shared Operator >=(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    If var2.Type = VariantType.Null Then
      Return var2
    End If

    Select Case var.Type
      Case VariantType.Null
        Return var

      Case VariantType.Empty
        ' 0 >= var2 reaches var2 <= 0L, so Empty >= Integer -2 is True.
        Return 0 >= var2

      Case VariantType.Boolean
        Return CShort(var.Value) >= var2

      Case VariantType.Byte
        Return CByte(var.Value) >= var2

      Case VariantType.Short
        Return CShort(var.Value) >= var2

      Case VariantType.Integer
        Return CInt(var.Value) >= var2

      Case VariantType.Long
        Return CLng(var.Value) >= var2

      Case VariantType.Single
        Return CSng(var.Value) >= var2

      Case VariantType.Double
        Return CDbl(var.Value) >= var2

      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) >= var2

      Case VariantType.String
        ' CStr turns var2's Value into text, so "9" >= Integer 10 is True.
        Return New VB6Variant(CStr(var.Value) >= CStr(var2.Value))

      Case Else
        Err.Raise(13)
    End Select

    Return Nothing
  End Operator

  ''' <summary>
  ''' Reads Value with CBool directly instead of going through ToNumber.
  ''' </summary>
  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Boolean
    ' CBool follows VB's Boolean conversion, so a numeric Value converts by testing for zero.
    ' Integer 1 gives True here, even though IsTrue rejects the same value with error 13.
    Return CBool(var.Value)
  End Operator

  ''' <summary>
  ''' Numeric targets go through ToNumber as a Double and then round half to even: 2.5 becomes 2 and
  ''' 3.5 becomes 4. Values outside the target range throw OverflowException.
  ''' </summary>
  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Byte
    ' ToNumber gives -1.0 for True, so a Boolean True overflows in CByte. A Date converts to its
    ' day count since 1900-01-01.
    Return CByte(var.ToNumber())
  End Operator

  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Int16
    ' Empty raises error 13 through ToNumber rather than converting to 0.
    Return CShort(var.ToNumber())
  End Operator

  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Int32
    ' A Date converts to whole days since 1900-01-01: 2000-01-01 gives 36524.
    Return CInt(var.ToNumber())
  End Operator

  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Int64
    Return CLng(var.ToNumber())
  End Operator

  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Single
    Return CSng(var.ToNumber())
  End Operator

  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As Double
    ' ToNumber already returns a Double, so text is parsed by ToNumber's CDbl and a Date gives its
    ' day count.
    Return CDbl(var.ToNumber())
  End Operator

  ''' <summary>
  ''' New Decimal(Double) keeps at most 15 significant digits, so going through ToNumber limits the
  ''' result to Double precision.
  ''' </summary>
  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As [Decimal]
    Return New [Decimal](var.ToNumber())
  End Operator

  ''' <summary>
  ''' Numeric values count days from 1900-01-01, matching ToDate. Anything else, text included, is
  ''' passed to CDate6.
  ''' </summary>
  Public Shared Narrowing Operator CType(ByVal var As VB6Variant) As DateTime
    If var.IsNumeric Then
      ' Numeric text counts as numeric here, so "2.5" becomes 1900-01-03 12:00, while ToDate would
      ' pass the same text to CDate6.
      Return New DateTime(1900, 1, 1).AddDays(var.ToNumber())
    Else
      ' A Date is not numeric, so its Value goes to CDate6 as well, as does the raw Value of
      ' Empty, Null or an array.
      Return VB6Methods.CDate6(var.Value)
    End If
  End Operator

  ''' <summary>
  ''' This is widening, so a VB6Variant can be used wherever a String is expected. Null arrives as
  ''' "Null", Empty as "", and an array raises error 13.
  ''' </summary>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As String
    Return var.ToString()
  End Operator

  ''' <summary>
  ''' The widening conversions from primitives tag each value by its runtime type, so a Decimal
  ''' becomes Currency.
  ''' </summary>
  Public Shared Widening Operator CType(ByVal val As Boolean) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Byte) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Int16) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Int32) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Int64) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Single) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Double) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As [Decimal]) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As DateTime) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As String) As VB6Variant
    Return New VB6Variant(val)
  End Operator

  Public Shared Widening Operator CType(ByVal val As Array) As VB6Variant
    ' The runtime type of the array decides the tag: an Int32() gives Array Or Integer, and an
    ' Object() gives Array Or Object.
    Return New VB6Variant(val)
  End Operator

  ''' <summary>
  ''' Shared Empty and Null instances. The struct's fields are ReadOnly, so handing these out cannot
  ''' change them.
  ''' </summary>
  Friend Shared ReadOnly EmptyValue As VB6Variant = New VB6Variant(Nothing)
  ''' <summary>
  ''' GetVarType also maps DBNull to Null, so a DBNull that reaches the type lookup still gets the
  ''' Null tag.
  ''' </summary>
  Friend Shared ReadOnly NullValue As VB6Variant = New VB6Variant(DBNull.Value)

  ''' <summary>
  ''' Type and Value are set together once in the constructor. Code that needs another subtype must
  ''' build a new VB6Variant.
  ''' </summary>
  Friend ReadOnly Type As VariantType
  ''' <summary>
  ''' Every operator reads this through a conversion chosen by Type (CShort, CDec, CDate and so on),
  ''' so the runtime type of Value must stay consistent with the tag the constructor assigned.
  ''' </summary>
  Friend ReadOnly Value As Object
End Structure
