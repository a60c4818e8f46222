' Emulates byte-oriented string functions by treating every character as two bytes. Byte lengths
' and offsets are halved before calling the character-based runtime functions (Left, Mid, Right,
' InStr, InputString), and character positions are converted back into byte positions. The two
' InstrB6 overloads share one helper, InstrB6Code. IMEStatus6 and Calendar6 report 0. The pointer
' functions always throw NotSupportedException.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

#Disable Warning BC42309 ' XML comment tag is not well-formed.

Public Module VB6ObsoleteMethods

#Region "VB6 obsolete methods"

#Disable Warning IDE1006 ' Naming Styles
	''' <summary>
	''' VB obsolete method You always get back 0
	''' </summary>
	<System.Obsolete("The IMEStatus function isn't supported. The IMEStatus6 replacement method always returns 0. In VB2005, this functionality is replaced by the DefaultImeMode property of most controls and by the ImeMode enumeration, both in the System.Windows.Forms namespace.")>
	Public Function IMEStatus6() As Integer
		' Returning Nothing from an Integer function yields 0, so callers always get 0.
		Return Nothing
	End Function
	''' <summary>
	''' VB obsolete property, you can only set the value 0
	''' </summary>
	<Obsolete("The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")>
	Public Property Calendar6() As Integer
		Get
			' The getter reports 0 whatever value was last assigned, because the setter stores
			' nothing.
			Return Nothing
		End Get
		Set(value As Integer)
			' Zero is accepted silently. Any other value is handed to VB6Errors.UnsupportedMember
			' with the same message as the Obsolete attribute.
			If value <> 0 Then VB6Errors.UnsupportedMember(Nothing, "The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")
		End Set
	End Property
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The AscB function isn't supported. The AscB6 replacement method behaves like Asc, except it returns a Byte value.")>
	Public Function AscB6(text As String) As Byte
		' Masking keeps only the low 8 bits, so CByte cannot overflow. For example, a code of 300
		' gives 300 And 255 = 44.
		Return CByte(Asc(text) And 255)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The ChrB function isn't supported. The ChrB6 replacement method behaves like Chr, except it takes a Byte value. In VB2005, encoding and decoding functions in the System.Text namespace replace this functionality.")>
	Public Function ChrB6(code As Byte) As String
		' Every Byte value (0 to 255) is a valid argument to Chr, so no range check is needed
		' here.
		Return Chr(code)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The InstrB function isn't supported. The InstrB6 replacement method behaves like Instr, except it returns offset in bytes.")>
	Public Function InstrB6(text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		' The default start is byte 1, which maps to character 1 inside InstrB6Code.
		Return InstrB6Code(1, text, search, compare)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The InstrB function isn't supported. The InstrB6 replacement method behaves like Instr, except it returns offset in bytes.")>
	Public Function InstrB6(start As Integer, text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		' The start argument is a byte offset and is converted to a character offset by
		' InstrB6Code.
		Return InstrB6Code(start, text, search, compare)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	Private Function InstrB6Code(start As Integer, text As String, search As String, Optional compare As CompareMethod = CompareMethod.Binary) As Integer
		' Byte start s maps to character (s + 1) \ 2, so bytes 1 and 2 both map to character 1 and
		' byte 3 maps to character 2. The character position found is doubled, so a match at
		' character 3 becomes 6.
		Dim res As Integer = InStr((start + 1) \ 2, text, search, compare) * 2
		' Subtracting one points at the first byte of the matching character (character 3 becomes
		' byte 5). A result of 0 (not found) stays 0.
		If res > 0 Then res -= 1
		Return res
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The LeftB function isn't supported. The LeftB6 replacement method behaves like Left, except it takes the length in bytes instead of characters.")>
	Public Function LeftB6(text As String, length As Integer) As String
		' Odd byte counts round down to whole characters: a length of 5 bytes returns 2
		' characters.
		Return Left(text, length \ 2)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")>
	Public Function LenB6(text As String) As Integer
		' Every character counts as two bytes, so "abc" gives 6.
		Return Len(text) * 2
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")>
	Public Function LenB6([struct] As Object) As Integer
		' The result is the unmanaged (marshaled) size of the structure, which depends on its
		' layout and marshaling attributes rather than on its managed fields.
		Return Marshal.SizeOf([struct])
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")>
	Public Function MidB6(text As String, start As Integer) As String
		' The byte start is converted the same way as in InstrB6Code: byte 5 becomes character 3.
		Return Mid(text, (start + 1) \ 2)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")>
	Public Function MidB6(text As String, start As Integer, length As Integer) As String
		' Both the start and the length are converted to characters: start 5 and length 7 give
		' Mid(text, 3, 3).
		Return Mid(text, (start + 1) \ 2, length \ 2)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The RightB function isn't supported. The RightB6 replacement method behaves like Right, except it takes the length in bytes instead of characters.")>
	Public Function RightB6(text As String, length As Integer) As String
		' Same halving as LeftB6 but counted from the end: a length of 4 bytes returns the last 2
		' characters.
		Return Right(text, length \ 2)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The InputB function isn't supported. The InputB6 replacement method behave like InputString, except it takes the length in bytes instead of characters.")>
	Public Function InputB6(number As Integer, filenum As Integer) As String
		' The arguments are swapped relative to InputString: the byte count comes first here,
		' while InputString takes the file number first.
		Return InputString(filenum, number \ 2)
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Function VarPtr6([var] As Object) As Integer
		' The argument is ignored and the call always fails, so no address value is ever produced.
		Throw New NotSupportedException("The VarPtr function isn't supported.")
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The StrPtr function isn't supported. The StrPtr6 replacement method always throws an exception.")>
	Public Function StrPtr6([var] As String) As Integer
		' The argument is ignored and the call always throws, like VarPtr6.
		Throw New NotSupportedException("The StrPtr function isn't supported.")
	End Function
	''' <summary>
	''' VB obsolete method
	''' </summary>
	<Obsolete("The ObjPtr function isn't supported. The ObjPtr6 replacement method always throws an exception.")>
	Public Function ObjPtr6([var] As Object) As Integer
		' The argument is ignored and the call always throws, like VarPtr6.
		Throw New NotSupportedException("The ObjPtr function isn't supported.")
	End Function
#Enable Warning IDE1006 ' Naming Styles
#End Region

End Module
