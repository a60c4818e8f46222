''' <summary>
''' Checks the VB6 runtime helpers: string, format, date and byte-string functions, Null and Empty
''' handling, Variant arithmetic and comparison, bounded arrays under ReDim Preserve, colour and
''' font helpers, LSet and RSet, and Debug.Print output. ErrorNumber runs an action and returns
''' Err.Number if it throws or 0 if it completes, and the other test classes use it to assert on
''' raised errors. Null6 supplies DBNull.Value as the VB Null. The only shared state the tests touch
''' is the global Trace listener collection, and the debug-print test removes its own listener in a
''' Finally.
''' </summary>
Public Class LanguageTests

    <Fact>
    Public Sub StringAndConversionFunctions()
        ' A non-negative number gets a leading space in the sign position, while a negative one
        ' starts with "-".
        Assert.Equal(" 42", Str6(42))
        Assert.Equal("-3.5", Str6(-3.5))
        Assert.Equal("00042.50", Format6(42.5, "00000.00"))
        Assert.Equal("", Format6(DBNull.Value, "@@@"))
        ' vbUnicode widens the string by putting a zero character after each character, and
        ' vbFromUnicode reverses that.
        Dim wide As String = StrConv6("AB", VBA.VbStrConv.vbUnicode)
        Assert.Equal("A" & ChrW(0) & "B" & ChrW(0), wide)
        Assert.Equal("AB", StrConv6(wide, VBA.VbStrConv.vbFromUnicode))
        Assert.Equal("HELLO", StrConv6("hello", VBA.VbStrConv.vbUpperCase))
        ' 2024 is a leap year and 2023 is not, so only the first string is a valid date.
        Assert.True(IsDate6("2024-02-29"))
        Assert.False(IsDate6("2023-02-29"))
        Assert.Equal(#2/29/2024#, CDate6("2024-02-29"))
        Assert.True(IsNumeric6(CVar6("12.5")))
        Assert.Equal("String", TypeName6(CVar6("x")))
        Assert.Equal(VariantType.Integer, VarType6(CVar6(5)))
    End Sub

    <Fact>
    Public Sub NullPropagatesAndEmptyIsBlank()
        ' Null in every operand gives Null, but with any non-Null operand the Null parts join as
        ' empty text.
        Assert.Same(DBNull.Value, Concat6(Null6(), Null6()))
        Assert.Equal("ab", Concat6("a", Null6(), "b"))
        ' A comparison with Null is False, so an If takes its Else path.
        Assert.Equal(False, Equal6(Null6(), 1))
        Assert.Equal(False, NotEqual6(Null6(), 1))
        ' The string "1" is compared with the number 1 as a number.
        Assert.Equal(True, Equal6("1", 1))
        Assert.True(IsNull6(Null6()))
        Assert.True(IsEmpty6(Nothing))
        Assert.Equal("", CStr6(Nothing))
        Assert.Equal("", FixNullString6(Nothing))
    End Sub

    ''' <summary>
    ''' The VB error number an action raises, or 0.
    ''' </summary>
    Friend Shared Function ErrorNumber(ByVal action As Action) As Integer
        Try
            action()
            Return 0
        Catch ex As Exception
            ' VB sets Err from the exception caught here, so Err.Number is the number that
            ' exception carries.
            Return Err.Number
        End Try
    End Function

    Private Shared Function Null6() As Object
        Return DBNull.Value
    End Function

    <Fact>
    Public Sub ArraysKeepTheirLowerBound()
        ' The arguments are the lower and upper bounds, so this array holds indexes 5 to 7.
        Dim arr As New VB6Array(Of Integer)(5, 7)
        arr(5) = 50
        arr(7) = 70
        Assert.Equal(5, LBound6(arr))
        Assert.Equal(7, UBound6(arr))
        ' ReDim Preserve to 5..9 keeps the existing elements at their indexes.
        RedimPreserve6(arr, 5, 9)
        Assert.Equal(70, arr(7))
        Assert.Equal(9, UBound6(arr))
        ' Indexes just outside 5..9 on either side raise the same error.
        Assert.Equal(9, ErrorNumber(Sub() arr(4) = 1))
        Assert.Equal(9, ErrorNumber(Sub() arr(10) = 1))
        ' Erase resets the elements to their default but keeps the bounds, so arr(5) can still be
        ' read.
        Erase6(arr)
        Assert.Equal(0, arr(5))
        ' An array made with no bounds takes them from ReDim Preserve, and erases or disposes
        ' with nothing in it.
        Dim unset As New VB6Array(Of Integer)()
        Erase6(unset)
        RedimPreserve6(unset, 1, 3)
        unset(3) = 3
        Assert.Equal(3, UBound6(unset))
        Dim fonts As New VB6Array(Of Font)()
        fonts.Dispose()
    End Sub

    <Fact>
    Public Sub ColourHelpersUseOleOrder()
        ' OLE order keeps red in the low byte, so &H123456 is red &H56, green &H34 and blue &H12.
        Assert.Equal(Color.FromArgb(255, 1, 2, 3), RGB6(1, 2, 3))
        Assert.Equal(Color.FromArgb(255, &H56, &H34, &H12), FromOleColor6(&H123456))
        Assert.Equal(&H123456, ToOleColor6(Color.FromArgb(&H56, &H34, &H12)))
        Assert.Equal(Color.FromArgb(255, 255, 0, 0), QBColor6(12))
    End Sub

    <Fact>
    Public Sub FontHelpersMakeChangedFonts()
        Dim f As New Font(FontFamily.GenericSansSerif, 10)
        ' A Font cannot be changed in place, so each helper replaces f with a changed copy and
        ' keeps the styles it does not touch.
        FontChangeBold6(f, True)
        FontChangeSize6(f, 14)
        FontChangeUnderline6(f, True)
        Assert.True(f.Bold)
        Assert.True(f.Underline)
        Assert.Equal(14.0F, f.Size)
        FontChangeBold6(f, False)
        Assert.False(f.Bold)
        Assert.True(f.Underline)
        ' A weight of 700 reads as bold.
        SetFontWeight6(f, 700)
        Assert.True(f.Bold)
    End Sub

    <Fact>
    Public Sub ByteStringFunctions()
        ' Each character counts as two bytes.
        Assert.Equal(8, LenB6("ABCD"))
        ' Starting at byte 3 and taking 2 bytes gives the second character. Likewise, 4 bytes from
        ' the left gives two characters.
        Assert.Equal("B", MidB6("ABCD", 3, 2))
        Assert.Equal(66, AscB6("B"))
        Assert.Equal("AB", LeftB6("ABCD", 4))
    End Sub

    <Fact>
    Public Sub FormatSpeaksVB6DateFormats()
        Dim d As Date = #3/5/2024 2:07:09 PM#
        Assert.Equal("2024-03-05 14:07:09", Format6(d, "yyyy-mm-dd hh:nn:ss"))
        ' mm after h is read as minutes, the same as nn.
        Assert.Equal("2:07 PM", Format6(d, "h:mm AM/PM"))
        Assert.Equal("2:07 p", Format6(d, "h:mm a/p"))
        Assert.Equal("02:07 PM", Format6(d, "hh:mm AMPM"))
        ' q gives the quarter, and March is in the first. w gives the weekday counted from Sunday
        ' as 1, so this Tuesday is 3.
        Assert.Equal("1", Format6(d, "q"))
        Assert.Equal("3", Format6(d, "w"))
        Assert.Equal(Format(d, "Long Time"), Format6(d, "Long Time"))
    End Sub

    <Fact>
    Public Sub LSetAndRSetKeepTheLengthOfTheVariable()
        Dim s As String = "abc"
        ' A longer source is cut to the variable's 3 characters, keeping its left end whether LSet
        ' or RSet is used.
        LSet6(s, "123456")
        Assert.Equal("123", s)
        RSet6(s, "123456")
        Assert.Equal("123", s)
        s = "abcde"
        ' A shorter source is padded with spaces up to the 5 characters: after it for LSet, before
        ' it for RSet.
        LSet6(s, "ab")
        Assert.Equal("ab   ", s)
        s = "abcde"
        RSet6(s, "ab")
        Assert.Equal("   ab", s)
        ' A structure is copied onto another of the same layout.
        Dim customer As New Customer()
        ' Fields are copied by position, so Age lands in Id even though the names differ.
        LSet6(customer, New Person With {.Name = "Ann", .Age = 30})
        Assert.Equal("Ann", customer.Name)
        Assert.Equal(30, customer.Id)
    End Sub

    Private Structure Person
        Public Name As String
        Public Age As Integer
    End Structure

    Private Structure Customer
        Public Name As String
        Public Id As Integer
    End Structure

    <Fact>
    Public Sub VariantsConvertAndCompareAsVB6()
        Assert.Equal("5", CStr6(5))
        Assert.Equal("2.5", CStr6(2.5))
        Assert.Equal(VariantType.Empty, VarType6(New VB6Variant(Nothing)))
        Dim joined As VB6Variant = New VB6Variant("abc") & New VB6Variant(DBNull.Value)
        Assert.Equal(VariantType.String, VarType6(joined))
        Assert.Equal("abc", joined.ToString())
        ' A numeric string plus a number adds as a Double: "3" + 4 = 7.
        Dim sum As VB6Variant = New VB6Variant("3") + New VB6Variant(4)
        Assert.Equal(VariantType.Double, VarType6(sum))
        Assert.Equal("7", sum.ToString())
        Assert.Equal(13, ErrorNumber(Sub() sum = New VB6Variant("abc") + New VB6Variant(4)))
        ' Empty equals both 0 and "", but "x" does not equal Empty.
        Assert.Equal(True, Equal6(VB6Empty, 0))
        Assert.Equal(True, Equal6(VB6Empty, ""))
        Assert.Equal(False, Equal6("x", VB6Empty))
        Assert.Equal("A", ChrB6(65))
        ' A Decimal is a Currency variant: a number of days for a date.
        Dim later As VB6Variant = New VB6Variant(#1/1/2000#) + New VB6Variant(1.5D)
        ' 1/1/2000 plus 1.5 days is noon the next day.
        Assert.Equal(#1/2/2000 12:00:00 PM#, later.ToDate())
        Assert.Equal(#1/3/1900 12:00:00 PM#, New VB6Variant(2.5D).ToDate())
        ' Empty is 0 to a comparison, which gives a Boolean that an If can read.
        Dim blank As New VB6Variant(Nothing)
        Assert.Equal("True", (blank < 5).ToString())
        Assert.Equal("False", (blank >= New VB6Variant(1)).ToString())
        Assert.Equal("True", (blank < "a").ToString())
        ' A power of zero is 1, and a zero divisor raises error 6 whatever holds it.
        Assert.Equal(1.0, CDbl(New VB6Variant(7) ^ 0))
        Assert.Equal(1.0, CDbl(2 ^ blank))
        Assert.Equal(1.0, CDbl(blank ^ New VB6Variant(0)))
        Assert.Equal(6, ErrorNumber(Sub() sum = New VB6Variant(1) / New VB6Variant(0)))
        Assert.Equal(6, ErrorNumber(Sub() sum = 1 / New VB6Variant(0)))
        Assert.Equal(6, ErrorNumber(Sub() sum = blank / New VB6Variant(0)))
    End Sub

    <Fact>
    Public Sub RedimPreserveKeepsTheFirstRankOfTwo()
        ' Two ranks: 1 to 3 and -2 to 2.
        Dim arr As New VB6Array(Of Integer)(1, 3, -2, 2)
        arr(3, 2) = 32
        ' Only the last rank grows here, so arr(3, 2) keeps its value. Changing the first rank
        ' raises an error instead.
        RedimPreserve6(arr, 1, 3, -2, 4)
        Assert.Equal(32, arr(3, 2))
        Assert.Equal(4, arr.UBound(2))
        Assert.Equal(9, ErrorNumber(Sub() RedimPreserve6(arr, 1, 4, -2, 4)))
    End Sub

    <Fact>
    Public Sub DebugPrintWritesTheTextInPrintZones()
        Dim writer As New IO.StringWriter()
        Dim listener As New TextWriterTraceListener(writer)
        ' The listener is removed in the Finally so that later output does not go to this writer.
        Trace.Listeners.Add(listener)
        Try
            DebugPrint6("Total:", New TabInfo(-1), 42)
            DebugPrintLine6()
        Finally
            Trace.Listeners.Remove(listener)
        End Try
        Assert.StartsWith("Total:  42", writer.ToString())
    End Sub

    <Fact>
    Public Sub OleSystemColorsMapBothWays()
        ' System colour codes map to the current SystemColors, and ToOleColor6 maps those colours
        ' back to codes, so a round trip returns the same colour.
        Assert.Equal(SystemColors.Control, FromOleColor6(&H8000000F))
        Assert.Equal(SystemColors.Window, FromOleColor6(&H80000005))
        Assert.Equal(SystemColors.Window, FromOleColor6(ToOleColor6(SystemColors.Window)))
        Assert.Equal(&H80000008, ToOleColor6(SystemColors.WindowText))
    End Sub

End Class
