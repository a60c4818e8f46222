' A lightweight control that keeps two endpoints in its container's coordinate units and draws a
' straight segment between them. Each coordinate setter stores a new value and asks the container
' to repaint only when the value actually changes. Refresh later reads the four coordinates,
' converts them to pixels through the control's container, and draws with a pen built from the
' border settings.
Imports System.ComponentModel

<VB6Object("VB.Line", DefaultMember:="Visible")> Public Class VB6Line
    Inherits VB6LightweightControl

    ''' <summary>
    ''' Endpoint coordinates are held in container units, not pixels; conversion happens only in
    ''' Refresh.
    ''' </summary>
    Private m_X1 As Single
    Private m_X2 As Single
    Private m_Y1 As Single
    Private m_Y2 As Single

    <Category("Layout"), Localizable(True)> _
    Public Property X1() As Single
        Get
            Return m_X1
        End Get
        Set(ByVal value As Single)
            ' Assigning the current value is skipped, so it triggers no repaint.
            If Not m_X1 = value Then
                m_X1 = value

                ' repaint control
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property X2() As Single
        Get
            Return m_X2
        End Get
        Set(ByVal value As Single)
            If Not m_X2 = value Then
                m_X2 = value

                ' repaint control
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property Y1() As Single
        Get
            Return m_Y1
        End Get
        Set(ByVal value As Single)
            If Not m_Y1 = value Then
                m_Y1 = value

                ' repaint control
                InvalidateContainer()
            End If
        End Set
    End Property

    <Category("Layout"), Localizable(True)> _
    Public Property Y2() As Single
        Get
            Return m_Y2
        End Get
        Set(ByVal value As Single)
            If Not m_Y2 = value Then
                m_Y2 = value

                ' repaint control
                InvalidateContainer()
            End If
        End Set
    End Property

    '
    ' Draws the line.
    '
    Protected Friend Overrides Sub Refresh(ByVal gr As Drawing.Graphics)
        ' In design mode this method draws nothing at all.
        If Not VB6Utils.IsDesignMode Then
            If Not Visible Then
                Exit Sub
            End If
            ' A transparent border style hides the line even while Visible is true.
            If BorderStyle = VBRUN.BorderStyleConstants.vbTransparent Then
                Exit Sub
            End If
            ' get container information
            Dim container As IVB6ControlContainer
            container = VB6Utils.GetControlContainer(Me)

            ' Each endpoint is converted on its own, so swapping the two endpoints draws the same
            ' segment.
            Dim px1 As Integer = container.ToPixelsX(X1, False)
            Dim py1 As Integer = container.ToPixelsY(Y1, False, False)
            Dim px2 As Integer = container.ToPixelsX(X2, False)
            Dim py2 As Integer = container.ToPixelsY(Y2, False, False)
            ' The Using block disposes the pen after its single draw, and flat caps end the stroke
            ' at the endpoints.
            Using pn As Drawing.Pen = VB6Utils.CreatePen(BorderColor, BorderWidth, VB6Utils.VB6BorderStyleToNetDrawStyle(BorderStyle), VBRUN.DrawModeConstants.vbBlackness, Nothing, VBRUN.FillStyleConstants.vbFSTransparent, Drawing.Drawing2D.LineCap.Flat)
                gr.DrawLine(pn, px1, py1, px2, py2)
            End Using
        End If
    End Sub
End Class
