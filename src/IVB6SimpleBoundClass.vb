''' <summary>
''' A class that a BindingCollection binds to a field, and that says when a bound property changes.
''' </summary>
Public Interface IVB6SimpleBoundClass
    Event BoundPropertyChanged(ByVal sender As Object, ByVal e As BoundPropertyChangedEventArgs)
End Interface

Public Class BoundPropertyChangedEventArgs
    Inherits EventArgs

    Private ReadOnly m_PropertyName As String

    Public Sub New(ByVal propertyName As String)
        m_PropertyName = propertyName
    End Sub

    Public ReadOnly Property PropertyName As String
        Get
            Return m_PropertyName
        End Get
    End Property
End Class
