Namespace Events
''' <summary>
''' A list item VB6 event
''' </summary>
Public Delegate Sub VB6ListItemEventHandler(item As VB6ListItem)
End Namespace
