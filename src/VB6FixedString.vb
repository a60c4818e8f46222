''' <summary>
''' Implements a VB6 fixed-size string.
''' </summary>
Public Class VB6FixedString

    'The internal String data
    Private Buffer As String
    'The max lengh of the string
    Private BufferSize As Int32

    ''' <summary>
    ''' The buffer starts as size null characters, so with size 5 Value reads five Chr(0) and
    ''' ValueAsciiZ reads an empty string.
    ''' </summary>
    Public Sub New(ByVal size As Int32)
        bufferSize = size
        Me.Buffer = GetEmptyBuffer(size)
    End Sub

    <System.Runtime.InteropServices.DispId(0)> _
    Public Property Value() As String
        Get
            ' The constructor and both setters leave Buffer exactly BufferSize long, so this call
            ' returns Buffer unchanged.
            Return Truncate(Me.Buffer, bufferSize, ControlChars.NullChar)
        End Get
        Set(ByVal value As String)
            ' With size 5, "abcdefg" is stored as "abcde" and "ab" as "ab" plus three spaces.
            Me.Buffer = Truncate(value, Me.BufferSize)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a string value where trailing Chr$(0) are removed.
    ''' </summary>
    Public Property ValueAsciiZ() As String
        Get
            Return Me.Buffer.TrimEnd(ControlChars.NullChar)
        End Get
        Set(ByVal value As String)
            Me.Buffer = Truncate(value, Me.BufferSize, ControlChars.NullChar)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.Value
    End Function

    Public Shared Widening Operator CType(ByVal string1 As VB6FixedString) As String
        Return string1.Value
    End Operator

    Public Shared Function GetEmptyBuffer(ByVal size As Int32) As String
        Return New String(ControlChars.NullChar, size)
    End Function

    ''' <summary>
    ''' Longer input is cut to size; shorter input is padded with padChar, which defaults to a
    ''' space; input of exactly size passes through unchanged.
    ''' </summary>
    Public Shared Function Truncate(ByVal value As String, ByVal size As Int32, Optional ByVal padChar As Char = " "c) As String
        If value.Length > size Then
            Return value.Remove(size)
        Else
            Return value.PadRight(size, padChar)
        End If
    End Function

    ''' <summary>
    ''' Trailing whitespace is trimmed before null padding, so "ab  " with size 4 becomes "ab"
    ''' followed by two Chr(0).
    ''' </summary>
    Public Shared Function MakeAsciiZ(ByVal value As String, ByVal size As Int32) As String
        Return Truncate(value.TrimEnd(), size, ControlChars.NullChar)
    End Function

End Class
