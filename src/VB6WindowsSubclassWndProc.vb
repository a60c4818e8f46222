''' <summary>
''' Pass a Windows message through the subclassing proc
''' </summary>
''' <param name="msg">The message ID</param>
''' <param name="wParam">The first parameter of the message</param>
''' <param name="lParam">The second parameter of the message</param>
Public Delegate Function VB6WindowsSubclassWndProc(hWnd As Integer, msg As Integer, wParam As Integer, lParam As Integer) As Integer
