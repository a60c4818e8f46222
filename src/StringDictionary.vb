' A Dictionary keyed by strings whose comparer ignores case, so "Key" and "KEY" name one entry and
' adding both throws. GetValue gives a caller-supplied default for a missing key instead of
' throwing.
Imports System.Runtime.InteropServices

''' <summary>
''' A String-based Dictionary that guarantees case-insensitiveness 
''' </summary>
<Serializable()> _
Public Class StringDictionary(Of TValue)
    Inherits Dictionary(Of String, TValue)

    <Serializable()> _
    Private Class CaseInsensitiveEqualityComparer
        Implements IEqualityComparer(Of String)

        Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
            Return (String.Compare(x, y, True) = 0)
        End Function

        ''' <summary>
        ''' Hashes the lowercased key so that keys Equals treats as the same land in the same
        ''' bucket.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
            Return obj.ToLower().GetHashCode()
        End Function
    End Class

    Public Sub New()
        MyBase.New(New CaseInsensitiveEqualityComparer())
    End Sub

    ''' <summary>
    ''' GetValue("missing", 0) returns 0 instead of throwing KeyNotFoundException.
    ''' </summary>
    Public Overloads Function GetValue(ByVal key As String, ByVal defValue As TValue) As TValue
        Dim value As TValue = Nothing

        If Not TryGetValue(key, value) Then value = defValue

        Return value
    End Function

    Public Overloads Function TryGetValue(ByVal key As String, ByRef value As TValue) As Boolean
        Return MyBase.TryGetValue(key, value)
    End Function

End Class
