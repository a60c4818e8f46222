Namespace Events
''' <summary>
''' A tree node VB6 event
''' </summary>
Public Delegate Sub VB6TreeNodeEventHandler(node As VB6Node)
End Namespace
