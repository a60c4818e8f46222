Imports System.EnterpriseServices

''' <summary>
''' Provides information about the execution context of an ASP page.
''' </summary>
<VB6Object("COMSVCSLib.ContextInfo")> _
Public Class VB6ContextInfo

    ''' <summary>
    ''' Returns the activity GUID for a Web page.
    ''' </summary>
    Public Function GetActivityId() As String
        ' Returns the activity ID of the current COM+ context.
        Return ContextUtil.ActivityId.ToString()
    End Function

    ''' <summary>
    ''' Returns a unique identifier for the current MTS context.
    ''' </summary>
    Public Function GetContextId() As String
        ' Each call reads the current COM+ context through ContextUtil; nothing is cached.
        Return ContextUtil.ContextId.ToString()
    End Function

    ''' <summary>
    ''' Returns the current transaction ID.
    ''' </summary>
    Public Function GetTransactionId() As String
        Return ContextUtil.TransactionId.ToString()
    End Function

    ''' <summary>
    ''' Returns a Boolean value that specifies whether the page is currently running under the control of a transaction.
    ''' </summary>
    Public Function IsInTransaction() As Boolean
        Return ContextUtil.IsInTransaction
    End Function

    ''' <summary>
    ''' Always returns Nothing (Warning).
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.ContextInfo_GetTransaction)> _
    <Obsolete("The GetTransaction method isn't supported and always return Nothing")> _
    Public Function GetTransaction() As Object
        ' Callers are flagged by the Obsolete and VB6Annotation attributes; no transaction object
        ' is ever returned.
        Return Nothing
    End Function

End Class
