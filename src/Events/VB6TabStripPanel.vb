Namespace Events
''' <summary>
''' A panel VB6 event
''' </summary>
Public Delegate Sub VB6PanelEventHandler(panel As VB6Panel)
End Namespace
