Imports System.IO
Imports System.Text

''' <summary>
''' A text file opened by the FileSystemObject for reading, writing or appending. Errors are
''' VB6's: 53 for a missing file, 58 for one that exists, 54 for reading a file opened for
''' writing or the reverse, and 62 for reading past the end.
''' </summary>
<VB6Object("Scripting.TextStream")>
Public Class VB6TextStream

    ''' <summary>
    ''' Opening sets only one of the reader and the writer, so Reader() and Writer() raise 54 for
    ''' the wrong direction, and for either direction before opening or after Close.
    ''' </summary>
    Private m_Reader As StreamReader
    Private m_Writer As StreamWriter
    ''' <summary>
    ''' Line and column count from 1. Advance and ReadLine move them.
    ''' </summary>
    Private m_Line As Integer = 1
    Private m_Column As Integer = 1

    Friend Sub CreateTextFile(ByVal fileName As String, ByVal overwrite As Boolean, ByVal unicode As Boolean)
        If File.Exists(fileName) AndAlso Not overwrite Then Err.Raise(58)
        ' False truncates an existing file. Unicode selects UTF-16, and otherwise Encoding.Default
        ' is used.
        m_Writer = New StreamWriter(fileName, False, If(unicode, Encoding.Unicode, Encoding.Default))
    End Sub

    Friend Sub OpenTextFile(ByVal fileName As String, ByVal ioMode As Scripting.IOMode, ByVal create As Boolean, ByVal format As Scripting.Tristate)
        If Not File.Exists(fileName) Then
            ' A missing file is created only when create is True and the mode is writing or
            ' appending. ForReading always raises 53 for a missing file.
            If Not create OrElse ioMode = Scripting.IOMode.ForReading Then Err.Raise(53)
        End If
        Dim encoding As Encoding = If(format = Scripting.Tristate.TristateTrue, Encoding.Unicode, Encoding.Default)
        If ioMode = Scripting.IOMode.ForReading Then
            ' Only TristateUseDefault lets the reader pick the encoding from a byte-order mark.
            ' The other formats fix it.
            m_Reader = New StreamReader(fileName, encoding, format = Scripting.Tristate.TristateUseDefault)
        Else
            ' The append flag is True only for ForAppending, so ForWriting truncates the file.
            m_Writer = New StreamWriter(fileName, ioMode = Scripting.IOMode.ForAppending, encoding)
        End If
    End Sub

    Private Function Reader() As StreamReader
        If m_Reader Is Nothing Then Err.Raise(54)
        Return m_Reader
    End Function

    Private Function Writer() As StreamWriter
        If m_Writer Is Nothing Then Err.Raise(54)
        Return m_Writer
    End Function

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return Reader().Peek() < 0
        End Get
    End Property

    Public ReadOnly Property AtEndOfLine As Boolean
        Get
            Dim c As Integer = Reader().Peek()
            ' Characters 13 and 10 are CR and LF. The end of the stream also counts as the end of
            ' a line.
            Return c < 0 OrElse c = 13 OrElse c = 10
        End Get
    End Property

    ''' <summary>
    ''' The current line, from 1.
    ''' </summary>
    Public ReadOnly Property Line As Integer
        Get
            Return m_Line
        End Get
    End Property

    ''' <summary>
    ''' The current column, from 1.
    ''' </summary>
    Public ReadOnly Property Column As Integer
        Get
            Return m_Column
        End Get
    End Property

    Private Sub Advance(ByVal text As String)
        For Each c As Char In text
            If c = vbLf Then
                m_Line += 1
                m_Column = 1
            ElseIf c <> vbCr Then
                m_Column += 1
            End If
        Next
    End Sub

    Public Function Read(ByVal characters As Integer) As String
        If AtEndOfStream Then Err.Raise(62)
        Dim buffer(characters - 1) As Char
        ' ReadBlock can return fewer characters than asked near the end, so only count characters
        ' become the string.
        Dim count As Integer = Reader().ReadBlock(buffer, 0, characters)
        Dim text As New String(buffer, 0, count)
        Advance(text)
        Return text
    End Function

    Public Function ReadLine() As String
        If AtEndOfStream Then Err.Raise(62)
        Dim text As String = Reader().ReadLine()
        ' The line text is not passed to Advance, so the counters move to the start of the next
        ' line here.
        m_Line += 1
        m_Column = 1
        Return text
    End Function

    Public Function ReadAll() As String
        If AtEndOfStream Then Err.Raise(62)
        Dim text As String = Reader().ReadToEnd()
        Advance(text)
        Return text
    End Function

    Public Sub Skip(ByVal characters As Integer)
        Read(characters)
    End Sub

    Public Sub SkipLine()
        ReadLine()
    End Sub

    Public Sub Write(ByVal text As String)
        Writer().Write(text)
        Advance(text)
    End Sub

    Public Sub WriteLine(Optional ByVal text As String = "")
        ' Goes through Write so the line and column counters move as well.
        Write(text & vbCrLf)
    End Sub

    Public Sub WriteBlankLines(ByVal lines As Integer)
        For i As Integer = 1 To lines
            WriteLine()
        Next
    End Sub

    Public Sub Close()
        ' Disposing the writer flushes what has been written.
        If m_Reader IsNot Nothing Then m_Reader.Dispose()
        If m_Writer IsNot Nothing Then m_Writer.Dispose()
        m_Reader = Nothing
        m_Writer = Nothing
    End Sub

End Class
