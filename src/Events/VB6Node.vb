Namespace Events
''' <summary>
''' A tree node VB6 event
''' </summary>
Public Delegate Sub VB6TreeNodeEventHandler(node As VB6Node)

''' <summary>
''' Raises a tree-node event by handing the sender, event name and node to VB6Utils.DispatchEvent.
''' </summary>
Public Class VB6TreeNodeEventDispatcher
    Inherits VB6EventDispatcher

    ''' <summary>
    ''' Shared, so callers raise events without creating a dispatcher instance.
    ''' </summary>
    Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal node As VB6Node)
        VB6Utils.DispatchEvent(sender, eventName, node)
    End Sub
End Class
End Namespace
