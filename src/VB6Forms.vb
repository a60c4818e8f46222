''' <summary>
''' The VB6 Forms collection: the forms the program has loaded, shown or not, and the other
''' open forms of its FormCollection.
''' </summary>
<VB6Object("VB.Forms", DefaultMember:="Item")> _
Public Class VB6Forms
    Implements IEnumerable

    Private ReadOnly m_OpenForms As FormCollection
    Private ReadOnly m_LoadedForms As New List(Of Form)

    Public Sub New(ByVal openForms As FormCollection)
        m_OpenForms = openForms
    End Sub

    ''' <summary>
    ''' The VB6Forms whose Load event has run and that are not unloaded yet.
    ''' </summary>
    Friend ReadOnly Property LoadedForms As List(Of Form)
        Get
            Return m_LoadedForms
        End Get
    End Property

    Private Function GetForms() As List(Of Form)
        Dim forms As New List(Of Form)(m_LoadedForms)
        If m_OpenForms IsNot Nothing Then
            For Each frm As Form In m_OpenForms
                If Not forms.Contains(frm) Then forms.Add(frm)
            Next
        End If
        Return forms
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return GetForms().Count
        End Get
    End Property

    ''' <summary>
    ''' A form by its position from 0; error 9 past the end.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Form
        Get
            Dim forms As List(Of Form) = GetForms()
            If index < 0 OrElse index >= forms.Count Then Err.Raise(9)
            Return forms(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetForms().GetEnumerator()
    End Function

End Class
