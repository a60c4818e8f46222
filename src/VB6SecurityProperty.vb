Imports System.EnterpriseServices
''' <summary>
''' Provides the account names of the callers of a COM+ object.
''' </summary>
<VB6Object("COMSVCSLib.SecurityProperty")> _
Public Class VB6SecurityProperty

    ''' <summary>
    ''' Retrieve the account name of the object that is directly calling the current object.
    ''' </summary>
    Public Function GetDirectCallerName() As String
        ' Reads SecurityCallContext.CurrentCall on every call, so the name reflects the call in
        ' progress.
        Return SecurityCallContext.CurrentCall.DirectCaller.AccountName
    End Function

    ''' <summary>
    ''' Always returns same value as GetDirectCallerName.
    ''' </summary>
    <Obsolete("The GetDirectCreatorName method isn't supported and always return the same value as the GetDirectCallerName method.")> _
    <VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetDirectCreatorName)> _
    Public Function GetDirectCreatorName() As String
        ' The creator name is not tracked; the direct caller's name stands in, as the Obsolete
        ' attribute tells callers.
        Return GetDirectCallerName()
    End Function

    ''' <summary>
    ''' Retrieve the account name of the object that originated the sequence of cross-context COM calls.
    ''' </summary>
    Public Function GetOriginalCallerName() As String
        ' The original caller starts the chain of cross-context calls and can differ from the
        ' direct caller.
        Return SecurityCallContext.CurrentCall.OriginalCaller.AccountName
    End Function

    ''' <summary>
    ''' Always returns same value as GetOriginalCallerName.
    ''' </summary>
    <Obsolete("The GetOriginalCreatorName method isn't supported and always return the same value as the GetOriginalCallerName method.")> _
    <VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetOriginalCreatorName)> _
    Public Function GetOriginalCreatorName() As String
        ' Same substitution for the original creator.
        Return GetOriginalCallerName()
    End Function

End Class
