' Declares one error delegate; only fCancelDisplay is ByRef, so handlers can set it.
Namespace Events
Public Delegate Sub VB6BindingCollectionErrorEventHandler(errnum As Integer, description As String, Binding As VB6Binding, ByRef fCancelDisplay As Boolean)
End Namespace
