Imports System.Runtime.InteropServices

Namespace Internal

    ''' <summary>
    ''' What the library once asked of the Windows API, done with .NET and Mono. The AutoRedraw
    ''' buffers of forms, picture boxes and user controls are registered here, so that their
    ''' content can be copied and their pixels read. What only Windows can do (the native
    ''' animation window, the foreground process, What's-This mode) is a plain stand-in that lets
    ''' the caller go on.
    ''' </summary>
    Friend NotInheritable Class APIWrappers

        Private Shared ReadOnly Buffers As New List(Of BufferedGraphics)
        Private Shared ReadOnly BufferHdcs As New Dictionary(Of IntPtr, KeyValuePair(Of BufferedGraphics, Size))

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Remembers an AutoRedraw buffer, and the device handle its Graphics hands out.
        ''' </summary>
        Friend Shared Sub RegisterBuffer(ByVal buffer As BufferedGraphics, ByVal size As Size)
            Buffers.RemoveAll(Function(b) GraphicsOf(b) Is Nothing)
            Buffers.Add(buffer)
            Dim hdc As IntPtr = buffer.Graphics.GetHdc()
            buffer.Graphics.ReleaseHdc(hdc)
            BufferHdcs(hdc) = New KeyValuePair(Of BufferedGraphics, Size)(buffer, size)
        End Sub

        ''' <summary>
        ''' A buffer's Graphics; Nothing once the buffer is disposed, which Mono reports by throwing.
        ''' </summary>
        Private Shared Function GraphicsOf(ByVal buffer As BufferedGraphics) As Graphics
            Try
                Return buffer.Graphics
            Catch ex As ArgumentException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Copies what an AutoRedraw buffer holds onto another surface.
        ''' </summary>
        Friend Shared Sub CopyGraphics(ByVal source As Graphics, ByVal destination As Graphics, ByVal rect As Rectangle)
            Dim buffer As BufferedGraphics = Buffers.Find(Function(b) GraphicsOf(b) Is source)
            If buffer IsNot Nothing Then buffer.Render(destination)
        End Sub

        ''' <summary>
        ''' The OLE color of a pixel of an AutoRedraw buffer, by the device handle of its
        ''' Graphics, or else of the window ctrl, as it shows on the screen; -1 for a point outside
        ''' it, as VB6's Point returns.
        ''' </summary>
        Friend Shared Function GetPixelColor(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal ctrl As Control) As Integer
            Dim entry As KeyValuePair(Of BufferedGraphics, Size)
            If Not BufferHdcs.TryGetValue(hdc, entry) Then
                If x < 0 OrElse y < 0 OrElse x >= ctrl.ClientSize.Width OrElse y >= ctrl.ClientSize.Height Then Return -1
                Using pixel As New Bitmap(1, 1)
                    Using g As Graphics = Graphics.FromImage(pixel)
                        g.CopyFromScreen(ctrl.PointToScreen(New Point(x, y)), Point.Empty, New Size(1, 1))
                    End Using
                    Return ColorTranslator.ToOle(pixel.GetPixel(0, 0))
                End Using
            End If
            If x < 0 OrElse y < 0 OrElse x >= entry.Value.Width OrElse y >= entry.Value.Height Then Return -1
            Using bmp As New Bitmap(entry.Value.Width, entry.Value.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    entry.Key.Render(g)
                End Using
                Return ColorTranslator.ToOle(bmp.GetPixel(x, y))
            End Using
        End Function

        Friend Shared Sub DestroyIconHandle(ByVal handle As IntPtr)
            ' The icon was copied by the caller; the GDI+ handle goes with the garbage collector.
        End Sub

        ''' <summary>
        ''' No keyboard state is shared under X11, so Insert counts as off.
        ''' </summary>
        Friend Shared Function GetInsKeyState() As Boolean
            Return False
        End Function

        Friend Shared Function GetMouseLeftKeyState() As Boolean
            Return (Control.MouseButtons And MouseButtons.Left) <> 0
        End Function

        ''' <summary>
        ''' The foreground window's process can't be asked for here; this process stands for it.
        ''' </summary>
        Friend Shared Function GetForegroundProcessID() As Integer
            Return Process.GetCurrentProcess().Id
        End Function

        ''' <summary>
        ''' Lets pending input through before an activated window is used.
        ''' </summary>
        Friend Shared Sub WaitUntilInputFocus()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Opens a help file at a topic: the What's This topic when whatsThisHelp is set.
        ''' </summary>
        Friend Shared Sub ShowHelp(ByVal hWnd As IntPtr, ByVal helpFile As String, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer, ByVal whatsThisHelp As Boolean)
            Dim topic As Integer = If(whatsThisHelp, whatsThisHelpID, helpContextID)
            If String.IsNullOrEmpty(helpFile) OrElse topic = 0 Then Return
            Help.ShowHelp(Control.FromHandle(hWnd), helpFile, HelpNavigator.TopicId, topic.ToString())
        End Sub

        ''' <summary>
        ''' What's This mode needs the Windows help pointer: a stand-in that does nothing.
        ''' </summary>
        Friend Shared Sub WhatsThisMode(ByVal hWnd As IntPtr)
        End Sub

        ' The Windows animation window (SysAnimate32) can't be had: these are stand-ins that let
        ' VB6Animation's calls go on without showing a clip.

        Friend Shared Sub LoadCommonControlsLib()
        End Sub

        Friend Shared Sub LoadAnimation(ByVal hWnd As HandleRef, ByVal fileName As String)
        End Sub

        Friend Shared Sub StartPlay(ByVal hWnd As HandleRef, ByVal repeatCount As Short, ByVal startFrame As Short, ByVal endFrame As Short)
        End Sub

        Friend Shared Sub StopPlay(ByVal hWnd As HandleRef)
        End Sub

        Friend Shared Sub UnloadAnimation(ByVal hWnd As HandleRef)
        End Sub

    End Class

End Namespace
