''' <summary>
''' A VB6 event that occurs each time a file is successfully sent to a remote computer.
''' </summary>
''' <param name="bytesSent">The total number of bytes of the file that have been successfully sent</param>
''' <param name="bytesRemaining">The number of bytes remaining to be sent in order to complete sending the file</param>
Public Delegate Sub VB6WinsockSendProgressEventHandler(bytesSent As Integer, bytesRemaining As Integer)
