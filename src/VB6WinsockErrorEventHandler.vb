''' <summary>
''' A VB6 events emitting conditions that may arise in the course of sending or receiving a file
''' </summary>
''' <param name="Number">Error code</param>
''' <param name="Description">Brief textual description of the error </param>
''' <param name="Scode">Windows-supplied error or status code</param>
''' <param name="Source">Name of the component that generated the error</param>
''' <param name="HelpFile">Fully qualified path to a Microsoft Windows help file or custom help file</param>
''' <param name="HelpContext">Topic ID in the help file specified in the HelpFile property</param>
''' <param name="CancelDisplay">BuiltIn parameter used to cancel a customized error handling routine</param>
Public Delegate Sub VB6WinsockErrorEventHandler(Number As Short, ByRef Description As String, Scode As Integer, Source As String, HelpFile As String, HelpContext As Integer, ByRef CancelDisplay As Boolean)
