' Routes status-bar panel events: Dispatch casts the first argument to VB6Panel and calls the
' handler as a single-control or an array delegate, EventHandler forwards a panel to the
' interceptor, and Raise hands sender, event name and panel to VB6Utils.DispatchEvent.
Option Strict Off
Option Explicit On

Imports System

Imports DorteTia.VB6Library.Internal

Namespace Events

    Public Class VB6PanelEventDispatcher : Inherits VB6EventDispatcherBase

#Region "Methods"

        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim data As VB6Panel = DirectCast(args(0), VB6Panel)

            ' A negative index selects the single-control delegate; any other index needs an
            ' ArrayEventHandler.
            If index < 0 Then
                DirectCast(handler, VB6PanelEventHandler).Invoke(data)
            Else
                DirectCast(handler, ArrayEventHandler).Invoke(index, data)
            End If
        End Sub

        Public Sub EventHandler(ByVal panel As VB6Panel)
            Interceptor.DispatchEvent(panel)
        End Sub

        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal panel As VB6Panel)
            VB6Utils.DispatchEvent(sender, eventName, panel)
        End Sub

        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal panel As VB6Panel)

#End Region

    End Class

End Namespace
