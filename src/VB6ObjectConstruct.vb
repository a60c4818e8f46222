''' <summary>
''' Implements the COM+ construct-string data.
''' </summary>
Public Class VB6ObjectConstruct

    ''' <summary>
    ''' Keeps the construct string unchanged in a read-only field, so ConstructString returns
    ''' exactly the value passed here.
    ''' </summary>
    Public Sub New(ByVal constructString As String)
        m_ConstructString = constructString
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.ObjectConstruct_ConstructString)> _
    <Obsolete("You can access the COM+ construct string directly from the argument passed to the Construct method.")> _
    Public ReadOnly Property ConstructString() As String
        Get
            Return m_ConstructString
        End Get
    End Property
    Private ReadOnly m_ConstructString As String

End Class
