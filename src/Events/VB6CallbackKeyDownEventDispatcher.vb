' Carries a key-down event with a callback field and a date between typed handlers and a plain
' object array. EventHandler and Raise pack the four arguments, hand the array on for dispatch and
' copy the date back out. Dispatch unpacks the same array, calls the handler and stores the
' results back so the packing side sees them.
Namespace Events
Public Class VB6CallbackKeyDownEventDispatcher: Inherits VB6EventDispatcherBase

    Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim keyCode As Short = CShort(args(0))
        Dim shift As Short = CShort(args(1))
        Dim callbackField As String = CStr(args(2))
        Dim callbackDate As Date = CDate6(args(3))
        ' A negative index selects the plain handler; otherwise the control sits in a control
        ' array, so the array delegate receives the index first.
        If index < 0 Then
            CType(handler, VB6CallbackKeyDownEventHandler)(keyCode, shift, callbackField, callbackDate)
        Else
            CType(handler, ArrayEventHandler)(index, keyCode, shift, callbackField, callbackDate)
        End If
        args(2) = callbackField
        args(3) = callbackDate
    End Sub

    Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)

    Public Sub EventHandler(ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)
        Dim args() As Object = {keyCode, shift, callbackField, callbackDate}
        Interceptor.DispatchEvent(args)
        callbackDate = CDate6(args(3))
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)
        Dim args() As Object = {keyCode, shift, callbackField, callbackDate}
        VB6Utils.DispatchEvent(sender, eventName, args)
        callbackDate = CDate6(args(3))
    End Sub

End Class
End Namespace
