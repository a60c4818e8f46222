' Moves a date-picker format event between typed handlers and an object array holding a callback
' field and a formatted string. Raise and EventHandler pack both values, hand the array on and
' read slot 1 back afterwards; Dispatch fills that slot with the string the handler produced.
Namespace Events
Public Class VB6DTPickerFormatEventDispatcher: Inherits VB6EventDispatcherBase

    Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim callbackField As String = CStr(args(0))
        Dim formattedString As String = CStr(args(1))
        ' Negative index means a single control and the plain delegate; any other index goes to
        ' the array delegate as its first argument.
        If index < 0 Then
            CType(handler, VB6DTPickerFormatEventHandler)(callbackField, formattedString)
        Else
            CType(handler, ArrayEventHandler)(index, callbackField, formattedString)
        End If
        args(0) = callbackField
        args(1) = formattedString
    End Sub

    Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal callbackField As String, ByRef formattedString As String)

    Public Sub EventHandler(ByVal callbackField As String, ByRef formattedString As String)
        Dim args() As Object = {callbackField, formattedString}
        Interceptor.DispatchEvent(args)
        formattedString = CStr(args(1))
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal callbackField As String, ByRef formattedString As String)
        Dim args() As Object = {callbackField, formattedString}
        VB6Utils.DispatchEvent(sender, eventName, args)
        formattedString = CStr(args(1))
    End Sub

End Class
End Namespace
