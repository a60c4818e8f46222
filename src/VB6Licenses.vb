''' <summary>
''' The VB6 Licenses collection: the license keys the program gives for controls it adds at run
''' time, by ProgID. It makes no key of its own.
''' </summary>
<VB6Object("VB.Licenses", DefaultMember:="Item")> _
Public Class VB6Licenses
    Implements IEnumerable

    Private ReadOnly m_Keys As New StringDictionary(Of String)

    ''' <summary>
    ''' Stores the key for a ProgID and returns it; a ProgID already there raises error 732.
    ''' </summary>
    Public Function Add(ByVal progId As String, Optional ByVal licenseKey As String = "") As String
        If m_Keys.ContainsKey(progId) Then Err.Raise(732, , "License information for this component already exists.")
        m_Keys.Add(progId, licenseKey)
        Return licenseKey
    End Function

    Public Sub Remove(ByVal progId As String)
        If Not m_Keys.Remove(progId) Then Err.Raise(731, , "License information for this component not found.")
    End Sub

    Public Sub Clear()
        m_Keys.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_Keys.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal progId As String) As String
        Get
            Dim key As String = Nothing
            If Not m_Keys.TryGetValue(progId, key) Then Err.Raise(731, , "License information for this component not found.")
            Return key
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Keys.Values.GetEnumerator()
    End Function

End Class
