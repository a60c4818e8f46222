' Three dispatcher classes let event handlers change by-reference arguments and have the caller
' see those changes by passing the arguments through an Object array. EventHandler and Raise pack
' the caller's ByRef values into an array. They pass it to Interceptor.DispatchEvent or to
' VB6Utils.DispatchEvent with the sender, then read the array back into the ByRef parameters.
' Dispatch works the other way round: it unpacks the array into locals, invokes the handler with
' them, and stores the locals back into the array. The index argument chooses between the plain
' handler delegate and the ArrayEventHandler delegate, which also receives the index.
Namespace Events

#If Not GENMODE Then
''' <summary>
''' Dispatches the HitTest event, whose x, y and hitResult arguments are passed by reference.
''' </summary>
Public Class VB6HitTestEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
        Dim hitResult As Short
        Dim x As Single = CSng(args(0))
        Dim y As Single = CSng(args(1))
        hitResult = CShort(args(2))
        ' A negative index selects the delegate without an index; for example, -1 invokes
        ' VB6HitTestEventHandler, while 3 invokes ArrayEventHandler with 3 as the first argument.
        If index < 0 Then
            DirectCast(handler, VB6HitTestEventHandler).Invoke(x, y, hitResult)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, x, y, hitResult)
        End If
        ' The delegate only changed the local hitResult, so copying it into args is what carries
        ' the handler's new value back to EventHandler or Raise.
        args(2) = hitResult
    End Sub

    Public Sub EventHandler(ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
        Dim args() As Object = {x, y, hitResult}
        ' The array is both input and output; after DispatchEvent returns, its elements are read
        ' back, so a handler's changes reach the ByRef parameters.
        Interceptor.DispatchEvent(args)
        x = CSng(args(0))
        y = CSng(args(1))
        hitResult = CShort(args(2))
    End Sub

    ''' <summary>
    ''' A component raises the event by name here, with the same pack, dispatch and unpack steps as
    ''' EventHandler, but routed through VB6Utils with the sender.
    ''' </summary>
    Public Shared Sub Raise(sender As IVB6Component, eventName As String, ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
        Dim args() As Object = {x, y, hitResult}
        VB6Utils.DispatchEvent(sender, eventName, args)
        x = CSng(args(0))
        y = CSng(args(1))
        hitResult = CShort(args(2))
    End Sub

    ''' <summary>
    ''' This is the handler shape used when index is zero or greater: the index comes first, and
    ''' every argument is passed by reference.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)

End Class
#End If

#If Not GENMODE Then
''' <summary>
''' Dispatches events that provide access to the property object with information on the state of an asynchronous read.
''' </summary>
Public Class VB6AsyncPropertyEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
        Dim prop As VB6AsyncProperty = DirectCast(args(0), VB6AsyncProperty)
        If index < 0 Then
            DirectCast(handler, VB6AsyncPropertyEventHandler).Invoke(prop)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, prop)
        End If
        ' Storing prop back matters when the handler assigned a different object to its ByRef
        ' argument.
        args(0) = prop
    End Sub

    Public Sub EventHandler(ByRef prop As VB6AsyncProperty)
        Dim args() As Object = {prop}
        Interceptor.DispatchEvent(args)
        prop = DirectCast(args(0), VB6AsyncProperty)
    End Sub

    Public Shared Sub Raise(sender As IVB6Component, eventName As String, ByRef prop As VB6AsyncProperty)
        Dim args() As Object = {prop}
        VB6Utils.DispatchEvent(sender, eventName, args)
        prop = DirectCast(args(0), VB6AsyncProperty)
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef prop As VB6AsyncProperty)

End Class
#End If

#If Not GENMODE Then
''' <summary>
''' Dispatches the GetDataMember event, whose dataMember and data arguments are passed by reference.
''' </summary>
Public Class VB6GetDataMemberEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
        Dim data As Object
        Dim dataMember As String = CStr(args(0))
        data = args(1)
        If index < 0 Then
            DirectCast(handler, VB6GetDataMemberEventHandler).Invoke(dataMember, data)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, dataMember, data)
        End If
        ' Both elements are written back because a handler may replace the member name, the data
        ' object, or both.
        args(0) = dataMember
        args(1) = data
    End Sub

    Public Sub EventHandler(ByRef dataMember As String, ByRef data As Object)
        Dim args() As Object = {dataMember, data}
        Interceptor.DispatchEvent(args)
        dataMember = CStr(args(0))
        data = args(1)
    End Sub

    Public Shared Sub Raise(sender As IVB6Component, eventName As String, ByRef dataMember As String, ByRef data As Object)
        Dim args() As Object = {dataMember, data}
        VB6Utils.DispatchEvent(sender, eventName, args)
        dataMember = CStr(args(0))
        data = args(1)
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef dataMember As String, ByRef data As Object)

End Class
#End If

End Namespace
