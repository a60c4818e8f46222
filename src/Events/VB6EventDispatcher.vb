Namespace Events

    ''' <summary>
    ''' Dispatches an event with no arguments, and any event whose handler type has no dispatcher of
    ''' its own: the handler is invoked late-bound and its ByRef values are written back into args.
    ''' </summary>
    Public Class VB6EventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' The handler shape for a control array's event that has no arguments of its own: the
        ''' element's index is its only parameter.
        ''' </summary>
        Public Delegate Sub ArrayEventHandler(ByRef index As Short)

        ''' <summary>
        ''' A negative index means the sender is not an element of a control array, so args go to
        ''' the handler as they are; otherwise the index is put first. For example, index 2 with
        ''' args {5} calls the handler with {2, 5}.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            If index < 0 Then
                Invoke(handler, args)
            Else
                ' VB sizes an array by its upper bound, so this has args.Length + 1 slots: one for
                ' the index and one for each argument.
                Dim arrayArgs(args.Length) As Object
                arrayArgs(0) = index
                args.CopyTo(arrayArgs, 1)
                Invoke(handler, arrayArgs)
                ' Copies the handlers' ByRef values back into the caller's args, skipping slot 0.
                ' A change a handler makes to the index goes no further.
                Array.Copy(arrayArgs, 1, args, 0, args.Length)
            End If
        End Sub

        ''' <summary>
        ''' Invokes each handler late-bound. One closed over its first argument, as a compiled
        ''' handler is, goes through its method, since Mono's DynamicInvoke gives its ByRef values
        ''' no way back.
        ''' </summary>
        Private Shared Sub Invoke(ByVal handler As [Delegate], ByVal args() As Object)
            For Each d As [Delegate] In handler.GetInvocationList()
                ' A static method with a target is a delegate closed over its first argument, so
                ' the target is passed explicitly as that first argument.
                If d.Method.IsStatic AndAlso d.Target IsNot Nothing Then
                    Dim closedArgs() As Object = New Object() {d.Target}.Concat(args).ToArray()
                    d.Method.Invoke(Nothing, closedArgs)
                    ' Writes the ByRef values back without the target slot. Each later handler in
                    ' the chain then sees what the earlier ones set.
                    Array.Copy(closedArgs, 1, args, 0, args.Length)
                Else
                    ' DynamicInvoke writes ByRef values into the array it is given, so they land
                    ' in args directly.
                    d.DynamicInvoke(args)
                End If
            Next
        End Sub

        ''' <summary>
        ''' VB6VBControlExtender binds events to this method by name. It forwards to the
        ''' interceptor, so Interceptor must be set before the event fires.
        ''' </summary>
        Public Sub EventHandler()
            Interceptor.DispatchEvent()
        End Sub

        ''' <summary>
        ''' Raises an event with no arguments on sender, found by its name.
        ''' </summary>
        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String)
            VB6Utils.DispatchEvent(sender, eventName)
        End Sub

    End Class

    ' The dispatchers below differ only in the arguments their Raise takes and writes back.

    Public Class VB6ByrefShortEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' The value is boxed in args so that a handler can change it. CShort reads it back, so the
        ''' raiser's variable gets the handler's value.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Short)
            Dim args() As Object = {value}
            VB6Utils.DispatchEvent(sender, eventName, args)
            value = CShort(args(0))
        End Sub
    End Class

    Public Class VB6ByrefStringEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' As with the Short dispatcher, the handler's new string is read back from args(0).
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As String)
            Dim args() As Object = {value}
            VB6Utils.DispatchEvent(sender, eventName, args)
            value = CStr(args(0))
        End Sub
    End Class

    Public Class VB6BooleanEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' The value is passed ByVal, so nothing is written back.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Boolean)
            VB6Utils.DispatchEvent(sender, eventName, value)
        End Sub
    End Class

    Public Class VB6StringEventDispatcher
        Inherits VB6EventDispatcher

        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As String)
            VB6Utils.DispatchEvent(sender, eventName, value)
        End Sub
    End Class

    Public Class VB6CancelEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' Lets a handler set cancel. The value read back from args(0) tells the raiser whether to
        ''' stop.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Boolean)
            Dim args() As Object = {cancel}
            VB6Utils.DispatchEvent(sender, eventName, args)
            cancel = CBool(args(0))
        End Sub
    End Class

    Public Class VB6AfterLabelEditEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' The handler may cancel the edit or change the new text.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Short, ByRef newString As String)
            ' Both values go ByRef. Each is read back from its slot, 0 and then 1.
            Dim args() As Object = {cancel, newString}
            VB6Utils.DispatchEvent(sender, eventName, args)
            cancel = CShort(args(0))
            newString = CStr(args(1))
        End Sub
    End Class

    Public Class VB6DataEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' Both Short values are read back in packing order.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value1 As Short, ByRef value2 As Short)
            Dim args() As Object = {value1, value2}
            VB6Utils.DispatchEvent(sender, eventName, args)
            value1 = CShort(args(0))
            value2 = CShort(args(1))
        End Sub
    End Class

    Public Class VB6RemoteDataErrorEventDispatcher
        Inherits VB6EventDispatcher

        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal number As Integer, ByRef description As String, ByVal scode As Integer, ByVal source As String, ByVal helpFile As String, ByVal helpContext As Integer, ByRef cancelDisplay As Boolean)
            ' All seven arguments reach the handler, but only description (slot 1) and
            ' cancelDisplay (slot 6) are read back; the other five are ByVal.
            Dim args() As Object = {number, description, scode, source, helpFile, helpContext, cancelDisplay}
            VB6Utils.DispatchEvent(sender, eventName, args)
            description = CStr(args(1))
            cancelDisplay = CBool(args(6))
        End Sub
    End Class

End Namespace
