' Stand-in for COM+ (System.EnterpriseServices), which Mono ships but whose members all throw
' NotImplementedException: the library builds against this instead. A component runs here
' outside any transaction and with role-based security off, in one context per thread;
' SetComplete, SetAbort and the commit calls record the component's vote.
Namespace System.EnterpriseServices

    Public Enum TransactionVote
        Commit = 0
        Abort = 1
    End Enum

    Public NotInheritable Class ContextUtil

        <ThreadStatic()> Private Shared m_ContextId As Guid
        <ThreadStatic()> Private Shared m_ActivityId As Guid
        <ThreadStatic()> Private Shared m_Properties As Dictionary(Of String, Object)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ContextId As Guid
            Get
                If m_ContextId = Guid.Empty Then m_ContextId = Guid.NewGuid()
                Return m_ContextId
            End Get
        End Property

        ''' <summary>
        ''' The thread's one activity.
        ''' </summary>
        Public Shared ReadOnly Property ActivityId As Guid
            Get
                If m_ActivityId = Guid.Empty Then m_ActivityId = Guid.NewGuid()
                Return m_ActivityId
            End Get
        End Property

        ''' <summary>
        ''' There is no transaction, so its ID is empty.
        ''' </summary>
        Public Shared ReadOnly Property TransactionId As Guid
            Get
                Return Guid.Empty
            End Get
        End Property

        Public Shared ReadOnly Property IsInTransaction As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property IsSecurityEnabled As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared Property MyTransactionVote As TransactionVote = TransactionVote.Commit
        Public Shared Property DeactivateOnReturn As Boolean

        ''' <summary>
        ''' With role-based security off, as here, every caller is in every role.
        ''' </summary>
        Public Shared Function IsCallerInRole(ByVal role As String) As Boolean
            Return Not IsSecurityEnabled
        End Function

        ''' <summary>
        ''' A property of the context, or Nothing when it has none.
        ''' </summary>
        Public Shared Function GetNamedProperty(ByVal name As String) As Object
            Dim value As Object = Nothing
            If m_Properties IsNot Nothing Then m_Properties.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub SetNamedProperty(ByVal name As String, ByVal value As Object)
            If m_Properties Is Nothing Then m_Properties = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            m_Properties(name) = value
        End Sub

        Public Shared Sub SetComplete()
            MyTransactionVote = TransactionVote.Commit
            DeactivateOnReturn = True
        End Sub

        Public Shared Sub SetAbort()
            MyTransactionVote = TransactionVote.Abort
            DeactivateOnReturn = True
        End Sub

        Public Shared Sub EnableCommit()
            MyTransactionVote = TransactionVote.Commit
            DeactivateOnReturn = False
        End Sub

        Public Shared Sub DisableCommit()
            MyTransactionVote = TransactionVote.Abort
            DeactivateOnReturn = False
        End Sub

    End Class

    Public NotInheritable Class SecurityIdentity
        Private ReadOnly m_AccountName As String

        Friend Sub New(ByVal accountName As String)
            m_AccountName = accountName
        End Sub

        Public ReadOnly Property AccountName As String
            Get
                Return m_AccountName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The call in progress: its caller is this process's user.
    ''' </summary>
    Public NotInheritable Class SecurityCallContext
        Private Shared ReadOnly m_Caller As New SecurityIdentity(Environment.UserDomainName & "\" & Environment.UserName)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CurrentCall As SecurityCallContext
            Get
                Return New SecurityCallContext()
            End Get
        End Property

        Public ReadOnly Property DirectCaller As SecurityIdentity
            Get
                Return m_Caller
            End Get
        End Property

        Public ReadOnly Property OriginalCaller As SecurityIdentity
            Get
                Return m_Caller
            End Get
        End Property
    End Class

End Namespace
