Namespace Events

    ' The web browser's events: each Raise packs its arguments and writes the ByRef ones back.

    Public Class VB6BeforeNavigate2EventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' pDisp is passed ByVal. The six ByRef values are read back from args by the slots they
        ''' were packed into, 1 through 6.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef url As Object, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean)
            Dim args() As Object = {pDisp, url, flags, targetFrameName, postData, headers, cancel}
            VB6Utils.DispatchEvent(sender, eventName, args)
            url = args(1)
            flags = args(2)
            targetFrameName = args(3)
            postData = args(4)
            headers = args(5)
            ' Only cancel is converted. The other values stay Object, so a handler can put a value
            ' of any type back in their slots.
            cancel = CBool(args(6))
        End Sub
    End Class

    Public Class VB6DocumentCompleteEventDispatcher
        Inherits VB6EventDispatcher

        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef url As Object)
            Dim args() As Object = {pDisp, url}
            VB6Utils.DispatchEvent(sender, eventName, args)
            ' The url a handler sets in slot 1 is handed back to the raiser.
            url = args(1)
        End Sub
    End Class

    Public Class VB6NewWindow2EventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' Both arguments are ByRef: a handler can supply a window object in ppDisp and cancel the
        ''' new window. Both are read back from slots 0 and 1.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef ppDisp As Object, ByRef cancel As Boolean)
            Dim args() As Object = {ppDisp, cancel}
            VB6Utils.DispatchEvent(sender, eventName, args)
            ppDisp = args(0)
            cancel = CBool(args(1))
        End Sub
    End Class

    Public Class VB6ProgressChangeEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' The two progress values go to the handler ByVal and are not read back.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal progress As Integer, ByVal progressMax As Integer)
            VB6Utils.DispatchEvent(sender, eventName, progress, progressMax)
        End Sub
    End Class

    Public Class VB6CommandStateChangeEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' Command and enable go ByVal; a handler's changes to them are not read back.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal command As Integer, ByVal enable As Boolean)
            VB6Utils.DispatchEvent(sender, eventName, command, enable)
        End Sub
    End Class

    Public Class VB6FileDownloadEventDispatcher
        Inherits VB6EventDispatcher

        ''' <summary>
        ''' activeDocument is only read by the handler. Cancel alone is read back, from slot 1.
        ''' </summary>
        Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal activeDocument As Boolean, ByRef cancel As Boolean)
            Dim args() As Object = {activeDocument, cancel}
            VB6Utils.DispatchEvent(sender, eventName, args)
            cancel = CBool(args(1))
        End Sub
    End Class

End Namespace
