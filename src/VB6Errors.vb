''' <summary>
''' Gathers the runtime-error behaviour in one place: two shared switches, plus helpers that raise
''' numbered errors through Err.Raise, each with a default message. The unhandled-exception handler
''' shows a critical message box with the stack trace only when LogFatalErrors is set and no
''' debugger is attached. UnsupportedMember raises only when ThrowOnUnsupportedMembers is on and the
''' code is not running in design mode.
''' </summary>
Public Class VB6Errors

    ''' <summary>
    ''' Defaults to False, so UnsupportedMember returns silently unless this is switched on.
    ''' </summary>
    Shared Property ThrowOnUnsupportedMembers As Boolean = False
    ''' <summary>
    ''' Defaults to False, which turns UnhandledExceptionHandler into a no-op.
    ''' </summary>
    Shared Property LogFatalErrors As Boolean = False

    Friend Shared Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        ' With a debugger attached, the handler returns before showing any dialog, whatever
        ' LogFatalErrors says.
        If Diagnostics.Debugger.IsAttached Then Exit Sub
        If Not LogFatalErrors Then Exit Sub
        ' Fallback text for when ExceptionObject is not an Exception, since only an Exception has
        ' a StackTrace to show.
        Dim stackTrace As String = "(unmanaged exception: unable to provide details)"
        Dim ex As Exception = TryCast(e.ExceptionObject, Exception)
        If ex IsNot Nothing Then stackTrace = ex.StackTrace
        ' The {0} carriage return is used twice, which leaves a blank line between the headline
        ' and the stack trace.
        Dim msg As String = String.Format("The application has encountered a fatal error.{0}{0}{1}", ControlChars.Cr, stackTrace)
        Dim res As MsgBoxResult = VB6Methods.MsgBox6(msg, MsgBoxStyle.Critical, "Fatal error")
    End Sub

    ''' <summary>
    ''' Can be called when you want to warn that a given VB6 member isn't supported yet.
    ''' </summary>
    ''' <param name="obj">The object you're working with</param>
    ''' <param name="message">A diagnostic message.</param>
    Public Shared Sub UnsupportedMember(ByVal obj As Object, Optional ByVal message As String = Nothing)
        ' don't emit warning in VS designer
        If VB6Utils.IsDesignMode Then Exit Sub
        ' The design-mode test comes first, so the designer never raises even when this flag is
        ' True.
        If Not ThrowOnUnsupportedMembers Then Exit Sub
        ' display a default message if none has been specified
        If message Is Nothing Then message = "Unsupported member"
        Err.Raise(999, , message)
    End Sub

    Friend Shared Sub InvalidPropertyValue(Optional ByVal msg As String = Nothing)
        ' The default replaces only Nothing, so an empty string is passed through as the message.
        ' Each helper below follows this same pattern.
        If msg Is Nothing Then msg = "Invalid property value"
        Err.Raise(380, , msg)
    End Sub

    Friend Shared Sub ReadOnlyProperty(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Property is read-only"
        Err.Raise(383, , message)
    End Sub

    Friend Shared Sub InvalidPropertyArrayIndex(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Invalid property array index"
        Err.Raise(381, , message)
    End Sub

    Friend Shared Sub DeviceUnavailable(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Device unavailable"
        Err.Raise(68, , message)
    End Sub

    Friend Shared Sub PathNotFound(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Path not found"
        Err.Raise(76, , message)
    End Sub

    Friend Shared Sub NullReference(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Object variable or With block variable not set"
        Err.Raise(91, , message)
    End Sub

    Friend Shared Sub TypeMismatch(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Type mismatch"
        Err.Raise(13, , message)
    End Sub

    Friend Shared Sub CantUnload(Optional ByVal message As String = Nothing)
        If message Is Nothing Then message = "Can't load or unload this object"
        Err.Raise(361, , message)
    End Sub

End Class
