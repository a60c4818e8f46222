Imports System.ComponentModel
Imports System.Reflection
Imports DorteTia.VB6Library.Events

' Raising a control's VB6 events: to the handlers of its own event, and for an element of a
' control array to its form's handler with the element's Index.
Partial Public NotInheritable Class VB6Utils

    Private Shared ReadOnly DispatcherTypes As New Dictionary(Of Type, Type)
    Private Shared ReadOnly EventFields As New Dictionary(Of Tuple(Of Type, String), KeyValuePair(Of Type, FieldInfo))

    ''' <summary>
    ''' A new dispatcher for a handler type: VB6XxxEventDispatcher for VB6XxxEventHandler, and the
    ''' late-bound VB6EventDispatcher where there is none.
    ''' </summary>
    Friend Shared Function CreateEventDispatcher(ByVal handlerType As Type) As VB6EventDispatcherBase
        Dim dispatcherType As Type = Nothing
        SyncLock DispatcherTypes
            If Not DispatcherTypes.TryGetValue(handlerType, dispatcherType) Then
                Dim name As String = handlerType.Name
                If name.EndsWith("EventHandler") Then
                    dispatcherType = GetType(VB6EventDispatcher).Assembly.GetType("DorteTia.VB6Library.Events." & name.Substring(0, name.Length - "Handler".Length) & "Dispatcher")
                End If
                If dispatcherType Is Nothing OrElse Not GetType(VB6EventDispatcherBase).IsAssignableFrom(dispatcherType) Then dispatcherType = GetType(VB6EventDispatcher)
                DispatcherTypes(handlerType) = dispatcherType
            End If
        End SyncLock
        Return CType(Activator.CreateInstance(dispatcherType), VB6EventDispatcherBase)
    End Function

    ''' <summary>
    ''' The delegate behind an event that a class declares with Event, in VB's field EventNameEvent;
    ''' handlerType is Nothing when the class has no such event.
    ''' </summary>
    Private Shared Function GetEventDelegate(ByVal sender As Object, ByVal eventName As String, ByRef handlerType As Type) As [Delegate]
        Dim key As Tuple(Of Type, String) = Tuple.Create(sender.GetType(), eventName)
        Dim entry As KeyValuePair(Of Type, FieldInfo)
        SyncLock EventFields
            If Not EventFields.TryGetValue(key, entry) Then
                Dim t As Type = sender.GetType()
                ' The class's VB6Object attribute maps a native name, such as Error, to its event.
                Dim attr As VB6ObjectAttribute = Nothing
                If Functions.TryGetCustomAttribute(t, attr) Then eventName = attr.GetTranslatedEventsDict().GetValue(eventName, eventName)
                Do While t IsNot Nothing
                    Dim ev As EventInfo = t.GetEvent(eventName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    If ev IsNot Nothing Then
                        entry = New KeyValuePair(Of Type, FieldInfo)(ev.EventHandlerType, t.GetField(eventName & "Event", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly))
                        Exit Do
                    End If
                    t = t.BaseType
                Loop
                EventFields(key) = entry
            End If
        End SyncLock
        handlerType = entry.Key
        If entry.Value Is Nothing Then Return Nothing
        Return CType(entry.Value.GetValue(sender), [Delegate])
    End Function

    ''' <summary>
    ''' Raises a VB6 event. ByRef arguments come back in args with the values the handlers set.
    ''' </summary>
    Public Shared Sub DispatchEvent(ByVal sender As Object, ByVal eventName As String, ByVal ParamArray args() As Object)
        If sender Is Nothing Then Return
        Dim handlerType As Type = Nothing
        Dim handler As [Delegate] = GetEventDelegate(sender, eventName, handlerType)
        If handlerType Is Nothing Then Return
        Dim dispatcher As VB6EventDispatcherBase = CreateEventDispatcher(handlerType)
        If handler IsNot Nothing Then dispatcher.Dispatch(handler, -1, args)

        ' An element of a control array: its form handles the event in ArrayName_EventName(index, ...).
        Dim comp As IVB6Component = TryCast(sender, IVB6Component)
        If comp Is Nothing Then Return
        Dim index As Short = GetControlIndex(comp)
        If index < 0 Then Return
        ' A menu item is neither a control nor held by a form: its Parent names the form.
        Dim target As Object = If(TryCast(sender, Control)?.FindForm(), If(CObj(GetComponentContainer(sender)), comp.Parent))
        If target Is Nothing Then Return
        Dim mi As MethodInfo = target.GetType().GetMethod(GetControlName(comp) & "_" & eventName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If mi Is Nothing Then Return
        Dim arrayHandler As [Delegate] = Nothing
        If dispatcher.GetType().GetNestedType("ArrayEventHandler") IsNot Nothing Then arrayHandler = dispatcher.GetControlArrayHandler(target, mi)
        If arrayHandler Is Nothing Then
            ' No typed array handler fits: the method takes the index and the arguments as they are.
            arrayHandler = [Delegate].CreateDelegate(System.Linq.Expressions.Expression.GetDelegateType(mi.GetParameters().Select(Function(p) p.ParameterType).Concat({GetType(Void)}).ToArray()), target, mi)
            dispatcher = New VB6EventDispatcher()
        End If
        dispatcher.Dispatch(arrayHandler, index, args)
    End Sub

    ''' <summary>
    ''' The VB6 Button argument: 1 left, 2 right, 4 middle.
    ''' </summary>
    Private Shared Function GetVB6Button(ByVal buttons As MouseButtons) As Short
        Dim result As Short = 0
        If (buttons And MouseButtons.Left) <> 0 Then result = result Or 1S
        If (buttons And MouseButtons.Right) <> 0 Then result = result Or 2S
        If (buttons And MouseButtons.Middle) <> 0 Then result = result Or 4S
        Return result
    End Function

    ''' <summary>
    ''' The VB6 Shift argument from the keys held down: 1 Shift, 2 Ctrl, 4 Alt.
    ''' </summary>
    Friend Shared Function GetVB6Shift() As Short
        Dim keys As Keys = Control.ModifierKeys
        Dim result As Short = 0
        If (keys And Keys.Shift) <> 0 Then result = result Or 1S
        If (keys And Keys.Control) <> 0 Then result = result Or 2S
        If (keys And Keys.Alt) <> 0 Then result = result Or 4S
        Return result
    End Function

    ''' <summary>
    ''' The point of a mouse event in VB6 units: a container's own scale, else the units of the
    ''' control's container, measured from the control's corner.
    ''' </summary>
    Private Shared Function GetVB6Point(ByVal ctrl As Object, ByVal x As Integer, ByVal y As Integer) As PointF
        Dim container As IVB6ControlContainer = TryCast(ctrl, IVB6ControlContainer)
        If container IsNot Nothing Then Return New PointF(container.FromPixelsX(x), container.FromPixelsY(y, False, True))
        Return New PointF(FromPixelX(ctrl, x, True), FromPixelY(ctrl, y, True, True))
    End Function

    Public Shared Sub DispatchMouseEvent(ByVal ctrl As Object, ByVal e As MouseEventArgs, ByVal eventName As String)
        Dim pt As PointF = GetVB6Point(ctrl, e.X, e.Y)
        DispatchEvent(ctrl, eventName, GetVB6Button(e.Button), GetVB6Shift(), pt.X, pt.Y)
    End Sub

    ''' <summary>
    ''' Raises KeyDown or KeyUp and returns the KeyCode the handlers leave; 0 means they ate the key.
    ''' </summary>
    Public Shared Function DispatchKeyEvent(ByVal ctrl As Object, ByVal eventName As String, ByVal keyCode As Integer) As Short
        Dim args() As Object = {CShort(keyCode And &HFFFF), GetVB6Shift()}
        DispatchEvent(ctrl, eventName, args)
        Return CShort(args(0))
    End Function

    ''' <summary>
    ''' Raises KeyPress; a KeyAscii set to 0 swallows the key, any other value replaces it.
    ''' </summary>
    Public Shared Sub DispatchKeyPressEvent(ByVal ctrl As Object, ByVal e As KeyPressEventArgs)
        Dim args() As Object = {CShort(AscW(e.KeyChar))}
        DispatchEvent(ctrl, "KeyPress", args)
        Dim keyAscii As Short = CShort(args(0))
        If keyAscii = 0 Then
            e.Handled = True
        Else
            e.KeyChar = ChrW(keyAscii)
        End If
    End Sub

    ''' <summary>
    ''' Raises Validate; a handler that sets Cancel keeps the focus on the control.
    ''' </summary>
    Public Shared Sub DispatchValidate(ByVal ctrl As Object, ByVal e As CancelEventArgs)
        Dim args() As Object = {e.Cancel}
        DispatchEvent(ctrl, "Validate", args)
        e.Cancel = CBool(args(0))
    End Sub

    Private Shared Function GetDropPoint(ByVal ctrl As Object, ByVal e As DragEventArgs) As PointF
        Dim c As Control = TryCast(ctrl, Control)
        Dim pt As Point = If(c Is Nothing, New Point(e.X, e.Y), c.PointToClient(New Point(e.X, e.Y)))
        Return GetVB6Point(ctrl, pt.X, pt.Y)
    End Function

    ''' <summary>
    ''' Raises OLEDragOver; the Effect a handler sets becomes the drop's effect.
    ''' </summary>
    Public Shared Sub DispatchOLEDragOverEvent(ByVal ctrl As Object, ByVal e As DragEventArgs, ByVal state As Integer)
        Dim data As VB6DataObject = If(e.Data Is Nothing, New VB6DataObject(), VB6DataObject.CreateFromNetDataObject(e.Data))
        Dim pt As PointF = GetDropPoint(ctrl, e)
        Dim args() As Object = {data, CInt(e.AllowedEffect), GetVB6Button(Control.MouseButtons), GetVB6Shift(), pt.X, pt.Y, CShort(state)}
        DispatchEvent(ctrl, "OLEDragOver", args)
        e.Effect = CType(args(1), DragDropEffects) And e.AllowedEffect
    End Sub

    Public Shared Sub DispatchOLEDragDropEvent(ByVal ctrl As Object, ByVal e As DragEventArgs)
        Dim pt As PointF = GetDropPoint(ctrl, e)
        Dim args() As Object = {VB6DataObject.CreateFromNetDataObject(e.Data), CInt(e.Effect), GetVB6Button(Control.MouseButtons), GetVB6Shift(), pt.X, pt.Y}
        DispatchEvent(ctrl, "OLEDragDrop", args)
        e.Effect = CType(args(1), DragDropEffects)
    End Sub

    ''' <summary>
    ''' Starts an OLE drag from a control: OLEStartDrag fills the data and the allowed effects,
    ''' the drag runs, and OLECompleteDrag reports the effect.
    ''' </summary>
    Public Shared Sub StartOLEDragDrop(ByVal ctrl As Object)
        Dim data As New VB6DataObject()
        Dim args() As Object = {data, CInt(DragDropEffects.Copy Or DragDropEffects.Move)}
        DispatchEvent(ctrl, "OLEStartDrag", args)
        data = CType(args(0), VB6DataObject)
        Dim allowed As DragDropEffects = CType(args(1), DragDropEffects)
        If allowed = DragDropEffects.None Then Return
        data.RequestData(ctrl)
        Dim effect As DragDropEffects = CType(ctrl, Control).DoDragDrop(data.GetNetDataObject(), allowed)
        DispatchEvent(ctrl, "OLECompleteDrag", CInt(effect))
    End Sub

End Class
