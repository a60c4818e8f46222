Imports System.Threading
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Provides methods that mimics the global functions available in VB6.
''' </summary>
Public Module VB6Methods
#Region "App object"
    Private m_App6 As VB6App
    Private m_Screen6 As VB6Screen
    Private m_Forms6 As VB6Forms
    Private m_Clipboard6 As VB6Clipboard
    Private m_Printer6 As VB6Printer
    Private m_Printers6 As VB6Printers
    Private m_Licenses6 As VB6Licenses
    Private dirQueue As New Queue(Of String)

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6App"/> class.
    ''' </summary>
    Public ReadOnly Property App6() As VB6App
        Get
            ' Created on first access and reused after that. The same holds for the other lazy
            ' properties below.
            If (m_App6 Is Nothing) Then
                m_App6 = New VB6App
            End If
            Return m_App6
        End Get
    End Property

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6Screen"/> class.
    ''' </summary>
    Public ReadOnly Property Screen6() As VB6Screen
        Get
            If (m_Screen6 Is Nothing) Then
                m_Screen6 = New VB6Screen
            End If
            Return m_Screen6
        End Get
    End Property

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6Forms"/> class.
    ''' </summary>
    Public Property Forms6() As VB6Forms
        Get
            Return m_Forms6
        End Get
        Friend Set(ByVal Value As VB6Forms)
            m_Forms6 = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6Clipboard"/> class.
    ''' </summary>
    Public ReadOnly Property Clipboard6() As VB6Clipboard
        Get
            If (m_Clipboard6 Is Nothing) Then
                m_Clipboard6 = New VB6Clipboard
            End If
            Return m_Clipboard6
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a singleton instance of the <see cref="VB6Printer"/> class.
    ''' </summary>
    Public Property Printer6() As VB6Printer
        Get
            If (m_Printer6 Is Nothing) Then
                m_Printer6 = New VB6Printer
            End If
            Return m_Printer6
        End Get
        Set(ByVal Value As VB6Printer)
            ' The assigned printer always starts with PrinterObject cleared. Assigning Nothing
            ' throws here.
            m_Printer6 = Value
            m_Printer6.PrinterObject = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6Printers"/> class.
    ''' </summary>
    Public ReadOnly Property Printers6() As VB6Printers
        Get
            If (m_Printers6 Is Nothing) Then
                m_Printers6 = New VB6Printers
            End If
            Return m_Printers6
        End Get
    End Property

    ''' <summary>
    ''' Gets a singleton instance of the <see cref="VB6Licenses"/> class.
    ''' </summary>
    Public ReadOnly Property Licenses6() As VB6Licenses
        Get
            If (m_Licenses6 Is Nothing) Then
                m_Licenses6 = New VB6Licenses
            End If
            Return m_Licenses6
        End Get
    End Property
#End Region

#Region "Program execution"
    ''' <summary>
    ''' Initializes and loads the specified form (or creates a new instance if the
    ''' <paramref name="form"/> argument is null.)
    ''' </summary>
    Public Sub Load6(Of T As {New, Form})(ByRef form As T)
        ' The ByRef argument gives the caller the newly created instance.
        If (form Is Nothing) Then form = New T

        Dim vb6form = TryCast(CObj(form), VB6Form)
        ' Only VB6Form instances run PerformLoad. Other forms are created but not initialized
        ' here.
        If (vb6form Is Nothing = False) Then
            ' This performs initialization
            vb6form.PerformLoad()
        End If
    End Sub

    ''' <summary>
    ''' Unloads the specified form.
    ''' </summary>
    Public Sub Unload6(ByVal form As VB6Form)
        ' Closing is skipped while the application is exiting.
        If (VB6Form.ApplicationIsExiting = False) Then
            form.Close()
        End If
    End Sub

    ''' <summary>
    ''' Unloads the specified form.
    ''' </summary>
    Public Sub Unload6(ByVal form As Object)
        ' Nothing raises the NullReference error, and an object that isn't a Form raises
        ' CantUnload.
        If (form Is Nothing) Then
            ' Refers to the default form instance
            VB6Errors.NullReference(Nothing)
            Return
        End If

        Dim vb6form = TryCast(form, Form)
        If (vb6form Is Nothing) Then
            VB6Errors.CantUnload(Nothing)
        ElseIf TypeOf form Is VB6Form Then
            Unload6(CType(form, VB6Form))
        Else
            vb6form.Close()
        End If
    End Sub

    ''' <summary>
    ''' Pumps the message queue.
    ''' </summary>
    Public Function DoEvents6() As Integer
        ' Pump the message queue
        Application.DoEvents()

        ' Return the number of forms currently loaded
        Return Forms6.Count
    End Function

    ''' <summary>
    ''' Returns the number of seconds since midnight.
    ''' </summary>
    Public Function Timer6() As Single
        ' Single holds about seven significant digits, so near the end of the day the fraction
        ' keeps only about two decimal places.
        Return CSng(DateAndTime.Timer)
    End Function
#End Region

#Region "End of Microsoft documented string functions"
    ''' <summary>
    ''' Generates a RunTime error.
    ''' </summary>
    Public Function CVErr6(ByVal errNumber As Integer) As Object
        ' The error value is returned, not raised.
        Return New VB6Error(errNumber)
    End Function

    ''' <summary>
    ''' Returns an expression converted to a Date.
    ''' </summary>
    Public Function CDate6(ByVal value As Object) As Date
        If (IsNumeric(value)) Then
            Dim serial As Double = CDbl(value)
            ' Adds the serial to a fixed base date as whole and fractional days, so the fraction
            ' becomes the time of day. For example, 1.5 gives the base date plus one day and
            ' twelve hours.
            Return New Date(599264352000000000).AddDays(serial)

        ElseIf (IsDate(value)) Then
            Return CDate(value)

        Else
            ' Worst case, try the formatting IsDate6 takes into account
            value = ReverseDayMonth(value)
            If (value Is Nothing = False AndAlso IsDate(value)) Then
                Return CDate(value)
            End If
        End If

        ' Reached only when the value is neither numeric, nor a date, nor a date after swapping
        ' day and month.
        VB6Errors.TypeMismatch(Nothing)
    End Function

    ''' <summary>
    ''' Returns True if an expression can be converted to a Date; otherwise, it returns False.
    ''' </summary>
    Public Function IsDate6(ByVal value As Object) As Boolean
        ' Nothing is never a date.
        If (value Is Nothing) Then Return False

        ' A VB6Variant is unwrapped so that IsDate sees the wrapped value and not the wrapper.
        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value
        Dim result As Boolean = IsDate(value)

        If (result = False) Then
            ' Worst case, swap day and month and try again
            value = ReverseDayMonth(value)
            If (value Is Nothing = False) Then result = IsDate(value)
        End If

        Return result
    End Function
    ''' <summary>
    ''' Swaps the first two numbers of a three-part date, keeping the separator and any trailing
    ''' time. Both separators must be the same character. For example, "13/05/2020 10:00" becomes
    ''' "05/13/2020 10:00". Returns Nothing when the text has no such pattern.
    ''' </summary>
    Private Function ReverseDayMonth(ByVal value As Object) As String
        Dim match = Regex.Match(Functions.FixNullString(value), "(?<mm>\d+)(?<sep>[/-])(?<dd>\d+)\k<sep>(?<yy>\d+)(?<hh>.*)")
        If (match.Success) Then
            Return String.Format("{1}{0}{2}{0}{3}{4}", _
                match.Groups("sep").Value, match.Groups("dd").Value, _
                match.Groups("mm").Value, match.Groups("yy").Value, _
                match.Groups("hh").Value)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Left-aligns string data within a variable.
    ''' </summary>
    Public Sub LSet6(ByRef [var] As String, ByVal value As String)
        ' The result takes the current length of var, cut or padded. For example, var "abcde" and
        ' value "ab" give "ab   ". A var of Nothing throws here.
        [var] = value.PadRight([var].Length).Substring(0, [var].Length)
    End Sub

    ''' <summary>
    ''' Right-aligns string data within a string variable.
    ''' </summary>
    Public Sub RSet6(ByRef [var] As String, ByVal value As String)
        ' Pads on the left to the current length of var; a longer value keeps its leftmost
        ' characters. For example, var "abcde" and value "ab" give "   ab".
        [var] = value.PadLeft([var].Length).Substring(0, [var].Length)
    End Sub

    ''' <summary>
    ''' Used with user-defined types to copy a variable of one user-defined type to another 
    ''' variable of a different user-defined type.
    ''' </summary>
    ''' <remarks>
    ''' <note type="warning">The copy follows the memory layout, so structures that are laid out
    ''' differently can crash the application.
    ''' </note>
    ''' </remarks>
    <Obsolete("The LSet keyword isn't supported for structures. This replacement method attempts to perform the copy but might crash the application.")> _
    Public Sub LSet6(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
        ' The source is copied through unmanaged memory and read back as TDest. Fields are matched
        ' by byte layout, not by name.
        Dim intptr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(source))
        Marshal.StructureToPtr(source, intptr, False)
        dest = CType(Marshal.PtrToStructure(intptr, GetType(TDest)), TDest)
        Marshal.FreeHGlobal(intptr)
    End Sub
#End Region

#Region "Arithmetic, exponential, and logarithmic functions"
    ''' <summary>
    ''' Returns the absolute value of a variant.
    ''' </summary>
    Public Function Abs6(ByVal value As Boolean) As Integer
        ' CInt(True) is -1 in Visual Basic, so True gives 1 and False gives 0.
        Return Math.Abs(CInt(value))
    End Function
    Public Function Abs6(ByVal value As SByte) As SByte
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Short) As Short
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Integer) As Integer
        ' Math.Abs throws OverflowException for Integer.MinValue, because its positive value
        ' doesn't fit.
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Long) As Long
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Single) As Single
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Double) As Double
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Decimal) As Decimal
        Return Math.Abs(value)
    End Function
#End Region

#Region "String functions"
    ''' <summary>
    ''' Returns a variant (Long) containing the number of characters in an expression.
    ''' </summary>
    Public Function Len6(ByVal value As Object) As Integer
        ' Nothing counts as zero characters. Any other value is measured through ToString, so the
        ' number 123 gives 3.
        If (value Is Nothing) Then Return 0
        Return value.ToString.Length
    End Function
    ''' <summary>
    ''' Returns a variant ( Long) containing the number of characters in an expression.
    ''' </summary>
    Public Function Len6(ByVal value As Char) As Integer
        ' The null character counts as zero length and any other character as one.
        Return Functions.IIF(Asc(value) = 0, 0, 1)
    End Function
    Public Function Len6(ByVal value As ValueType) As Integer
        ' Returns the unmanaged (marshalled) size of the boxed value, which can differ from its
        ' managed size.
        Return System.Runtime.InteropServices.Marshal.SizeOf(CObj(value))
    End Function

    ''' <summary>
    ''' Returns a string or variant of subtype String containing the specified number of characters.
    ''' </summary>
    Public Function String6(ByVal number As Integer, ByVal character As Object) As String
        ' A zero count or a Null character gives an empty string before the character is
        ' inspected.
        If number = 0 OrElse VB6VariantMethods.IsNull6(character) Then Return ""

        ' Unwraps the VB6Variant and repeats the call with the inner value.
        If TypeOf character Is VB6Variant Then Return String6(number, CType(character, VB6Variant).Value)

        If TypeOf character Is Integer Then
            ' An Integer is taken as a character code, so String6(3, 65) gives "AAA". For other
            ' values StrDup repeats only the first character of their text, so "xyz" gives "xxx".
            Return StrDup(number, Chr(CType(character, Integer)))
        Else
            Return StrDup(number, character.ToString())
        End If
    End Function

    ''' <summary>
    ''' Returns a string or variant converted as specified.
    ''' </summary>
    Public Function StrConv6(ByVal value As Object, _
        ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0) As Object

        Dim bytes As [Byte]() = TryCast(value, [Byte]())
        If bytes IsNot Nothing Then
            If convType = VBA.VbStrConv.vbUnicode Then
                ' A byte array with vbUnicode is decoded as ASCII, and the flag is cleared so no
                ' null characters are inserted later. Other byte arrays use the system default
                ' code page.
                value = Encoding.ASCII.GetString(bytes)
                convType = convType And Not VBA.VbStrConv.vbUnicode
            Else
                value = Encoding.Default.GetString(bytes)
            End If

        ElseIf value Is Nothing Then
            ' Nothing is treated as an empty string.
            value = ""
        End If

        Dim str As String = value.ToString()

        If (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            'vbUnicode
            Dim result As New StringBuilder
            For Each c As Char In str
                ' Puts a null character after each character, so "ab" becomes "a", null, "b",
                ' null.
                result.Append(c).Append(ControlChars.NullChar)
            Next
            str = result.ToString
            ' remove vbUnicode
            convType = convType And Not VBA.VbStrConv.vbUnicode

        ElseIf (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            'vbFromUnicode
            Dim result As New StringBuilder
            ' Keeps only the characters at even indexes, which undoes the vbUnicode expansion
            ' above.
            For i As Integer = 0 To str.Length - 1 Step 2
                result.Append(str.Chars(i))
            Next
            str = result.ToString
            ' remove vbFromUnicode
            convType = convType And Not VBA.VbStrConv.vbFromUnicode
        End If

        ' Only the flags still set are passed on to StrConv.
        Return StrConv(str, CType(convType, Microsoft.VisualBasic.VbStrConv), localeID)
    End Function

    ''' <summary>
    ''' Returns a string formatted according to instructions contained in a format String expression.
    ''' </summary>
    Public Function Format6( _
        ByVal expression As Object, _
        Optional ByVal style As String = Nothing, _
        Optional ByVal firstDayOfWeek As Integer = 0, _
        Optional ByVal firstWeekOfYear As Integer = 0) As String

        ' With no style, the trimmed default text is returned. An expression of Nothing throws
        ' here.
        If (style Is Nothing) Then
            ' Return the default string representation, trimmed 
            Return expression.ToString().Trim()
        End If

        If (firstDayOfWeek <> 0 OrElse firstWeekOfYear <> 0) Then
            ' Non-default arguments
            VB6Errors.UnsupportedMember(Nothing, "Format function doesn't support non-default FirstDayOfWeek and FirstWeekOfYear optional arguments")
        End If

        ' Extract only first 3 formats
        Dim formats() As String = Regex.Split(style, "(?<!\\);")
        ' Sections are split on semicolons that aren't escaped with a backslash. style keeps at
        ' most three sections, but formats keeps all of them so the fourth (Null) section can
        ' still be used below.
        style = String.Join(";", formats, 0, Math.Min(formats.Length, 3))

        ' Named formats are matched without regard to case.
        Select Case style.ToLower()
            Case "general number"
                ' Use general format
                Return Format(expression, "")

            Case "currency"
                Return FormatCurrency(expression, -1, _
                    TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

            Case "fixed" ' 123.45
                Return FormatNumber(expression, 2, _
                    TriState.False, TriState.False, TriState.False)

            Case "standard" ' 1,234.56
                Return FormatNumber(expression, 2, _
                    TriState.False, TriState.False, TriState.True)

            Case "percent"
                Return FormatPercent(expression, 2, _
                    TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

            Case "scientific"
                Return Format(expression, "E+00")

            Case "yes/no", "true/false", "on/off"
                ' The words keep the caller's casing, so "Yes/No" returns "Yes" or "No".
                Dim words() As String = style.Split("/"c)

                Try
                    Return Functions.IIF(CBool(expression), words(0), words(1))
                Catch ex As Exception
                    ' This takes care of NULL values that can't be cast to Boolean
                    Return words(1)
                End Try

            Case "." ' Return the decimal separator for the current locale
                Return Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Case "," 'Return the group separator
                Return Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator
        End Select

        ' Count the number of each placeholder that we'll find 
        Dim numChars As Integer = Regex.Matches(style, "(?<!\\)[@&]").Count

        ' A Null value uses the fourth section when there is one, or the second section when there
        ' are two and the style has text placeholders.
        If VB6VariantMethods.IsNull6(expression) Then
            ' NULL values are displayed as a zero-length string,
            ' unless the format includes and 4-th format
            If formats.Length = 4 Then Return formats(3)
            If formats.Length = 2 AndAlso numChars > 0 Then Return formats(1)
            Return ""
        End If

        ' Special processing if there are any @ or & placeholders 
        If numChars > 0 Then
            Dim value As String = CStr(expression)
            Dim emptyChars As String = ""
            ' ChrW(1) marks positions that have no source character. For example, "ab" against
            ' "@@@@" gets two markers.
            If numChars > value.Length Then emptyChars = New String(ChrW(&H1), numChars - value.Length)

            ' If the format contains a '!' then value is padded past the end of string
            If Regex.IsMatch(style, "(?<!\\)!") Then
                ' Pad from the end of string 
                value = value + emptyChars
                style = style.Substring(1)
            Else
                ' Pad from the beginning of string 
                value = emptyChars + value
            End If

            Dim sb As New StringBuilder()
            ' Below zero means lowercase, above zero means uppercase, and zero leaves the case as
            ' it is.
            Dim compare As Integer = 0
            Dim index As Integer = 0

            ' Loop through each character in the format 
            For i As Integer = 0 To style.Length - 1
                Select Case style.Chars(i)
                    Case "!"c
                        ' Nothing to do 

                    Case "<"c
                        ' Convert to lowercase after this point 
                        compare = -1

                    Case ">"c
                        ' Convert to uppercase after this point 
                        compare = 1

                    Case "\"c
                        ' Literal prefix specified. Append next character to 
                        ' result without special processing. 
                        i += 1
                        sb.Append(style.Chars(i))
                        Continue For

                    Case "@"c, "&"c
                        ' After padding, value holds at least numChars characters, so index stays
                        ' in range. When value is longer, only its first numChars characters are
                        ' used.
                        Dim s As String = CStr(value.Chars(index))

                        ' A marker becomes a space for "@" and nothing for "&". For example, "ab"
                        ' against "&&&&" gives "ab".
                        If (s = ChrW(&H1)) Then
                            ' Apply the default 
                            s = Functions.IIF(style.Chars(i) = "@"c, " ", "")
                        Else
                            If (compare < 0) Then
                                s = s.ToLower()
                            ElseIf (compare > 0) Then
                                s = s.ToUpper()
                            End If
                        End If

                        sb.Append(s)
                        index += 1

                    Case Else
                        ' Append any literals 
                        sb.Append(style.Chars(i))
                        Continue For

                End Select
            Next

            Return sb.ToString()
        End If

        ' VB6 Format automatically casts numeric strings to numbers
        If (TypeOf expression Is String AndAlso IsNumeric(expression)) Then
            expression = CDbl(expression)
        End If

        If IsNumeric(expression) Then
            Dim value As Double = CDbl(expression)
            ' Handle the negative number separator
            If value < 0 AndAlso formats.Length >= 2 AndAlso formats(1) = "" Then Return "-"

        ElseIf IsDate6(expression) Then ' expression contains dates 
            Dim value As Date = CDate6(expression)
            expression = value

            ' A named format, such as "Long Time", goes to Format as it is.
            If Regex.IsMatch(style, "^(general|long|medium|short) (date|time)$", RegexOptions.IgnoreCase) Then Return Format(value, style)

            ' AMPM, AM/PM or A/P makes h the 12-hour clock, otherwise h uses the 24-hour clock
            If Regex.IsMatch(style, "AMPM|AM/PM|A/P", RegexOptions.IgnoreCase) Then
                ' AMPM is the locale's designator; AM/PM and A/P give the half written in the
                ' style's own case, escaped so that no later rule reads its letters.
                style = Regex.Replace(style, "AMPM", "tt", RegexOptions.IgnoreCase)
                style = Regex.Replace(style, "AM/PM|A/P", Function(m) Regex.Replace(m.Value.Split("/"c)(If(value.Hour < 12, 0, 1)), "(.)", "\$1"), RegexOptions.IgnoreCase)
            Else
                style = style.Replace("h", "H")
            End If

            ' m or mm right after h or hh is the minute, any other m the month: "dd/mm/yyyy hh:mm"
            ' gives "dd/MM/yyyy HH:mm"; n is always the minute.
            style = Regex.Replace(style, "(?<!\\)(?<hour>[hH][^a-zA-Z]*)?m+", _
                Function(m) If(m.Groups("hour").Success AndAlso m.Length - m.Groups("hour").Length <= 2, m.Value, m.Groups("hour").Value & m.Value.Substring(m.Groups("hour").Length).ToUpper()))
            style = Regex.Replace(style, "(?<!\\)n", "m")

            ' ww is always used for the week of year, w for the day of week 
            style = Regex.Replace(style, "(?<!\\)ww", _
                DatePart(DateInterval.WeekOfYear, value).ToString(), RegexOptions.IgnoreCase)
            ' w is the day of the week, Sunday 1.
            style = Regex.Replace(style, "(?<!\\)w", _
                (CInt(value.DayOfWeek) + 1).ToString(), RegexOptions.IgnoreCase)

            ' y is used for the day of year
            style = Regex.Replace(style, "(?<![\\y])y(?!y)", _
                value.DayOfYear.ToString, RegexOptions.IgnoreCase)

            ' q is used for the quarter
            style = Regex.Replace(style, "(?<![\\q])q(?!q)", _
                ((value.Month + 2) \ 3).ToString, RegexOptions.IgnoreCase)
            ' One letter alone would be a .NET standard format
            If style.Length = 1 Then style = "%" & style
        End If

        ' This calls the .NET Framework
        Return Format(expression, style)
    End Function

    Public Function Str6(ByVal value As Object) As String
        If IsDate6(value) Then
            ' Dates get a leading space, the same as positive numbers from Str.
            Return " " & Format(value, "")
        End If
        If IsNumeric(value) Then
            Return Str(value)
        End If
        ' Values that are neither dates nor numbers raise error 13.
        Err.Raise(13, Nothing, "Type mismatch", Nothing, Nothing)
        Return Nothing
    End Function
#End Region

#Region "File system functions"
    ''' <summary>
    ''' Returns a string representing the name of a file, directory, or folder that matches a specified 
    ''' pattern or file attribute, or the volume label of a drive.
    ''' </summary>
    Public Function Dir6(ByVal pathName As String, _
        Optional ByVal attributes As FileAttribute = FileAttribute.Normal) As String

        ' Dir is called first, which starts the enumeration that Dir6() continues.
        Dim retVal = Dir(pathName, attributes)

        ' Clears entries queued by an earlier search so they aren't returned for this one.
        dirQueue.Clear()
        Dim fileName = Path.GetFileName(pathName)
        pathName = Path.GetDirectoryName(pathName)
        If (pathName Is Nothing) Then pathName = ""
        ' A relative folder is resolved to a full path before the drive-root test. An empty folder
        ' stays empty.
        If (pathName.Length > 0) Then pathName = Path.GetFullPath(pathName)

        ' Applies only when directories are requested, the folder isn't a drive root such as "C:"
        ' or "C:\", and the name is a wildcard such as "*.*" or "*.".
        If (attributes And FileAttribute.Directory) <> 0 AndAlso _
            Not Regex.IsMatch(pathName, "^\p{L}:\\?$") AndAlso _
            Regex.IsMatch(fileName, "^\*\.+\*?$") Then
            ' Some versions of Win32 include "." and ".." as directories, but some don't
            dirQueue.Enqueue("..")
            dirQueue.Enqueue(retVal)
            ' Calls then return ".", "..", and then the first match from Dir.
            retVal = "."
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Returns a string representing the next file name that matches the argument, if any
    ''' </summary>
    Public Function Dir6() As String
        ' Queued entries are drained before the enumeration continues.
        If (dirQueue.Count > 0) Then Return dirQueue.Dequeue()
        Return Dir()
    End Function

    ''' <summary>
    ''' Returns a Date indicating the date and time a file was created or last modified.
    ''' </summary>
    Public Function FileDateTime6(ByVal pathName As String) As Date
        ' Directories report their creation time. Files go through FileDateTime.
        If IO.Directory.Exists(pathName) Then
            Return IO.Directory.GetCreationTime(pathName)
        Else
            Return FileDateTime(pathName)
        End If
    End Function
#End Region

#Region "Task-Sharing and Environment functions"
    ''' <summary>
    ''' Activates an application window using its title.
    ''' </summary>
    Public Sub AppActivate6(ByVal title As String, Optional ByVal wait As Boolean = False)
        If wait Then APIWrappers.WaitUntilInputFocus()
        AppActivate(title)
    End Sub

    ''' <summary>
    ''' Activates an application window using its ProcessID.
    ''' </summary>
    Public Sub AppActivate6(ByVal processID As Integer, Optional ByVal wait As Boolean = False)
        ' No wait happens when the target process already owns the foreground window.
        If wait AndAlso APIWrappers.GetForegroundProcessID() <> processID Then
            APIWrappers.WaitUntilInputFocus()
        End If
        AppActivate(processID)
    End Sub
#End Region

#Region "Data type conversion functions"
    ''' <summary>
    ''' Returns a VariantType Long value indicating the subtype of a variable.
    ''' </summary>
    Public Function VarType6(ByVal value As Object) As VariantType
        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value
        ' Nothing maps to Empty.
        If value Is Nothing Then Return VariantType.Empty

        Dim var6 = TryCast(value, IVB6Array)
        If (var6 Is Nothing = False) Then
            Dim t = value.GetType()
            ' The runtime type must be generic with the element type as its first argument. The
            ' result combines the Array flag with the element's VarType.
            Return VariantType.Array Or VB6Variant.GetVarType(t.GetGenericArguments(0))
        End If

        Return VB6Variant.GetVarType(value.GetType())
    End Function

    ''' <summary>
    '''  Returns a string that provides VB6-type information about a variable.
    ''' </summary>
    Public Function TypeName6(ByVal value As Object) As String
        If (value Is Nothing) Then
            ' Nothing is reported as "Nothing", not as a type.
            Return "Nothing"

        Else
            ' Unwrap a VB6Variant before doing anything else
            If TypeOf value Is VB6Variant Then Return TypeName6(CType(value, VB6Variant).Value)

            ' In VB6 class instances were COM Objects, so we support that
            ' in this implementation too
            If value.GetType().IsCOMObject Then
                Return TypeName(value)

            ElseIf value.GetType().IsArray Then
                ' The element type is named recursively with "()" added, so an Int32 array gives
                ' "Long()".
                Return TypeName6(value.GetType().GetElementType()) + "()"

            Else
                ' Return the VB6 type name for this variable
                Return TypeName6(value.GetType())
            End If
        End If
    End Function
    Private Function TypeName6(ByVal type As Type) As String
        ' Handle custom classes marked with the VB6ObjectAttribute
        Dim attr As VB6ObjectAttribute = Nothing
        If Functions.TryGetCustomAttribute(type, attr) Then
            ' The attribute's TypeName must contain a dot. The part after the first dot is
            ' returned, so "Lib.Class" gives "Class".
            Return attr.TypeName.Split("."c)(1)

        Else
            ' CLS system types
            Select Case type.FullName
                ' Int16 and Int32 keep the names of the VB6 types of the same size.
                Case "System.Int16"
                    Return "Integer"
                Case "System.Int32"
                    Return "Long"
                Case "System.DateTime"
                    Return "Date"
                Case "System.Decimal"
                    Return "Currency"
                Case Else
                    ' Anything else
                    Return type.Name
            End Select
        End If
    End Function
#End Region

#Region "VB6 VBA Information functions"
    ''' <summary>
    '''  Creates and returns a reference to an ActiveX Automation object.
    ''' </summary>
    Public Function CreateObject6(ByVal progId As String, Optional ByVal serverName As String = "") As Object
        If String.IsNullOrEmpty(serverName) Then
            ' On the local machine, look first for a type in the client assembly with this ProgID
            VB6Utils.ParseClientAssembly()
            Dim type As Type = Nothing
            ' When no server is given, a local type with the ProgID takes priority over COM
            ' registration.
            If VB6Utils.TypesWithProgID.TryGetValue(progId, type) Then
                Return Activator.CreateInstance(type)
            End If
        End If

        Return CreateObject(progId, serverName)
    End Function

    ''' <summary>
    ''' Returns a Variant containing an array.
    ''' </summary>
    Public Function Array6(ByVal ParamArray args() As Object) As Object
        ' The argument array is returned as it is. With no arguments it is a zero-length Object
        ' array.
        Return args
    End Function

    ''' <summary>
    ''' Returns a Boolean value indicating whether a variable is an array.
    ''' </summary>
    Public Function IsArray6(ByVal value As Object) As Boolean
        ' IVB6Array is tested before unwrapping, because it isn't a .NET array.
        If value IsNot Nothing AndAlso TypeOf value Is IVB6Array Then Return True

        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value

        Return IsArray(value)
    End Function

    ''' <summary>
    ''' ReturnS a Boolean value indicating whether an expression is an error value.
    ''' </summary>
    Public Function IsError6(ByVal value As Object) As Boolean
        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value

        Return IsError(value)
    End Function

    ''' <summary>
    '''  Returns a Boolean value indicating whether an expression refers to an object to which 
    '''  no value is currently assigned.
    ''' </summary>
    Public Function IsNothing6(ByVal value As Object) As Boolean
        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value

        Return IsNothing(value)
    End Function

    ''' <summary>
    ''' Returns a Boolean value indicating whether an expression can be evaluated as a number.
    ''' </summary>
    Public Function IsNumeric6(ByVal value As Object) As Boolean
        If TypeOf value Is VB6Variant Then value = CType(value, VB6Variant).Value

        Return IsNumeric(value)
    End Function
#End Region

#Region "Debugging functions"

    ''' <summary>
    '''  Prints to the Immediate window.
    ''' </summary>
    <Conditional("DEBUG")> _
    Public Sub DebugPrintLine6(ByVal ParamArray args() As Object)
        DebugPrint6(args)
        Debug.WriteLine("")
    End Sub

    ''' <summary>
    '''  Prints to the Immediate window.
    ''' </summary>
    <Conditional("DEBUG")> _
    Public Sub DebugPrint6(ByVal ParamArray args() As Object)
        For Each arg As Object In args
            Dim spc As Integer = 0
            Dim value As String = VB6Utils.PrepareValueForPrint(spc, arg)
            ' At this point spc contains a negative value if the Tab function wasn't used, or the # of spaces 
            ' to advance to the column or Tab position
            If spc <> 0 Then
                If spc < 0 Then
                    ' Handle a call to VB6Printer.Comma(), which simply advances to the next column multiple of 8
                    value = (New String(" "c, 8 - DebugColumn Mod 8))
                ElseIf spc > DebugColumn Then
                    ' When the column is already at or past the Tab position, value is left
                    ' unchanged.
                    value = New String(" "c, spc - DebugColumn)
                End If
            End If

            Debug.Write(value)
            ' Now change the current column position 
            Dim index As Integer = value.LastIndexOf(ChrW(10))
            ' Without a line feed the column moves by the text length. After one, it counts only
            ' the characters following the last line feed, so "ab" + LF + "cd" gives 2.
            If index < 0 Then
                DebugColumn += value.Length
            Else
                ' This takes care of a NewLine character in the text to print
                DebugColumn = value.Length - index - 1
            End If

        Next
    End Sub
    ''' <summary>
    ''' One column counter is kept for the module and is shared by every DebugPrint6 call.
    ''' </summary>
    Private DebugColumn As Integer = 0
#End Region

#Region "Interaction"
    ''' <summary>
    ''' True only while MsgBox6 or InputBox6 is showing a dialog. Finally resets it even when the
    ''' dialog call throws.
    ''' </summary>
    Friend MsgBoxActive As Boolean = False

    ''' <summary>Displays a message in a dialog box, 
    ''' and waits for the user to click a button, and then returns an Integer indicating 
    ''' which button the user clicked.</summary>
    Public Function MsgBox6(ByVal prompt As Object, _
        Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, _
        Optional ByVal title As String = Nothing) As MsgBoxResult

        ' Default title is the app's name
        If title Is Nothing Then title = VB6SpecialMethods.ClientInfo.Title
        Try
            MsgBoxActive = True
            ' Just create a string with carriage returns, and call MsgBox
            Return MsgBox(VB6Utils.GetDisplayString(prompt), buttons, title)
        Finally
            MsgBoxActive = False
        End Try
    End Function

    ''' <summary>Displays a prompt in a dialog box, waits for the user to input 
    ''' text or click a button, and returns a String containing the contents of the text box.</summary>
    Public Function InputBox6(ByVal prompt As String, _
        Optional ByVal title As String = Nothing, _
        Optional ByVal defaultResponse As String = "", _
        Optional ByVal xpos As Integer = -1, _
        Optional ByVal ypos As Integer = -1) As String

        ' Defaults title is the app's name
        If (title Is Nothing) Then title = VB6SpecialMethods.ClientInfo.Title

        Try
            MsgBoxActive = True
            ' A lone CR becomes CRLF, so "a" + CR + "b" gives "a" + CRLF + "b". Existing CRLF
            ' pairs are left as they are.
            prompt = ConvertCR(prompt)
            ' The position is used only when both coordinates are zero or more. They are given in
            ' twips and converted to pixels.
            If xpos >= 0 AndAlso ypos >= 0 Then
                ' Position is expressed in twips
                Dim pt As Point = VB6Utils.TwipsToPixelPoint(xpos, ypos)
                Return InputBox(prompt, title, defaultResponse, pt.X, pt.Y)
            End If
            Return InputBox(prompt, title, defaultResponse, -1, -1)
        Finally
            MsgBoxActive = False
        End Try
    End Function
#End Region

#Region "Intrinsic Picture functions"

    Private Function ConvertCR(ByVal text As String) As String
        Return Regex.Replace(text, "\r(?!\n)", Chr(13) & Chr(10))
    End Function

    ''' <summary>Saves a Picture (or bitmap) to the specified file.</summary>
    Public Sub SavePicture6(ByVal img As Image, ByVal filename As String)
        If (img Is Nothing) Then
            VB6Errors.InvalidPropertyValue(Nothing)
        End If
        ' Always written as a bitmap, whatever the file extension.
        img.Save(filename, ImageFormat.Bmp)
    End Sub

    Public Function LoadPicture6(ByVal filename As String, _
        Optional ByVal size As Object = Nothing, _
        Optional ByVal colorDepth As Object = Nothing, _
        Optional ByVal x As Object = Nothing, _
        Optional ByVal y As Object = Nothing) As Image

        If (String.IsNullOrEmpty(filename)) Then
            ' Return null for null and empty file names
            Return Nothing

        ElseIf size IsNot Nothing OrElse colorDepth IsNot Nothing OrElse _
            x IsNot Nothing OrElse y IsNot Nothing Then

            VB6Errors.UnsupportedMember(Nothing, _
                "The LoadPicture method isn't fully supported. The LoadPicture6 replacement " & _
                "throws an exception if any argument other the FileName is provided.")
        End If

        ' The file is read into memory, so the image holds no lock on it. The MemoryStream stays
        ' open because Image.FromStream needs its stream for the image's lifetime.
        Dim buffer() As Byte = File.ReadAllBytes(filename)
        Dim stream = New IO.MemoryStream(buffer)
        Return Image.FromStream(stream)
    End Function
#End Region
End Module
