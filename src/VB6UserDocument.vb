Imports System.Drawing
Imports DorteTia.VB6Library.Events

''' <summary>The UserDocument object provides a vehicle for editing and viewing compound document components, such as a Word document or an Excel workbook, from within your custom application.</summary>
<VB6Object("VB.UserDocument")>
<System.ComponentModel.DefaultEvent("Click")>
Public Class VB6UserDocument
    Inherits VB6UserControl

    ''' <summary>
    ''' These five properties only store what is assigned. Browsable(False) hides them from the
    ''' property grid, and Hidden keeps the designer from writing them into generated code, so only
    ''' values set in code survive.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.Obsolete("The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ContinuousScroll() As Boolean = True  ' (Boolean) 	Returns or sets a value determining whether the container refreshes while the scrolling. 
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.Obsolete("The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property HScrollSmallChange() As Single = 225 ' (Single) 	Returns or sets the value of the cursor movement by the horizontal scroll bar when the button is clicked. 
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.Obsolete("The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ScrollBars() As VBRUN.ScrollBarConstants = VBRUN.ScrollBarConstants.vbBoth ' (ScrollBarConstants) 	Returns or sets the scroll bar which is used. 
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.Obsolete("The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property VScrollSmallChange() As Single = 225 ' (Single) Returns or sets the value of the cursor movement by the vertical scroll bar when the button is clicked. 
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ObsoleteProperties)>
    <System.Obsolete("The ContinuousScroll,HScrollSmallChange,ScrollBars,VScrollSmallChange, and MinWidth properties aren't supported. These replacement properties retain the value assigned to them but have no effect.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property MinWidth() As Single = 1000 ' (Single) Not implemented.

    ''' <summary>
    ''' The viewport always equals the whole control. Height and width come from Height and Width,
    ''' and the origin is fixed at 0, 0 because SetViewport stores nothing.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.Obsolete("The ViewportHeight,ViewportLeft,ViewportTop,and ViewportWidth properties aren't supported. These replacement properties return the value of the Height,Left,Top, and Width properties, respectively.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ViewportHeight() As Single ' Returns the visible area of the UserDocument in height.
        Get
            Return Me.Height
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.Obsolete("The ViewportHeight,ViewportLeft,ViewportTop,and ViewportWidth properties aren't supported. These replacement properties return the value of the Height,Left,Top, and Width properties, respectively.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ViewportLeft() As Single ' (Single) Allows you to move display information of the area in the x-axis direction.
        Get
            Return 0
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.Obsolete("The ViewportHeight,ViewportLeft,ViewportTop,and ViewportWidth properties aren't supported. These replacement properties return the value of the Height,Left,Top, and Width properties, respectively.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ViewportTop() As Single ' (Single) Allows you to move display information of the area in the y-axis direction. 
        Get
            Return 0
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_ViewportProperties)>
    <System.Obsolete("The ViewportHeight,ViewportLeft,ViewportTop,and ViewportWidth properties aren't supported. These replacement properties return the value of the Height,Left,Top, and Width properties, respectively.")>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ViewportWidth() As Single ' (Single) Returns the visible area of the UserDocument in width. 
        Get
            Return Me.Width
        End Get
    End Property

    ''' <summary>
    ''' Prints a screen capture, not a redraw. Whatever is actually shown over the client area,
    ''' including overlapping windows, is what gets printed, so the control should be visible and
    ''' unobscured first.
    ''' </summary>
    Public Sub PrintForm()
        Using g As Graphics = Me.CreateGraphics()
            ' The Graphics argument gives the bitmap the display's resolution. A client area with
            ' zero width or height makes this constructor throw.
            Using bmp As New Bitmap(ClientRectangle.Width, ClientRectangle.Height, g)
            Using bmpGraphics As Graphics = Graphics.FromImage(bmp)
                ' CopyFromScreen works in screen coordinates, so the client origin is converted
                ' with PointToScreen. A 300 by 200 client area becomes a 300 by 200 bitmap
                ' starting at its top-left pixel.
                bmpGraphics.CopyFromScreen(
                    PointToScreen(New Point(ClientRectangle.Left, ClientRectangle.Top)),
                    New Point(0, 0), New Size(ClientRectangle.Width, ClientRectangle.Height))
            End Using
            ' The image is placed at 0, 0 at its pixel size, given to the printer in twips. EndDoc follows
            ' at once, so each call ends its own print job.
            Printer6.PaintPicture(bmp, 0, 0, bmp.Width * Screen6.TwipsPerPixelX, bmp.Height * Screen6.TwipsPerPixelY, -32768, -32768, -32768, -32768, 0)
            Printer6.EndDoc()
            End Using
        End Using
    End Sub ' (Sub) Outputs an image of the UserDocument to the Printer object.

    ''' <summary>
    ''' Both arguments are ignored, so ViewportLeft and ViewportTop stay 0.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_SetViewport)>
    <System.Obsolete("The SetViewport method isn't supported. This replacement method does nothing.")>
    Public Sub SetViewport(left As Single, top As Single)
        ' Changes the ViewportLeft and ViewportTop property settings without resizing the document.
    End Sub ' (Sub)

    ''' <summary>Occurs after the value of the ScrollBar control changes.</summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserDocument_Scroll)>
    <System.Obsolete("The Scroll event isn't supported")>
    Public Event Scroll As VB6EventHandler

End Class
