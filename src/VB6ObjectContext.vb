Imports System.EnterpriseServices

''' <summary>
''' Implements the services of a COM+ object context
''' </summary>
<VB6Object("COMSVCSLib.ObjectContext", DefaultMember:="Item")> _
Public Class VB6ObjectContext

    ''' <summary>
    ''' Returns a Variant containing the current value of a named property.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            ' The class attribute names this as the default member. Each access reads the named
            ' property from the current COM+ context.
            Return ContextUtil.GetNamedProperty(name)
        End Get
    End Property

    ''' <summary>
    ''' Set the object's consistent bit and done bit to True.
    ''' </summary>
    Public Sub SetComplete()
        ' Each method below forwards to ContextUtil and acts on the context current at the time of
        ' the call.
        ContextUtil.SetComplete()
    End Sub

    ''' <summary>
    ''' Set the object's consistent bit to False and done bit to True. The entire transaction is doomed to abort.
    ''' </summary>
    Public Sub SetAbort()
        ContextUtil.SetAbort()
    End Sub

    ''' <summary>
    ''' Prevent commit of the current transaction.
    ''' </summary>
    Public Sub DisableCommit()
        ContextUtil.DisableCommit()
    End Sub

    ''' <summary>
    ''' Remove a previously issued DisableCommit call.
    ''' </summary>
    Public Sub EnableCommit()
        ContextUtil.EnableCommit()
    End Sub

    ''' <summary>
    ''' Enable the caller to determine whether the object's caller belongs to a given role.
    ''' </summary>
    Public Function IsCallerInRole(ByVal role As String) As Boolean
        ' Role, transaction and security checks read the current context each time; results are
        ' not cached.
        Return ContextUtil.IsCallerInRole(role)
    End Function

    ''' <summary>
    ''' Returns a Boolean value that specifies whether the object is currently participating in a transaction.
    ''' </summary>
    Public Function IsInTransaction() As Boolean
        Return ContextUtil.IsInTransaction
    End Function

    ''' <summary>
    ''' Returns a Boolean value that specifies whether COM+ security is enabled.
    ''' </summary>
    Public Function IsSecurityEnabled() As Boolean
        Return ContextUtil.IsSecurityEnabled
    End Function

    ''' <summary>
    ''' Always zero (Warning).
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.ObjectContext_Count)> _
    <Obsolete("The Count property isn't supported and always returns zero.")> _
    Public ReadOnly Property Count() As Int32
        Get
            ' Always 0, so loops bounded by Count never run.
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns an ObjectContext property object.
    ''' </summary>
    Public ReadOnly Property ContextInfo() As VB6ContextInfo
        Get
            ' A new wrapper is made on every access; the wrappers keep no state, so separate
            ' instances behave alike.
            Return New VB6ContextInfo
        End Get
    End Property

    ''' <summary>
    ''' Returns a SecurityProperty object.
    ''' </summary>
    Public ReadOnly Property Security() As VB6SecurityProperty
        Get
            ' As with ContextInfo, this returns a fresh object with no state on every access.
            Return New VB6SecurityProperty
        End Get
    End Property

    ''' <summary>
    ''' Create an instance of the specified ProgId.
    ''' </summary>
    Public Function CreateInstance(ByVal progID As String) As Object
        Return VB6Methods.CreateObject6(progID, "")
    End Function

End Class
