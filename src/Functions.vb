' Shared helper routines for string editing, reflection, VB6 type mapping and running external
' tools, all in one module so callers can use them without qualification. Most functions stand
' alone. EqualStrings underlies IsAnyOf, which VB6TypeNameToNetType combines with the shared
' VB6ObjectAttributes map. FixNullString feeds EmbedInQuotes. The only module state is that map
' and the cached SDK folder used by FindFrameworkUtility, so the map must be filled before names
' other than the built-in VB6 names can be resolved.
Option Strict On
Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Drawing

Friend Module Functions

#Region "Extensions"

    ''' <summary>
    ''' Both arguments are evaluated before the call, unlike the If operator, so neither branch can
    ''' count on the condition to avoid a side effect or an exception.
    ''' </summary>
    Function IIF(Of T)(ByVal expression As Boolean, ByVal trueValue As T, ByVal falseValue As T) As T
        If expression Then Return trueValue Else Return falseValue
    End Function

    ''' <summary>
    ''' Only the CR+LF pair separates lines, so a lone CR or LF stays inside a line, and consecutive
    ''' separators yield empty entries.
    ''' </summary>
    Function SplitLines(ByVal text As String) As String()
        Return text.Split(New String() {vbCrLf}, StringSplitOptions.None)
    End Function

    ''' <summary>
    ''' Names match case-insensitively, and an unknown name makes Enum.Parse throw
    ''' ArgumentException.
    ''' </summary>
    Function ParseEnum(Of T)(ByVal text As String) As T
        Return CType(System.Enum.Parse(GetType(T), text, True), T)
    End Function

    ''' <summary>
    ''' The index is zero-based, so Choose(1, "a", "b") returns "b", and an out-of-range index
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Function Choose(Of T)(ByVal index As Integer, ByVal ParamArray values As T()) As T
        Return values(index)
    End Function

    ''' <summary>
    ''' Matching goes through the case-insensitive EqualStrings, so IsAnyOf("LONG", "long", "x") is
    ''' True.
    ''' </summary>
    Function IsAnyOf(ByVal search As String, ByVal ParamArray values As String()) As Boolean
        For index As Integer = 0 To values.Length - 1
            If EqualStrings(search, values(index)) Then Return True
        Next
        Return False
    End Function

    Function FixNullString(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Return value
    End Function

    Function FixNullString(ByVal value As Object) As String
        If value Is Nothing Then value = ""
        ' CStr converts non-string values, so a boxed 5 yields "5".
        Return CStr(value)
    End Function

    ''' <summary>
    ''' Removes only the first entry, in enumeration order, whose value is equal. The key is kept
    ''' and removed after the loop because changing a Dictionary during enumeration throws
    ''' InvalidOperationException.
    ''' </summary>
    Function RemoveDictionaryValue(Of K, V)(ByVal dict As Dictionary(Of K, V), ByVal value As V) As Boolean
        Dim key As K = Nothing
        Dim found As Boolean = False

        For Each kvp As KeyValuePair(Of K, V) In dict
            If System.Object.Equals(kvp.Value, value) Then
                key = kvp.Key
                found = True

                Exit For
            End If
        Next

        If found Then dict.Remove(key)

        Return found
    End Function

#End Region

#Region "String"

    Function DeleteBeforeSubstring(ByVal text As String, ByVal substring As String) As String
        Dim index As Integer = text.IndexOf(substring)

        If index >= 0 Then text = text.Substring(index + 1)

        Return text
    End Function

    ''' <summary>
    ''' Suffixes are tried in argument order and only the first match is removed, once; for example,
    ''' DeleteSuffix("Form1.frm", ".frm", ".bas") gives "Form1".
    ''' </summary>
    Function DeleteSuffix(ByVal text As String, ByVal ParamArray suffixes As String()) As String
        For Each suffix As String In suffixes
            If text.EndsWith(suffix) Then Return DeleteFromEnd(text, suffix.Length)
        Next

        Return text
    End Function

    ''' <summary>
    ''' When numChars exceeds the length, the text comes back unchanged, so DeleteFromEnd("ab", 3)
    ''' is "ab".
    ''' </summary>
    Function DeleteFromEnd(ByVal text As String, ByVal numChars As Integer) As String
        If text.Length >= numChars Then text = text.Substring(0, text.Length - numChars)
        Return text
    End Function

    Function ProperCase(ByVal text As String) As String
        ' StrConv capitalizes the first letter of each word and lowercases the rest, so "hELLO
        ' world" becomes "Hello World".
        Return StrConv(text, vbProperCase)
    End Function

    Function StripRedundantWhiteSpaces(ByVal text As String) As String
        ' Trims both ends, then replaces each run of two or more whitespace characters with one
        ' space; a single tab or newline is kept.
        Return Regex.Replace(text.Trim(), "\s{2,}", " ")
    End Function

    Function EqualStrings(ByVal s1 As String, ByVal s2 As String) As Boolean
        ' Ignores case and uses the current culture; two Nothing strings compare equal.
        Return (String.Compare(s1, s2, True) = 0)
    End Function

#Region "Embrace"

    ''' <summary>
    ''' Any of CR, LF or Tab switches EmbedInQuotes from a plain literal to a concatenation
    ''' expression.
    ''' </summary>
    Private ControlCharacters As Char() = New Char() {ChrW(13), ChrW(10), ChrW(9)}

    ''' <summary>
    ''' Builds VB source text for the string: inner quotes are doubled, and control characters
    ''' become ControlChars constants joined with &amp;.
    ''' </summary>
    Function EmbedInQuotes(ByVal text As String, Optional ByVal omitIfEmpty As Boolean = False) As String
        text = FixNullString(text)
        ' With omitIfEmpty, an empty or Nothing input yields "" instead of a pair of quotes.
        If text.Length = 0 AndAlso omitIfEmpty Then Return ""
        text = String.Concat("""", text.Replace("""", """"""), """")

        If text.IndexOfAny(ControlCharacters) >= 0 Then
            ' CrLf is replaced before Cr and Lf so that the pair becomes one constant rather than
            ' two.
            text = text.Replace(vbCrLf, """ & ControlChars.CrLf & """)
            text = text.Replace(vbCr, """ & ControlChars.Cr & """)
            text = text.Replace(vbLf, """ & ControlChars.Lf & """)
            text = text.Replace(vbTab, """ & ControlChars.Tab & """)
            ' Two adjacent control characters leave an empty "" between their constants, which
            ' this drops.
            text = text.Replace(" & """" & ", " & ")
            ' Drops an empty "" at either end; a lone tab goes from "" & ControlChars.Tab & "" to
            ' ControlChars.Tab.
            text = Regex.Replace(text, "^"""" & | & """"$", "")
        End If

        Return text
    End Function

    Function EmbedInParenthesis(ByVal text As String) As String
        Return String.Concat("(", text, ")")
    End Function

    Function Unquote(ByVal text As String) As String
        ' Strips only when both ends hold a quote and the length is at least 2, so a single quote
        ' character is returned unchanged. Doubled quotes inside then collapse, so the literal
        ' "a""b" becomes a"b.
        If text.StartsWith("""") AndAlso text.EndsWith("""") AndAlso text.Length >= 2 Then
            text = text.Substring(1, text.Length - 2).Replace("""""", """")
        End If
        Return text
    End Function

    Function Unquote(ByVal obj As Object) As String
        Return Unquote(obj.ToString())
    End Function

    ''' <summary>
    ''' Without delimiters, the first and last characters are removed whenever there are at least
    ''' two. The right delimiter defaults to the left one, an empty delimiter skips that side's
    ''' check, and unwrapped text comes back as is; DeleteDelimiters("[x]", "[", "]") gives "x".
    ''' </summary>
    Function DeleteDelimiters(ByVal text As String, Optional ByVal leftDelimiter As String = Nothing, Optional ByVal rightDelimiter As String = Nothing) As String
        If leftDelimiter IsNot Nothing Then
            If rightDelimiter Is Nothing Then rightDelimiter = leftDelimiter
            If leftDelimiter.Length > 0 AndAlso Not text.StartsWith(leftDelimiter) Then Return text
            If rightDelimiter.Length > 0 AndAlso Not text.EndsWith(rightDelimiter) Then Return text
        End If

        If text.Length >= 2 Then text = text.Substring(1, text.Length - 2)

        Return text
    End Function

#End Region

#Region "Ampersand"

    Function FilterAmpersands(ByVal text As String) As String
        ' Removes each & that no & follows, so "&File" becomes "File" and "A && B" becomes "A &
        ' B", because only the second of a pair is dropped.
        Return Regex.Replace(text, "&(?!&)", "")
    End Function

#End Region

#Region "Escape"

    Function ArrayToCodeString(ByVal array As String()) As String
        ' Joins with CR, which Regex.Escape then turns into \r, giving single-line text that
        ' CodeStringToArray reverses. An element that itself contains CR comes back as several
        ' elements.
        Dim text As String = String.Join(ChrW(13), array)

        Return Regex.Escape(text)
    End Function

    Function CodeStringToArray(ByVal code As String) As String()
        Dim text As String = Regex.Unescape(code)

        Return text.Split(ChrW(13))
    End Function

#End Region

#End Region

#Region "Custom Attributes"

    ''' <summary>
    ''' Sets attr to the found attribute, or to Nothing, and reports whether one was found.
    ''' </summary>
    Function TryGetCustomAttribute(Of T As Attribute)(ByVal mi As System.Reflection.MemberInfo, ByRef attr As T) As Boolean
        attr = GetCustomAttribute(Of T)(mi)
        Return (attr IsNot Nothing)
    End Function

    Function GetCustomAttribute(Of T As Attribute)(ByVal mi As System.Reflection.MemberInfo) As T
        ' Returns Nothing when the attribute is absent; when it is applied more than once,
        ' Attribute.GetCustomAttribute throws AmbiguousMatchException.
        If Attribute.IsDefined(mi, GetType(T)) Then Return DirectCast(Attribute.GetCustomAttribute(mi, GetType(T)), T)
        Return Nothing
    End Function

    Function GetCustomAttribute(Of T As Attribute)(ByVal asm As System.Reflection.Assembly) As T
        If Attribute.IsDefined(asm, GetType(T)) Then Return DirectCast(Attribute.GetCustomAttribute(asm, GetType(T)), T)
        Return Nothing
    End Function

    Function GetCustomAttribute(Of T As Attribute)(ByVal pi As System.Reflection.ParameterInfo) As T
        If Attribute.IsDefined(pi, GetType(T)) Then Return DirectCast(Attribute.GetCustomAttribute(pi, GetType(T)), T)
        Return Nothing
    End Function

    Function GetCustomAttributes(Of T As Attribute)(ByVal mi As System.Reflection.MemberInfo) As T()
        Return DirectCast(Attribute.GetCustomAttributes(mi, GetType(T)), T())
    End Function

#End Region

#Region "VB6 Types"

    ''' <summary>
    ''' Maps a .NET type to its VB6 naming data. VB6TypeNameToNetType only reads it, so entries must
    ''' exist before the lookups that need them.
    ''' </summary>
    Public ReadOnly VB6ObjectAttributes As New Dictionary(Of Type, VB6ObjectAttribute)

    Function VB6TypeNameToNetType(ByVal typeName As String) As Type
        Dim isArray As Boolean = False
        Dim netType As Type = Nothing

        ' A trailing "()" marks an array, so "Long()" resolves to Integer().
        If typeName.EndsWith("()") Then
            isArray = True
            typeName = DeleteFromEnd(typeName, 2)
        End If

        Select Case typeName.ToLower()
            Case "byte" : netType = GetType(Byte)
            ' Built-in names follow VB6 widths: Integer is 16-bit (Short) and Long is 32-bit
            ' (Integer).
            Case "integer" : netType = GetType(Short)
            Case "long" : netType = GetType(Integer)
            Case "single" : netType = GetType(Single)
            Case "double" : netType = GetType(Double)
            Case "date" : netType = GetType(DateTime)
            Case "string" : netType = GetType(String)
            Case "object", "variant" : netType = GetType(Object)

            Case "font", "stdfont", "ifont"
                netType = GetType(Font)

            Case "ole_color"
                netType = GetType(Color)
            Case "ole_tristate"
                netType = GetType(Integer)
            Case "ole_optexclusive"
                netType = GetType(Boolean)
        End Select

        If netType Is Nothing Then
            ' The first registered entry whose TypeName or AlternateName matches, ignoring case,
            ' wins; its MappingType is preferred over the key type.
            For Each kvp As KeyValuePair(Of Type, VB6ObjectAttribute) In VB6ObjectAttributes
                Dim attr As VB6ObjectAttribute = kvp.Value
                If IsAnyOf(typeName, attr.TypeName, attr.AlternateName) Then

                    If attr.MappingType IsNot Nothing Then
                        netType = attr.MappingType
                    Else
                        netType = kvp.Key
                    End If

                    Exit For
                End If
            Next
        End If

        If netType IsNot Nothing Then
            If isArray Then netType = netType.MakeArrayType()
        End If

        ' Nothing when no built-in or registered name matches.
        Return netType
    End Function

#End Region

#Region "ControlContainer"

    ''' <summary>
    ''' Depth-first search that ignores case. Each child is tested before its own children, so the
    ''' first match in Controls order at any depth is returned. Returns Nothing for a Nothing
    ''' container or when nothing matches.
    ''' </summary>
    Function GetControlByName(ByVal container As Windows.Forms.Control, ByVal name As String) As Windows.Forms.Control
        If container Is Nothing Then Return Nothing

        For Each control As Windows.Forms.Control In container.Controls()
            If control.Name.ToUpper() = name.ToUpper() Then Return control

            Dim subControl As Windows.Forms.Control = GetControlByName(control, name)
            If subControl IsNot Nothing Then Return subControl
        Next

        Return Nothing
    End Function

#End Region

#Region "Reflection"

    Function GetProperty(ByVal obj As Object, ByVal propertyName As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Try
            Dim pi As System.Reflection.PropertyInfo = obj.GetType().GetProperty(propertyName)

            If pi Is Nothing Then Return defaultValue

            Return pi.GetValue(obj, Nothing)

        Catch ex As Exception
            ' Any failure, including a Nothing obj or an ambiguous property name, returns
            ' defaultValue instead of throwing.
            Return defaultValue

        End Try
    End Function

    Function SetProperty(ByVal obj As Object, ByVal propertyName As String, ByVal val As Object) As Boolean
        Try
            Dim pi As System.Reflection.PropertyInfo = Nothing
            Dim tp As Type = obj.GetType()

            While pi Is Nothing OrElse tp Is Nothing
                pi = tp.GetProperty(propertyName, System.Reflection.BindingFlags.DeclaredOnly Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
                tp = tp.BaseType
            End While

            If pi Is Nothing Then Return False

            ' The value is first converted to the property type: Boolean through CBool, enums
            ' through their integer value, and other IConvertible types through
            ' Convert.ChangeType; other values pass through unchanged.
            If pi.PropertyType Is GetType(Boolean) Then
                val = CBool(val)
            ElseIf pi.PropertyType.IsEnum Then
                val = CInt(val)
            ElseIf GetType(IConvertible).IsAssignableFrom(pi.PropertyType) Then
                val = Convert.ChangeType(val, pi.PropertyType)
            End If

            pi.SetValue(obj, val, Nothing)

            Return True

        Catch ex As Exception
            ' Any exception becomes False, so callers learn only whether the assignment succeeded.
            Return False

        End Try
    End Function

    Function InvokeMethod(ByVal obj As Object, ByVal methodName As String, ByVal ParamArray args As Object()) As Object
        ' Unlike GetProperty and SetProperty, exceptions from the lookup or the call reach the
        ' caller.
        Return obj.GetType().InvokeMember(methodName, System.Reflection.BindingFlags.InvokeMethod, Nothing, obj, args)
    End Function

    Function IsPrimitiveType(ByVal value As Object) As Boolean
        ' True for Nothing, for strings and for CLR primitives such as Integer, Boolean or Char;
        ' Decimal and DateTime are not primitive and give False.
        If value IsNot Nothing AndAlso Not (TypeOf value Is String) AndAlso Not value.GetType().IsPrimitive Then Return False
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Counts weekNumber * 7 days into the current year by subtracting whole months until the rest
    ''' fits. For week 5 that is 35 days: January's 31 leaves 4, which fits in February, giving
    ''' February 4. Week 13 is handled separately as January 6 of the next year.
    ''' </summary>
    Function GetDateFromWeekNumber(ByVal weekNumber As Short) As DateTime
        Dim numDays As Integer = weekNumber * 7
        Dim month As Integer = 1
        Dim day As Integer
        Dim year As Integer = Now.Year

        If weekNumber = 13 Then Return New Date(year + 1, 1, 6)

        For month = 1 To 12
            day = Date.DaysInMonth(year, month)

            If numDays - day <= 0 Then Exit For

            numDays -= day
        Next

        Return New Date(year, month, numDays)
    End Function

#Region "Applications"

    ''' <summary>
    ''' Cached SDK bin folder. It stays Nothing while the registry lookup fails, so the lookup runs
    ''' again on each call.
    ''' </summary>
    Dim sdkFolder As String = Nothing

    Function FindFrameworkUtility(ByVal exeName As String) As String

        If sdkFolder Is Nothing Then
            Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\VisualStudio\8.0")
            If rk IsNot Nothing Then
                Dim path As String = rk.GetValue("InstallDir", "").ToString()
                If path.Length > 0 Then
                    ' Three GetDirectoryName calls climb from InstallDir. For a value with a
                    ' trailing separator such as C:\A\B\C\, the first call only drops the
                    ' separator, giving C:\A followed by the SDK suffix.
                    sdkFolder = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(path))) & "\SDK\v2.0\Bin\"
                End If
                rk.Close()
            End If
        End If

        If sdkFolder IsNot Nothing Then
            Dim fullName As String = sdkFolder & exeName

            If System.IO.File.Exists(fullName) Then Return fullName
        End If

        ' An empty string, not Nothing, signals that the utility was not found.
        Return ""

    End Function

    ''' <summary>
    ''' Returns Integer.MinValue for an empty path and resolves relative paths against the
    ''' application folder. Only standard output is captured into outputText.
    ''' </summary>
    Function RunExecutable(ByVal exePath As String, ByVal command As String, Optional ByRef outputText As String = Nothing) As Integer

        If String.IsNullOrEmpty(exePath) Then Return Integer.MinValue

        If Not System.IO.Path.IsPathRooted(exePath) Then exePath = System.IO.Path.Combine(My.Application.Info.DirectoryPath, exePath)

        Using p As New System.Diagnostics.Process
        p.StartInfo = New System.Diagnostics.ProcessStartInfo(exePath, command)

        p.StartInfo.UseShellExecute = False
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.RedirectStandardOutput = True

        p.Start()

        ' Output is read to the end before WaitForExit, because waiting first can block forever
        ' once the child fills the redirected output buffer.
        Using sr As System.IO.StreamReader = p.StandardOutput
            outputText = sr.ReadToEnd()
        End Using

        p.WaitForExit()

        Return p.ExitCode
        End Using
    End Function

#End Region

#Region "Other"

    Function ToDegrees(ByVal radians As Double) As Single
        ' Math.PI radians gives 180.
        Return CSng(radians * 180.0 / Math.PI)
    End Function

#End Region

End Module
