''' <summary>
''' The VB6 Printer object. A printer is a device this machine lacks: each page is drawn into a
''' Letter-size bitmap at 96 DPI, and EndDoc hands the document's pages to PrintedPages, where
''' they can be looked at. Coordinates are in twips, as in VB6.
''' </summary>
<VB6Object("VB.Printer")> _
Public Class VB6Printer

    Private Const PageWidthPixels As Integer = 816
    Private Const PageHeightPixels As Integer = 1056

    Private ReadOnly m_DeviceName As String
    Private m_Pages As New List(Of Bitmap)
    Private m_PrintedPages As New List(Of Bitmap)
    Private m_Graphics As Graphics

    Public Property PrinterObject As Object
    Public Property CurrentX As Single
    Public Property CurrentY As Single
    Public Property Font As Font = New Font(FontFamily.GenericSansSerif, 10)
    Public Property ForeColor As Color = Color.Black

    Public Sub New()
        Me.New("")
    End Sub

    Friend Sub New(ByVal deviceName As String)
        m_DeviceName = deviceName
    End Sub

    Public ReadOnly Property DeviceName As String
        Get
            Return m_DeviceName
        End Get
    End Property

    Public ReadOnly Property Width As Single
        Get
            Return PageWidthPixels * VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)
        End Get
    End Property

    Public ReadOnly Property Height As Single
        Get
            Return PageHeightPixels * VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)
        End Get
    End Property

    ''' <summary>
    ''' The number of the page being drawn, from 1.
    ''' </summary>
    Public ReadOnly Property Page As Integer
        Get
            Return Math.Max(m_Pages.Count, 1)
        End Get
    End Property

    ''' <summary>
    ''' The pages of the documents that EndDoc has finished, in order.
    ''' </summary>
    Public ReadOnly Property PrintedPages As List(Of Bitmap)
        Get
            Return m_PrintedPages
        End Get
    End Property

    Private Function ToPixelX(ByVal value As Single) As Single
        Return value / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)
    End Function

    Private Function ToPixelY(ByVal value As Single) As Single
        Return value / VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)
    End Function

    ''' <summary>
    ''' The current page's surface; the document's first drawing starts page 1.
    ''' </summary>
    Private Function PageGraphics() As Graphics
        If m_Graphics Is Nothing Then
            Dim bmp As New Bitmap(PageWidthPixels, PageHeightPixels)
            m_Pages.Add(bmp)
            m_Graphics = Graphics.FromImage(bmp)
            m_Graphics.Clear(Color.White)
        End If
        Return m_Graphics
    End Function

    ''' <summary>
    ''' Draws a picture at x1, y1, stretched to width1 by height1 where they are given; the
    ''' -32768 of an omitted argument keeps the picture's own size.
    ''' </summary>
    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = -32768, Optional ByVal height1 As Single = -32768, Optional ByVal x2 As Single = -32768, Optional ByVal y2 As Single = -32768, Optional ByVal width2 As Single = -32768, Optional ByVal height2 As Single = -32768, Optional ByVal opcode As Integer = 0)
        Dim w As Single = If(width1 = -32768, picture.Width, ToPixelX(width1))
        Dim h As Single = If(height1 = -32768, picture.Height, ToPixelY(height1))
        Dim src As New RectangleF(If(x2 = -32768, 0, x2), If(y2 = -32768, 0, y2), If(width2 = -32768, picture.Width, width2), If(height2 = -32768, picture.Height, height2))
        PageGraphics().DrawImage(picture, New RectangleF(ToPixelX(x1), ToPixelY(y1), w, h), src, GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Prints the values at CurrentX, CurrentY and moves to the start of the next line.
    ''' </summary>
    Public Sub Print(ByVal ParamArray values() As Object)
        Dim text As String = String.Concat(values.Select(Function(v) VB6Utils.GetDisplayString(v)))
        Dim gr As Graphics = PageGraphics()
        Using br As New SolidBrush(ForeColor)
            gr.DrawString(text, Font, br, ToPixelX(CurrentX), ToPixelY(CurrentY))
        End Using
        CurrentX = 0
        CurrentY += gr.MeasureString(If(text = "", "X", text), Font).Height * VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, False)
    End Sub

    ''' <summary>
    ''' Ends the page; the next drawing starts a new one at the top.
    ''' </summary>
    Public Sub NewPage()
        PageGraphics()
        m_Graphics.Dispose()
        m_Graphics = Nothing
        CurrentX = 0
        CurrentY = 0
    End Sub

    ''' <summary>
    ''' Ends the document: its pages go to PrintedPages.
    ''' </summary>
    Public Sub EndDoc()
        If m_Graphics IsNot Nothing Then m_Graphics.Dispose()
        m_Graphics = Nothing
        m_PrintedPages.AddRange(m_Pages)
        m_Pages = New List(Of Bitmap)
        CurrentX = 0
        CurrentY = 0
    End Sub

    ''' <summary>
    ''' Drops the document being drawn.
    ''' </summary>
    Public Sub KillDoc()
        If m_Graphics IsNot Nothing Then m_Graphics.Dispose()
        m_Graphics = Nothing
        m_Pages = New List(Of Bitmap)
        CurrentX = 0
        CurrentY = 0
    End Sub

End Class
