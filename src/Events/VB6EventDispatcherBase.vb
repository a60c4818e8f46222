Imports System.Reflection

Namespace Events


    ' A base class for all event dispatchers
    Public MustInherit Class VB6EventDispatcherBase
        ' each kind of even dispatcher must override this method
        Public MustOverride Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)

        ' each dispatcher must expose a method that create a control-array handler
        ' given a user handler (an instance function declared as private or protected)
        Public Function GetControlArrayHandler(ByVal target As Object, ByVal methodInfo As MethodInfo) As [Delegate]
            ' get the nested type for the array wrapper
            Dim delegateType As Type = Me.GetType.GetNestedType("ArrayEventHandler")
            ' create the delegate
            Return [Delegate].CreateDelegate(delegateType, target, methodInfo, False)
        End Function

        ' the "event interceptor" (it will subscribe to the object event)
        Public Property Interceptor() As VB6VBControlExtender.EventInterceptor

    End Class

End Namespace
