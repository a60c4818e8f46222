Namespace Events
''' <summary>
''' A column header VB6 event
''' </summary>
Public Delegate Sub VB6ColumnHeaderEventHandler(header As VB6ColumnHeader)
End Namespace
