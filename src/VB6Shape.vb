' Keeps a lightweight shape's position, size, colors and styles in fields, and each setter calls
' InvalidateContainer only when the value actually changes. The container later calls Refresh with
' its Graphics. Refresh converts the stored coordinates to pixels through the container, squares
' off the square, circle and rounded-square variants, and fills with a brush chosen from FillStyle
' and BackStyle. It then outlines the shape with a pen built from the inherited border properties.
' Move sets several fields at once and invalidates a single time.
Imports System.Drawing
Imports System.Drawing.Drawing2D

<VB6Object("VB.Shape", DefaultMember:="Shape")> _
Partial Public Class VB6Shape
    Inherits VB6LightweightControl

    ''' <summary>
    ''' Coordinates stay in the container's units until Refresh converts them through ToPixelsX and
    ''' ToPixelsY. A new shape starts at 0,0 with a size of 1200 by 480.
    ''' </summary>
    Private m_Left As Single
    Private m_Top As Single
    Private m_Width As Single = 1200
    Private m_Height As Single = 480
    ''' <summary>
    ''' These starting colors must match the literals in the Reset and ShouldSerialize methods
    ''' below, or the designer would write or reset to a different color.
    ''' </summary>
    Private m_BackColor As Color = SystemColors.Window
    Private m_FillColor As Color = Color.Black
    Private m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Transparent
    Private m_FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    Private m_Shape As VBRUN.ShapeConstants = VBRUN.ShapeConstants.vbShapeRectangle

    <System.ComponentModel.Category("Layout"), System.ComponentModel.Localizable(True)> _
    Public Shadows Property Left As Single
        Get
            Return m_Left
        End Get
        Set(ByVal value As Single)
            ' Comparing first means setting the same value again does not repaint. For example,
            ' setting Left to 100 twice invalidates only once.
            If m_Left <> value Then
                m_Left = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Layout"), System.ComponentModel.Localizable(True)> _
    Public Shadows Property Top As Single
        Get
            Return m_Top
        End Get
        Set(ByVal value As Single)
            If m_Top <> value Then
                m_Top = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Layout"), System.ComponentModel.Localizable(True)> _
    Public Property Width As Single
        Get
            Return m_Width
        End Get
        Set(ByVal value As Single)
            If m_Width <> value Then
                m_Width = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Layout"), System.ComponentModel.Localizable(True)> _
    Public Property Height As Single
        Get
            Return m_Height
        End Get
        Set(ByVal value As Single)
            If m_Height <> value Then
                m_Height = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
    Public Property BackColor As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            If m_BackColor.Equals(value) = False Then
                m_BackColor = value
                InvalidateContainer()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The designer finds ResetBackColor and ShouldSerializeBackColor by name, so BackColor is
    ''' written to designer code only when it differs from SystemColors.Window.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ResetBackColor()
        BackColor = SystemColors.Window
    End Sub
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function ShouldSerializeBackColor() As Boolean
        Return BackColor.Equals(SystemColors.Window) = False
    End Function

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
    Public Property FillColor As Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal value As Color)
            If m_FillColor.Equals(value) = False Then
                m_FillColor = value
                InvalidateContainer()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the BackColor pair, this keeps FillColor out of designer code while it is black.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function ShouldSerializeFillColor() As Boolean
        Return FillColor.Equals(Color.Black) = False
    End Function
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub ResetFillColor()
        FillColor = Color.Black
    End Sub

    ''' <summary>
    ''' The designer converts the DefaultValue string to the enum type and writes the property only
    ''' when the current value differs from it.
    ''' </summary>
    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(GetType(VB6BackStyleConstants), "0")> _
    Public Property BackStyle As VB6BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As VB6BackStyleConstants)
            If m_BackStyle <> value Then
                m_BackStyle = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(GetType(VBRUN.FillStyleConstants), "1")> _
     Public Property FillStyle As VBRUN.FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            If m_FillStyle <> value Then
                m_FillStyle = value
                InvalidateContainer()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True), System.ComponentModel.DefaultValue(GetType(VBRUN.ShapeConstants), "0")> _
     Public Property Shape As VBRUN.ShapeConstants
        Get
            Return m_Shape
        End Get
        Set(ByVal value As VBRUN.ShapeConstants)
            If m_Shape <> value Then
                m_Shape = value
                InvalidateContainer()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Left is always applied, but Top, Width and Height are skipped when they equal the
    ''' Single.MinValue sentinel. For example, Move(100, , 500) sets Left to 100 and Width to 500
    ''' and keeps Top and Height. Unlike the setters, this repaints even if nothing changed.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        m_Left = left
        If top <> Single.MinValue Then m_Top = top
        If width <> Single.MinValue Then m_Width = width
        If height <> Single.MinValue Then m_Height = height
        InvalidateContainer()
    End Sub

    ''' <summary>
    ''' Paints onto the container's Graphics. Nothing is drawn in design mode or for a hidden
    ''' shape, and a transparent border skips only the outline.
    ''' </summary>
    Protected Friend Overrides Sub Refresh(ByVal gr As Graphics)
        ' All painting happens only at run time. In design mode this method draws nothing.
        If VB6Utils.IsDesignMode = False Then
            If Visible = False Then Return
            ' Position and size go through the same container's converters, so all four values
            ' share its scale. Positions and sizes pass different flags.
            Dim container As IVB6ControlContainer = VB6Utils.GetControlContainer(Me)
            Dim px As Integer = container.ToPixelsX(Left, False)
            Dim py As Integer = container.ToPixelsY(Top, False, False)
            Dim pw As Integer = container.ToPixelsX(Width, True)
            Dim ph As Integer = container.ToPixelsY(Height, True, False)
            ' The three equal-sided shapes are centered on the shorter side. For example, pw 200
            ' and ph 120 give px += 40 and pw = 120, a 120 by 120 square. Integer division
            ' truncates, so a difference of 41 shifts by 20.
            If Shape = VBRUN.ShapeConstants.vbShapeSquare OrElse Shape = VBRUN.ShapeConstants.vbShapeCircle OrElse Shape = VBRUN.ShapeConstants.vbShapeRoundedSquare Then
                If pw > ph Then
                    px += (pw - ph) \ 2
                    pw = ph
                ElseIf pw < ph Then
                    py += (ph - pw) \ 2
                    ph = pw
                End If
            End If
            Dim br As Brush = Nothing
            ' With a transparent fill and a transparent back, no brush is made and nothing is
            ' filled. A solid fill uses FillColor. A hatched fill draws FillColor over either
            ' transparency or BackColor, depending on BackStyle. A transparent fill with an opaque
            ' back paints BackColor.
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                If FillStyle = VBRUN.FillStyleConstants.vbFSSolid Then
                    br = New SolidBrush(FillColor)
                ElseIf BackStyle = VB6BackStyleConstants.Transparent Then
                    br = New System.Drawing.Drawing2D.HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(FillStyle), FillColor, Color.Transparent)
                Else
                    br = New System.Drawing.Drawing2D.HatchBrush(VB6Utils.VB6FillStyleToNetHatchBrush(FillStyle), FillColor, BackColor)
                End If
            ElseIf BackStyle = VB6BackStyleConstants.Opaque Then
                br = New SolidBrush(BackColor)
            End If
            If Not br Is Nothing Then
                Select Case Shape
                    Case VBRUN.ShapeConstants.vbShapeRectangle, VBRUN.ShapeConstants.vbShapeSquare
                        gr.FillRectangle(br, px, py, pw, ph)
                    Case VBRUN.ShapeConstants.vbShapeOval, VBRUN.ShapeConstants.vbShapeCircle
                        gr.FillEllipse(br, px, py, pw, ph)
                    ' Rounded variants take the same FillRectangle call as plain rectangles.
                    Case VBRUN.ShapeConstants.vbShapeRoundedRectangle, VBRUN.ShapeConstants.vbShapeRoundedSquare
                        gr.FillRectangle(br, px, py, pw, ph)
                End Select
                ' A new brush is created on every Refresh, so it is disposed here once the fill is
                ' done.
                br.Dispose()
            End If

            ' BorderStyle, BorderColor and BorderWidth are inherited. A transparent border skips
            ' only the outline, because the fill has already been drawn.
            If BorderStyle = VBRUN.BorderStyleConstants.vbTransparent Then Return
            ' The pen is rebuilt on each paint from the current border settings, and Using
            ' disposes it after the outline.
            Using pn As Pen = VB6Utils.CreatePen(BorderColor, BorderWidth, VB6Utils.VB6BorderStyleToNetDrawStyle(BorderStyle), VBRUN.DrawModeConstants.vbBlackness, Nothing, VBRUN.FillStyleConstants.vbFSTransparent, Drawing2D.LineCap.Flat)
                Select Case Shape
                    Case VBRUN.ShapeConstants.vbShapeRectangle, VBRUN.ShapeConstants.vbShapeSquare
                        gr.DrawRectangle(pn, px, py, pw, ph)
                    Case VBRUN.ShapeConstants.vbShapeOval, VBRUN.ShapeConstants.vbShapeCircle
                        gr.DrawEllipse(pn, px, py, pw, ph)
                    Case VBRUN.ShapeConstants.vbShapeRoundedRectangle, VBRUN.ShapeConstants.vbShapeRoundedSquare
                        gr.DrawRectangle(pn, px, py, pw, ph)
                End Select
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The fill choice here matches the Select in Refresh. This method disposes the brush it is
    ''' given, so the caller must not use that brush afterward.
    ''' </summary>
    Private Sub FillShape(ByVal gr As Graphics, ByVal brush As Brush, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        Select Case Shape
            Case VBRUN.ShapeConstants.vbShapeRectangle, VBRUN.ShapeConstants.vbShapeSquare
                gr.FillRectangle(brush, left, top, width, height)
            Case VBRUN.ShapeConstants.vbShapeOval, VBRUN.ShapeConstants.vbShapeCircle
                gr.FillEllipse(brush, left, top, width, height)
            Case VBRUN.ShapeConstants.vbShapeRoundedRectangle, VBRUN.ShapeConstants.vbShapeRoundedSquare
                gr.FillRectangle(brush, left, top, width, height)
        End Select
        brush.Dispose()
    End Sub

End Class
