Namespace Events
''' <summary>
''' A buttonmenu VB6 event
''' </summary>
Public Delegate Sub VB6ButtonMenuEventHandler(buttonMenu As VB6ButtonMenu)
End Namespace
