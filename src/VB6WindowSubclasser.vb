Imports System.Windows.Forms

''' <summary>
''' A class that intercepts Windows messages using the Win32 subclassing
''' </summary>
Public Class VB6WindowSubclasser
    Inherits NativeWindow
    Implements IDisposable

    ''' <summary>
    ''' The callback delegate reference
    ''' </summary>
    Private ProcessMessage As VB6WindowsSubclassWndProc

    ''' <summary>
    ''' CTOR
    ''' </summary>
    ''' <param name="hWnd">The parent handle</param>
    ''' <param name="processMessage">The callback that will process the windows messages</param>
    Public Sub New(hWnd As Integer, processMessage As VB6WindowsSubclassWndProc)

        ' Checked before AssignHandle, so a failed constructor leaves the window unsubclassed and
        ' WndProc never calls a null delegate.
        If processMessage Is Nothing Then
            Throw New ArgumentException("Callback delegate can't be Nothing")
        End If

        ' Stored before AssignHandle, because messages may reach WndProc as soon as the handle is
        ' assigned.
        Me.ProcessMessage = processMessage

        MyBase.AssignHandle(New IntPtr(hWnd))

    End Sub

    ''' <summary>
    ''' The Windows Procedure
    ''' </summary>
    ''' <param name="m">A Windows Message object</param>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim outer As Message = CurrentMessage
        CurrentMessage = m
        Try
            ' Pass the message to the callback
            m.Result = New IntPtr(ProcessMessage(m.HWnd.ToInt32(), m.Msg, CInt((m.WParam.ToInt64() << 32) >> 32), CInt((m.LParam.ToInt64() << 32) >> 32)))
        Finally
            CurrentMessage = outer
        End Try
    End Sub

    ''' <summary>
    ''' The message WndProc is handling: CallWindowProc passes it on with its full values, which
    ''' the callback's Integer arguments cut to 32 bits on a 64-bit machine.
    ''' </summary>
    Private CurrentMessage As Message

    ''' <summary>
    ''' Call the Win32 utility to answer Windows message.
    ''' </summary>
    ''' <param name="hWnd">The window handle</param>
    ''' <param name="msg">The message ID</param>
    ''' <param name="wParam">The first parameter of the message</param>
    ''' <param name="lParam">The second parameter of the message</param>
    ''' <remarks>This method was created to avoid polluting the main code with the Windows API definitions</remarks>
    Public Function CallWindowProc(hWnd As Integer, msg As Integer, wParam As Integer, lParam As Integer) As Integer

        Dim m As Message =
            Message.Create(
                New IntPtr(hWnd), msg, New IntPtr(wParam), New IntPtr(lParam)
            )
        If CurrentMessage.Msg = msg AndAlso CurrentMessage.HWnd.ToInt32() = hWnd AndAlso CurrentMessage.WParam.ToInt32() = wParam AndAlso CurrentMessage.LParam.ToInt32() = lParam Then m = CurrentMessage

        ' DefWndProc calls the window procedure that was in place before subclassing and bypasses
        ' WndProc, so the callback is not re-entered.
        MyBase.DefWndProc(m)

        ' IntPtr.ToInt32 throws OverflowException if a 64-bit result does not fit in 32 bits.
        Return m.Result.ToInt32()

    End Function

    ''' <summary>
    ''' Dispose method
    ''' </summary>
    Sub Dispose() Implements System.IDisposable.Dispose
        ' Repeat calls do nothing, so ReleaseHandle runs at most once.
        If Not Me.disposedValue Then
            ' Release the subclassing
            Me.ReleaseHandle()
            Me.disposedValue = True
            GC.SuppressFinalize(Me)
        End If

    End Sub

    Dim disposedValue As Boolean = False        ' To detect redundant calls.

End Class
