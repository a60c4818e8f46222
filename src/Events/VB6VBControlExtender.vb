Imports System.Reflection

Namespace Events

    ''' <summary>
    ''' Wraps a control whose events a program handles late-bound: every event of the control
    ''' raises ObjectEvent, with the event's name and parameters in a VB6EventInfo.
    ''' </summary>
    Public Class VB6VBControlExtender

        Public Event ObjectEvent As VB6ObjectEventHandler

        Private ReadOnly m_Object As Object

        Public Sub New(ByVal obj As Object)
            m_Object = obj
            For Each ev As EventInfo In obj.GetType().GetEvents()
                ' An event whose dispatcher has no EventHandler of its shape gets a handler of its
                ' own; .NET's events (sender, e) stay unhooked.
                Dim dispatcher As VB6EventDispatcherBase = VB6Utils.CreateEventDispatcher(ev.EventHandlerType)
                Dim handler As [Delegate] = [Delegate].CreateDelegate(ev.EventHandlerType, dispatcher, "EventHandler", False, False)
                dispatcher.Interceptor = New EventInterceptor(Me, ev)
                If handler Is Nothing Then handler = dispatcher.Interceptor.CreateHandler()
                If handler Is Nothing Then Continue For
                ev.AddEventHandler(obj, handler)
            Next
        End Sub

        ''' <summary>
        ''' The wrapped control.
        ''' </summary>
        Public ReadOnly Property [Object]() As Object
            Get
                Return m_Object
            End Get
        End Property

        Private Sub RaiseObjectEvent(ByVal info As VB6EventInfo)
            RaiseEvent ObjectEvent(info)
        End Sub

        ''' <summary>
        ''' Takes one event of the wrapped control to the extender's ObjectEvent.
        ''' </summary>
        Public Class EventInterceptor
            Private ReadOnly m_Extender As VB6VBControlExtender
            Private ReadOnly m_Event As EventInfo

            Public Sub New(ByVal extender As VB6VBControlExtender, ByVal ev As EventInfo)
                m_Extender = extender
                m_Event = ev
            End Sub

            ''' <summary>
            ''' A handler of the event's own type that hands its parameters to DispatchEvent and
            ''' writes the ByRef ones back; Nothing for a .NET event (sender, e).
            ''' </summary>
            Friend Function CreateHandler() As [Delegate]
                Dim pars() As ParameterInfo = m_Event.EventHandlerType.GetMethod("Invoke").GetParameters()
                If pars.Length = 2 AndAlso GetType(EventArgs).IsAssignableFrom(pars(1).ParameterType) Then Return Nothing
                Dim params = pars.Select(Function(p) Expressions.Expression.Parameter(p.ParameterType, p.Name)).ToArray()
                Dim args = Expressions.Expression.Variable(GetType(Object()), "args")
                Dim body As New List(Of Expressions.Expression) From {
                    Expressions.Expression.Assign(args, Expressions.Expression.NewArrayInit(GetType(Object), params.Select(Function(p) Expressions.Expression.Convert(p, GetType(Object))))),
                    Expressions.Expression.Call(Expressions.Expression.Constant(Me), "DispatchEvent", Nothing, args)}
                For i As Integer = 0 To params.Length - 1
                    If params(i).IsByRef Then body.Add(Expressions.Expression.Assign(params(i), Expressions.Expression.Convert(Expressions.Expression.Call(GetType(CompilerServices.Conversions), "ChangeType", Nothing, Expressions.Expression.ArrayIndex(args, Expressions.Expression.Constant(i)), Expressions.Expression.Constant(params(i).Type)), params(i).Type)))
                Next
                Return Expressions.Expression.Lambda(m_Event.EventHandlerType, Expressions.Expression.Block({args}, body), params).Compile()
            End Function

            ''' <summary>
            ''' Raises ObjectEvent; the values a handler sets on the parameters are written back into args.
            ''' </summary>
            Public Sub DispatchEvent(ByVal ParamArray args() As Object)
                Dim info As New VB6EventInfo(m_Event.Name)
                Dim pars() As ParameterInfo = m_Event.EventHandlerType.GetMethod("Invoke").GetParameters()
                For i As Integer = 0 To args.Length - 1
                    info.EventParameters.Add(New VB6EventParameter(pars(i).Name, args(i)))
                Next
                m_Extender.RaiseObjectEvent(info)
                For i As Integer = 0 To args.Length - 1
                    args(i) = info.EventParameters(i + 1).Value
                Next
            End Sub
        End Class

    End Class

End Namespace
