Imports System.Windows.Forms

Public Class WindowSubclasser
    Inherits NativeWindow
    Implements IDisposable

    Delegate Sub CallBackProcEventHandler(ByRef m As Message)
    Public Event CallBackProc As CallBackProcEventHandler
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New(ByVal handle As IntPtr)
        AssignHandle(handle)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Handlers run before the default handling and get m by reference, so any changes they
        ' make reach MyBase.WndProc.
        RaiseEvent CallBackProc(m)
        MyBase.WndProc(m)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' ReleaseHandle detaches this object from the window. The flag makes repeated
            ' Dispose calls do nothing.
            MyBase.ReleaseHandle()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
