''' <summary>
''' A generic object VB6 event
''' </summary>
Public Delegate Sub VB6ObjectEventHandler(ByRef evInfo As VB6EventInfo)
