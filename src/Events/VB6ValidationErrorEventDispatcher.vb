' Raises and routes a validation-error event that carries the rejected text and a start position,
' and lets handlers change both values as ByRef arguments. The values travel in an Object array:
' EventHandler and Raise pack them, pass the array on, then read back whatever handlers wrote into
' it. Dispatch unpacks the array, calls the handler in one of two shapes, and copies the possibly
' changed values back into the same array.
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Interop

Namespace Events

  Public Class VB6ValidationErrorEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef InvalidText As String, ByRef StartPosition As Short)

    ''' <summary>
    ''' A negative index means a single control, so the handler takes two arguments. An index of
    ''' zero or more means a control-array member, and the index is passed first. args must hold the
    ''' text at position 0 and a value convertible to Short at position 1.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      Dim normalHandler As VB6ValidationErrorEventHandler
      Dim arrayHandler As ArrayEventHandler
      Dim invalidText As String = CStr(args(0))
      Dim startPosition As Short = CShort(args(1))
      ' Execute the event-handler for all clients.
      If index < 0 Then
        normalHandler = CType(handler, VB6ValidationErrorEventHandler)
        normalHandler.Invoke(invalidText, startPosition)
      Else
        arrayHandler = CType(handler, ArrayEventHandler)
        arrayHandler.Invoke(index, invalidText, startPosition)
      End If
      ' Push back the ByRef parameters
      args(0) = invalidText
      ' Writing into args rather than new locals is what lets EventHandler and Raise see handler
      ' changes after the call returns.
      args(1) = startPosition
    End Sub

    Public Sub EventHandler(ByRef invalidText As String, ByRef startPosition As Short)
      Dim args() As Object = New Object() {invalidText, startPosition}
      ' Distribute the event to all clients.
      Interceptor.DispatchEvent(args)
      ' Push back the ByRef parameters
      invalidText = CStr(args(0))
      startPosition = CShort(args(1))
    End Sub

    ''' <summary>
    ''' This is the Shared form for callers without a dispatcher instance. It keeps the same pack,
    ''' dispatch and copy-back order as EventHandler.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef invalidText As String, ByRef startPosition As Short)
      Dim args() As Object = New Object() {invalidText, startPosition}
      ' Distribute the event to all clients.
      VB6Utils.DispatchEvent(sender, eventName, args)
      ' Push back the ByRef parameters
      invalidText = CStr(args(0))
      startPosition = CShort(args(1))
    End Sub

  End Class

End Namespace
