' Performs the same array round-trip for a format-size event: Raise and EventHandler pack the
' callback field and a Short size, and after dispatch read the size from slot 1, where Dispatch
' stores the handler's ByRef result.
Namespace Events
Public Class VB6FormatSizeEventDispatcher: Inherits VB6EventDispatcherBase

    Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim callbackField As String = CStr(args(0))
        Dim size As Short = CShort(args(1))
        If index < 0 Then
            CType(handler, VB6FormatSizeEventHandler)(callbackField, size)
        Else
            CType(handler, ArrayEventHandler)(index, callbackField, size)
        End If
        ' Only the size is copied back, since both delegates take the callback field ByVal and
        ' cannot change it.
        args(1) = size
    End Sub

    Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal callbackField As String, ByRef size As Short)

    Public Sub EventHandler(ByVal callbackField As String, ByRef size As Short)
        Dim args() As Object = {callbackField, size}
        Interceptor.DispatchEvent(args)
        size = CShort(args(1))
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal callbackField As String, ByRef size As Short)
        Dim args() As Object = {callbackField, size}
        VB6Utils.DispatchEvent(sender, eventName, args)
        size = CShort(args(1))
    End Sub

End Class
End Namespace
