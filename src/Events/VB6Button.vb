Namespace Events
''' <summary>
''' A button VB6 event
''' </summary>
Public Delegate Sub VB6ButtonEventHandler(button As VB6Button)
End Namespace
