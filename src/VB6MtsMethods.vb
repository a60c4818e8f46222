Imports System.Runtime.InteropServices
Imports System.EnterpriseServices

''' <summary>
''' Object-context and MTS replacements, exposed as shared methods.
''' </summary>
Public Class VB6MtsMethods
    ''' <summary>
    ''' Returns a reference to the current object context.
    ''' </summary>
    Public Shared Function GetObjectContext() As Object
        ' A new context object is created on each call. No instance is shared.
        Return New VB6ObjectContext()
    End Function

    ''' <summary>
    ''' Returns a reference to the current object context, and passes 
    ''' a reference to an object or an object name for use in methods and 
    ''' properties within the object context.
    ''' </summary>
    Public Shared Function GetObjectContext(ByVal name As String) As Object
        Dim context As New VB6ObjectContext()
        ' Returns the named item read through the indexer of a new context.
        Return context(name)
    End Function

    ''' <exclude />
    <VB6Annotation(WarningID:=VB6WarningID.IMTxAS_RecycleSurrogate)> _
    <Obsolete("The RecycleSurrogate method isn't supported")> _
    Public Shared Sub RecycleSurrogate(ByVal lReasonCode As Integer)
    End Sub

    ''' <exclude />
    <VB6Annotation(WarningID:=VB6WarningID.IMTxAS_SafeRef)> _
    <Obsolete("The SafeRef method insn't supported. This replacement method simply returns its argument.")> _
    Public Shared Function SafeRef(ByVal vRefIn As Object) As Object
        ' The argument is returned unchanged.
        Return vRefIn
    End Function

End Class
