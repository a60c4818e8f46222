Imports System.Drawing.Drawing2D

' Pens, brushes and the text of the Print methods.
Partial Public NotInheritable Class VB6Utils

    ''' <summary>
    ''' A pen of a Color or an OLE colour, for a VB6 DrawStyle: vbInvisible, and DrawMode vbNop, draw nothing, and vbInsideSolid
    ''' keeps the line inside a shape. GDI+ has no raster operations, so the other draw modes draw
    ''' in the pen's color.
    ''' </summary>
    Public Shared Function CreatePen(ByVal penColor As Object, ByVal width As Integer, ByVal drawStyle As VBRUN.DrawStyleConstants, ByVal drawMode As VBRUN.DrawModeConstants, ByVal fillColor As Color, ByVal fillStyle As VBRUN.FillStyleConstants, ByVal lineCap As LineCap) As Pen
        Dim color As Color = FromOleColor6(penColor)
        If drawStyle = VBRUN.DrawStyleConstants.vbInvisible OrElse drawMode = VBRUN.DrawModeConstants.vbNop Then color = Color.Transparent
        Dim pn As New Pen(color, Math.Max(width, 1))
        pn.StartCap = lineCap
        pn.EndCap = lineCap
        ' VB6 draws dashes only on lines one pixel wide.
        If width <= 1 Then
            Select Case drawStyle
                Case VBRUN.DrawStyleConstants.vbDash : pn.DashStyle = DashStyle.Dash
                Case VBRUN.DrawStyleConstants.vbDot : pn.DashStyle = DashStyle.Dot
                Case VBRUN.DrawStyleConstants.vbDashDot : pn.DashStyle = DashStyle.DashDot
                Case VBRUN.DrawStyleConstants.vbDashDotDot : pn.DashStyle = DashStyle.DashDotDot
            End Select
        End If
        If drawStyle = VBRUN.DrawStyleConstants.vbInsideSolid Then pn.Alignment = PenAlignment.Inset
        Return pn
    End Function

    ''' <summary>
    ''' A brush of a Color or an OLE colour, for a VB6 FillStyle: solid, or hatched on a transparent background.
    ''' </summary>
    Public Shared Function CreateBrush(ByVal brushColor As Object, ByVal fillStyle As VBRUN.FillStyleConstants) As Brush
        Dim color As Color = FromOleColor6(brushColor)
        If fillStyle = VBRUN.FillStyleConstants.vbFSSolid Then Return New SolidBrush(color)
        If fillStyle = VBRUN.FillStyleConstants.vbFSTransparent Then Return New SolidBrush(Color.Transparent)
        Return New HatchBrush(VB6FillStyleToNetHatchBrush(fillStyle), color, Color.Transparent)
    End Function

    Public Shared Function VB6FillStyleToNetHatchBrush(ByVal fillStyle As VBRUN.FillStyleConstants) As HatchStyle
        Select Case fillStyle
            Case VBRUN.FillStyleConstants.vbHorizontalLine : Return HatchStyle.Horizontal
            Case VBRUN.FillStyleConstants.vbVerticalLine : Return HatchStyle.Vertical
            Case VBRUN.FillStyleConstants.vbUpwardDiagonal : Return HatchStyle.BackwardDiagonal
            Case VBRUN.FillStyleConstants.vbDownwardDiagonal : Return HatchStyle.ForwardDiagonal
            Case VBRUN.FillStyleConstants.vbCross : Return HatchStyle.Cross
            Case Else : Return HatchStyle.DiagonalCross
        End Select
    End Function

    ''' <summary>
    ''' The DrawStyle that draws a Shape's or Line's BorderStyle: vbTransparent is vbInvisible,
    ''' and the others follow in the same order.
    ''' </summary>
    Public Shared Function VB6BorderStyleToNetDrawStyle(ByVal borderStyle As VBRUN.BorderStyleConstants) As VBRUN.DrawStyleConstants
        Select Case borderStyle
            Case VBRUN.BorderStyleConstants.vbTransparent : Return VBRUN.DrawStyleConstants.vbInvisible
            Case VBRUN.BorderStyleConstants.vbBSInsideSolid : Return VBRUN.DrawStyleConstants.vbInsideSolid
            Case Else : Return CType(borderStyle - 1, VBRUN.DrawStyleConstants)
        End Select
    End Function

    ''' <summary>
    ''' Makes the AutoRedraw buffer of a form, picture box or user control: the size of the control,
    ''' cleared to its BackColor.
    ''' </summary>
    Friend Shared Function CreateAutoRedrawBuffer(ByVal ctrl As Control, ByRef context As BufferedGraphicsContext, ByRef rect As Rectangle) As BufferedGraphics
        context = New BufferedGraphicsContext()
        rect = New Rectangle(0, 0, Math.Max(ctrl.Width, 1), Math.Max(ctrl.Height, 1))
        Dim buffer As BufferedGraphics = context.Allocate(ctrl.CreateGraphics(), rect)
        buffer.Graphics.Clear(ctrl.BackColor)
        Internal.APIWrappers.RegisterBuffer(buffer, rect.Size)
        Return buffer
    End Function

    ''' <summary>
    ''' The text that Print and MsgBox show for a value: Null is "Null", Nothing and Empty are "".
    ''' </summary>
    Public Shared Function GetDisplayString(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        If TypeOf value Is DBNull Then Return "Null"
        Return CStr(value)
    End Function

    ''' <summary>
    ''' The text to print for a Print argument; for a Tab or Spc argument spc gets its column
    ''' (negative for the next print zone) and the text is "".
    ''' </summary>
    Public Shared Function PrepareValueForPrint(ByRef spc As Integer, ByVal value As Object) As String
        If TypeOf value Is TabInfo Then
            spc = CType(value, TabInfo).Column
            Return ""
        End If
        Return GetDisplayString(value)
    End Function

End Class

''' <summary>
''' A Tab(n) argument of the Print methods; a negative Column moves to the next print zone.
''' </summary>
Public Class TabInfo
    Private ReadOnly m_Column As Integer

    Public Sub New(ByVal column As Integer)
        m_Column = column
    End Sub

    Public ReadOnly Property Column() As Integer
        Get
            Return m_Column
        End Get
    End Property
End Class
