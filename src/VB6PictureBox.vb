Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports DorteTia.VB6Library.Events
Imports VBRUN

<DefaultEvent("Click"), VB6Object("VB.PictureBox", DefaultMember:="Picture")>
Partial Public Class VB6PictureBox
  Implements IVB6Control
  Implements IVB6BoundControl
  Implements IVB6ControlContainer

#Region "Private member variables"
  Private Shared crlfArr As Char() = New Char() {ChrW(13), ChrW(10)}
  Private m_AutoSize As Boolean
  Private IgnoreUntilThisMsg As Integer
  Private AltHasBeenProcessed As Boolean
  Private IgnorePaintEvent As Boolean
  Private IgnoreInvalidate As Boolean
  Private m_Appearance As VB6AppearanceConstants
  Private m_BorderStyle As VB6BorderStyleConstants
  Private m_TransparentControls As List(Of Control)
  Private RatioX As Single
  Private RatioY As Single
  Private m_ScaleMode As ScaleModeConstants
  Private m_ScaleLeft As Single
  Private m_ScaleTop As Single
  Private m_AutoRedraw As Boolean
  Protected AutoRedrawContext As BufferedGraphicsContext
  Protected AutoRedrawGraphics As BufferedGraphics
  Protected AutoRedrawRect As Rectangle
  Private m_CurrentX As Single
  Private m_CurrentY As Single
  Private m_DrawStyle As DrawStyleConstants
  Private m_DrawWidth As Short
  Private m_FillColor As Color
  Private m_FillStyle As FillStyleConstants
  Private m_ForeColor As Color
  Private m_MousePointer As MousePointerConstants
  Private m_MouseIcon As Bitmap
  Private m_DrawMode As DrawModeConstants
  Private m_hDCGraphics As Graphics
  Private m_hDC As Integer
  Private m_DataChanged As Boolean
  Private m_DataField As String
  Private m_DataFormat As VB6StdDataFormat
  Private m_DataMember As String
  Private m_DataSource As Object
  Private m_DataFormatValues As String
  Private m_RealDataSource As IVB6DataSource
  Private m_HelpContextID As Integer
  Private m_WhatsThisHelpID As Integer
  Private m_OLEDragMode As OLEDragConstants
  Private m_OLEDropMode As OLEDropConstants
#End Region

#Region "Constructor"
  Public Sub New()
    MyBase.New()

    ' set defaults
    m_AutoSize = False
    ' Appearance is set before the BorderStyle property below, because SetBorderStyle reads it
    ' to pick Fixed3D.
    m_Appearance = VB6AppearanceConstants.ThreeD
    m_BorderStyle = VB6BorderStyleConstants.FixedSingle

    ' the TwipsPerPixelX and TwipsPerPixelY functions return the current DPI setting
    RatioX = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX()
    ' Twips per pixel follows the screen DPI. At 96 DPI both ratios are 15, so a 200-pixel
    ' client has ScaleWidth 3000.
    RatioY = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY()

    ' default scale mode is vbTwips for Form and PictureBox
    m_ScaleMode = ScaleModeConstants.vbTwips
    m_ScaleLeft = 0
    m_ScaleTop = 0

    m_DrawStyle = DrawStyleConstants.vbSolid
    m_DrawWidth = 1
    m_FillColor = Color.Black
    m_FillStyle = FillStyleConstants.vbFSTransparent
    ' ForeColor is stored in its own field. Setting the ForeColor property later does not change
    ' MyBase.ForeColor.
    m_ForeColor = MyBase.ForeColor
    m_MousePointer = MousePointerConstants.vbDefault
    ' DrawMode always reports this value. The field is passed to CreatePen by every drawing
    ' method.
    m_DrawMode = DrawModeConstants.vbBlackness
    m_hDC = 0
    m_DataChanged = False
    m_DataField = ""
    m_DataMember = ""
    m_DataSource = Nothing
    m_DataFormatValues = ""
    m_RealDataSource = Nothing
    m_OLEDragMode = OLEDragConstants.vbOLEDragManual
    m_OLEDropMode = OLEDropConstants.vbOLEDropNone

    ' The property is used rather than the field so that MyBase.BorderStyle and the picture
    ' layout are applied too.
    BorderStyle = VB6BorderStyleConstants.FixedSingle

    ' no background image is ever sized automatically
    BackgroundImageLayout = ImageLayout.None

    ' disables automatic adjustments if this control was re-located or resized
    ' by code in any method that is invoked before the form is shown
    AutoScaleMode = AutoScaleMode.None

  End Sub
#End Region

#Region "Private methods"

  Protected Function ObjectIsInitializing() As Boolean
    ' "Initializing" here means the control has no parent form yet. The test is about placement,
    ' not the constructor state.
    Return FindForm() Is Nothing
  End Function

  ' ensure that pressing arrow keys don't move the focus, even if control is inside a ContainerControl
  Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
    ' keyData includes modifier keys, so Shift, Ctrl or Alt with an arrow does not match and
    ' follows the base rules.
    If keyData = Keys.Up Or keyData = Keys.Down Or _
        keyData = Keys.Left Or keyData = Keys.Right Then
      Return True
    Else
      Return MyBase.IsInputKey(keyData)
    End If
  End Function

#End Region

#Region "Common properties"

  Public Shadows Property Name() As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal Value As String)
      MyBase.Name = Value
    End Set
  End Property

  ' NOTE: property not exposed in .NET 
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public ReadOnly Property Index() As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ' NOTE: property not exposed in .NET 
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Container() As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal Value As Object)
      VB6Utils.ChangeContainer(Me, Value)
    End Set
  End Property

  ' NOTE: property not exposed in .NET 
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ' NOTE: property not exposed in .NET
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property Align() As AlignConstants
    Get
      Select Case MyBase.Dock
        Case DockStyle.Top
          Return AlignConstants.vbAlignTop
        Case DockStyle.Bottom
          Return AlignConstants.vbAlignBottom
        Case DockStyle.Left
          Return AlignConstants.vbAlignLeft
        Case DockStyle.Right
          Return AlignConstants.vbAlignRight
        Case Else
          ' DockStyle.Fill has no matching alignment and reads as vbAlignNone.
          Return AlignConstants.vbAlignNone
      End Select
    End Get
    Set(ByVal Value As AlignConstants)
      Select Case Value
        Case AlignConstants.vbAlignNone : MyBase.Dock = DockStyle.None
        Case AlignConstants.vbAlignTop : MyBase.Dock = DockStyle.Top
        Case AlignConstants.vbAlignBottom : MyBase.Dock = DockStyle.Bottom
        Case AlignConstants.vbAlignLeft : MyBase.Dock = DockStyle.Left
        Case AlignConstants.vbAlignRight : MyBase.Dock = DockStyle.Right
        Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  <Category("Behavior"), DefaultValue(False), Localizable(True)> _
  Public Overrides Property AutoSize() As Boolean
    Get
      Return m_AutoSize
    End Get
    Set(ByVal Value As Boolean)
      m_AutoSize = Value
      ' The resize and picture re-render happen immediately, not on the next paint.
      RenderPicture()
    End Set
  End Property

#End Region

#Region "Picture"
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Browsable(False)> _
  Public Property Picture() As Image
    Get
      Return MyBase.BackgroundImage
    End Get
    Set(ByVal Value As Image)
      MyBase.BackgroundImage = Value
      ' A new picture erases all drawn output, both on screen and in the buffer.
      ' ClearGraphics(False) then calls RenderPicture. Setting BackgroundImage also raises
      ' Change through OnBackgroundImageChanged.
      ClearGraphics(False)
    End Set
  End Property

  ' called when the AutoSize, BorderStyle or Picture property is set
  Private Sub RenderPicture()
    If Me.Picture Is Nothing Then Exit Sub
    Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
    Dim gr As Graphics

    If AutoSize = True Then
      MyBase.BackgroundImageLayout = ImageLayout.None
      ' AutoSize makes the control the picture size plus the border. For example, a 100x50
      ' picture with a border size of 4x4 gives a 104x54 control. This resize runs OnResize,
      ' which may grow the AutoRedraw buffer.
      Me.Size = New Size(Me.Picture.Width + borderSize.Width, _
                                   Me.Picture.Height + borderSize.Height)
    Else
      ' Without AutoSize, a metafile is stretched over the control and a bitmap is shown at its
      ' own size from the top-left corner.
      MyBase.BackgroundImageLayout = Functions.IIF(TypeOf Me.Picture Is Metafile, ImageLayout.Stretch, ImageLayout.None)
    End If
    ' cache the image in the internal buffer if necessary
    If AutoRedraw = True Then
      gr = AllocateGraphics(Nothing)
      ' The picture is copied into the buffer scaled to the client area, which is the control
      ' size minus the border.
      gr.DrawImage(Me.Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
      VB6Utils.RefreshLightweightControls(Me, gr)
      ReleaseGraphics(gr)
    ElseIf AutoRedrawGraphics IsNot Nothing Then
      ' discard the backbuffer
      AutoRedrawGraphics.Dispose()
      ' When AutoRedraw is off, the buffer is discarded. Anything drawn persistently before is
      ' lost, and later paints use the Picture alone.
      AutoRedrawGraphics = Nothing
    End If

    ' don't raise a Paint event for this repaint
    IgnorePaintEvent = True
    ' The invalidation is also skipped while Paint handlers run. In that case IgnorePaintEvent
    ' stays set until a later paint clears it.
    InvalidateMe()
  End Sub

  ' return True if background was drawn, False if no background was previously output
  Private Function RenderAutoRedrawGraphics(ByVal gr As Graphics) As Boolean
    If AutoRedrawGraphics IsNot Nothing Then
      ' A Graphics with an outstanding GetHdc cannot be drawn on through GDI+. The DC handed out
      ' by hDC has to be released before Render and taken again afterwards.
      If m_hDC <> 0 AndAlso gr Is m_hDCGraphics Then
        m_hDCGraphics.ReleaseHdc()
      End If
      ' copy cached graphics to the requested Graphics object
      AutoRedrawGraphics.Render(gr)
      ' The DC is taken again so hDC keeps returning a live handle. The number may differ from
      ' the one callers read earlier, so callers should read hDC again after a repaint.
      If m_hDC <> 0 AndAlso gr Is m_hDCGraphics Then
        m_hDC = m_hDCGraphics.GetHdc().ToInt32()
      End If
      Return True
    Else
      Return False
    End If
  End Function

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Image() As Image
    Get
      Dim bmp As Bitmap
      Dim gr As Graphics
      ' ensure a buffer is allocated if necessary
      Dim saveAutoRedraw As Boolean = AutoRedraw
      AutoRedraw = True
      ' then create a new Bitmap from the buffered graphics
      gr = AllocateGraphics(Nothing)
      ' The bitmap has the buffer size, which can be larger than the control after it has
      ' shrunk.
      bmp = New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
      Using g2 As Graphics = Graphics.FromImage(bmp)
        ' copy graphics from cache
        APIWrappers.CopyGraphics(gr, g2, AutoRedrawRect)
      End Using
      ' AutoRedraw is restored, but a buffer allocated while it was True is kept.
      AutoRedraw = saveAutoRedraw
      Return bmp
    End Get
  End Property

  Protected Overrides Sub WndProc(ByRef m As Message)
    ' Message &H128 arriving while Alt is held starts a one-time suppression: every message,
    ' this one included, is dropped until the next WM_ERASEBKGND (&H14). AltHasBeenProcessed is
    ' never reset, so this happens at most once for the life of the control.
    If AltHasBeenProcessed = False AndAlso m.Msg = &H128 AndAlso ModifierKeys = Keys.Alt Then
      ' ignore all messages until the next WM_ERASEBKGND (&H14)
      IgnoreUntilThisMsg = &H14
      ' do this only once
      AltHasBeenProcessed = True
    ElseIf IgnoreUntilThisMsg <> 0 Then
      ' ignore all messages until a given one comes
      If m.Msg = IgnoreUntilThisMsg Then
        ' don't ignore messages anymore after this
        IgnoreUntilThisMsg = 0
      End If
      ' Suppressed messages, including the &H14 that ends the suppression, never reach
      ' MyBase.WndProc.
      Exit Sub
    ElseIf m.Msg = &H14 Then
      ' discard WM_ERASEBKGND if the parent form asks its children to ignore it
      Dim frm As VB6Form = TryCast(Me.Parent, VB6Form)
      ' Only the erase message is filtered here. Every other message still goes to the base
      ' procedure.
      If frm IsNot Nothing AndAlso frm.ChildrenMustIgnoreEraseBackground Then Exit Sub
    End If
    MyBase.WndProc(m)
  End Sub

  Public Shadows Event Paint As VB6EventHandler

  ' this resembles what happens with VB6 forms and PictureBoxes
  Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    MyBase.OnPaint(e)
    ' IgnorePaintEvent is a one-shot flag. RenderPicture sets it, and the next paint consumes it
    ' without running the cached output or the Paint event. A second RenderPicture before that
    ' paint still suppresses only one.
    If IgnorePaintEvent Then
      ' do nothing but reset the flag (used to avoid calling VB6 code after setting the Picture property)
      IgnorePaintEvent = False
    Else
      If AutoRedrawGraphics IsNot Nothing Then
        ' output the cached graphics
        RenderAutoRedrawGraphics(e.Graphics)
      ElseIf Me.Picture IsNot Nothing AndAlso BackgroundImageLayout = ImageLayout.None Then
        ' paint current background image, taking into account the height of the main menu
        e.Graphics.DrawImage(Me.Picture, 0, VB6Utils.GetMainMenuHeight(Me))
      End If
      ' With AutoRedraw True the buffer already holds the output, so the Paint event is not
      ' raised.
      If Not AutoRedraw Then
        ' fire the Paint event
        Try
          ' While the Paint handlers run, InvalidateMe and RefreshMe do nothing. Drawing methods
          ' or Cls called from a Paint handler therefore cannot queue another paint and repaint
          ' without end.
          IgnoreInvalidate = True
          VB6Utils.DispatchEvent(Me, "Paint")
        Finally
          IgnoreInvalidate = False
        End Try
      End If
    End If

    ' Lightweight controls are drawn last in every case, so they stay on top of the cached
    ' graphics and the background picture.
    VB6Utils.RefreshLightweightControls(Me, e.Graphics)
  End Sub

  Private Sub RefreshMe()
    If Not IgnoreInvalidate Then
      MyBase.Refresh()
    End If
  End Sub

  Private Sub InvalidateMe()
    If Not IgnoreInvalidate Then
      MyBase.Invalidate()
    End If
  End Sub

#End Region

#Region "Events"
  Public Shadows Event Resize As VB6EventHandler

  Protected Overrides Sub OnResize(ByVal e As EventArgs)
    Dim rect As Rectangle

    ' allocate a new buffer only if necessary
    If AutoRedrawGraphics IsNot Nothing Then
      ' The buffer only grows. Each side is the larger of the control size and the old buffer.
      ' For example, a 300x200 buffer with the control resized to 250x400 becomes 300x400.
      ' Shrinking keeps the buffer, so drawings outside the visible area come back if the
      ' control grows again.
      rect = New Rectangle(0, 0, Math.Max(MyBase.Width, AutoRedrawRect.Width), Math.Max(MyBase.Height, AutoRedrawRect.Height))
      ' do this only if size is actually increased
      If rect.Width <> AutoRedrawRect.Width OrElse rect.Height <> AutoRedrawRect.Height Then
        ' resize the cache buffer
        Dim newBuffer As BufferedGraphics = AutoRedrawContext.Allocate(Me.CreateGraphics(), rect)
        ' The new buffer is cleared to BackColor first. The area beyond the old content then
        ' shows the background instead of undefined pixels.
        newBuffer.Graphics.Clear(MyBase.BackColor)
        ' copy the current bitmap onto the new buffer
        APIWrappers.CopyGraphics(AutoRedrawGraphics.Graphics, newBuffer.Graphics, rect)
        ' destroy the old AutoRedraw buffer
        If AutoRedrawGraphics.Graphics IsNot Nothing Then
          AutoRedrawGraphics.Graphics.Dispose()
        End If
        AutoRedrawGraphics.Dispose()
        ' update pointers to the buffered graphics
        AutoRedrawGraphics = newBuffer
        AutoRedrawRect = rect
      End If
    End If
    MyBase.OnResize(e)
    VB6EventDispatcher.Raise(Me, "Resize")
  End Sub

  ' The Change event is raised when the picture changes
  Public Event Change As VB6EventHandler

  Protected Overrides Sub OnBackgroundImageChanged(ByVal e As EventArgs)
    MyBase.OnBackgroundImageChanged(e)
    ' Change is raised for every picture replacement, including clearing after a drag that moved
    ' the picture away and values pushed by data binding.
    VB6EventDispatcher.Raise(Me, "Change")
  End Sub

#End Region

#Region "Properties for Forms, PictureBoxes and UserControls"

  <DefaultValue(GetType(VB6AppearanceConstants), "1"), Localizable(True), Category("Appearance")> _
  Public Property Appearance() As VB6AppearanceConstants
    Get
      Return m_Appearance
    End Get
    Set(ByVal Value As VB6AppearanceConstants)
      ' Values other than Flat and ThreeD are reported through VB6Errors.InvalidPropertyValue.
      If Value <> VB6AppearanceConstants.Flat AndAlso Value <> VB6AppearanceConstants.ThreeD Then
        VB6Errors.InvalidPropertyValue(Nothing)
      End If
      If m_Appearance <> Value Then
        m_Appearance = Value
        SetBorderStyle()
      End If
    End Set
  End Property

  ' NOTE: link to the VB6 BorderStyle property
  <Localizable(True), Category("Appearance"), DefaultValue(GetType(VB6BorderStyleConstants), "1")> _
  Public Shadows Property BorderStyle() As VB6BorderStyleConstants
    Get
      Return m_BorderStyle
    End Get
    Set(ByVal Value As VB6BorderStyleConstants)
      If Value <> VB6BorderStyleConstants.None AndAlso Value <> VB6BorderStyleConstants.FixedSingle Then
        VB6Errors.InvalidPropertyValue(Nothing)
      End If
      m_BorderStyle = Value
      SetBorderStyle()
    End Set
  End Property

  ' set .Net border properties based on BorderStyle and Appearance VB6 properties
  Private Sub SetBorderStyle()
    ' None gives no border, Flat gives FixedSingle and ThreeD gives Fixed3D. The border width
    ' changes the client size, which is why the picture is rendered again.
    If BorderStyle = VB6BorderStyleConstants.None Then
      MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
    Else
      If Appearance = VB6AppearanceConstants.Flat Then
        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Else
        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      End If
    End If
    ' redraw picture with correct border width
    RenderPicture()
  End Sub

  ' NOTE: property added due to architectural differences
  ' lazy evaluation for better performance
  Protected Friend Property TransparentControls() As List(Of Control) Implements IVB6ControlContainer.TransparentControls
    Get
      Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
    End Get
    Set(ByVal Value As List(Of Control))
      m_TransparentControls = Value
    End Set
  End Property

  ' AFAIK any other control doesn't create transparency's problems
  Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As ControlEventArgs) _
    Handles MyBase.ControlAdded, MyBase.ControlRemoved
    If TypeOf e.Control Is VB6Image OrElse _
        TypeOf e.Control Is VB6Label Then
      ' Only images and labels affect transparency. Clearing the cached list makes the next
      ' TransparentControls read rebuild it from Me.Controls.
      m_TransparentControls = Nothing
    End If
  End Sub

  ' minimal implementation of scale properties and methods
  <Category("Scale"), DefaultValue(1)> _
  Public Property ScaleMode() As ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
    Get
      Return m_ScaleMode
    End Get
    Set(ByVal newScaleMode As ScaleModeConstants)
      SetUserScaleMode(newScaleMode)
    End Set
  End Property

  ' workaround to avoid serializing chunks of numbers in scale properties
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeScaleMode() As Boolean
    ' ScaleMode is written only when it differs from the vbTwips default set in the constructor.
    Return ScaleMode <> ScaleModeConstants.vbTwips
  End Function

  <Category("Scale"), DefaultValue(CSng(0))> _
  Public Property ScaleLeft() As Single
    Get
      Return m_ScaleLeft
    End Get
    Set(ByVal Value As Single)
      If Value <> ScaleLeft Then
        ' SetUserScaleMode runs before the new value is stored. When the mode really changes it
        ' resets m_ScaleLeft and m_ScaleTop to 0, so storing first would lose the value.
        SetUserScaleMode()
        m_ScaleLeft = Value
      End If
    End Set
  End Property

  ' workaround to avoid serializing chunks of numbers in scale properties
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeScaleLeft() As Boolean
    ' ScaleLeft and ScaleTop are written only for a user scale with a non-zero offset, so
    ' ordinary controls carry no scale values in designer code.
    Return ScaleMode = ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0
  End Function

  <Category("Scale"), DefaultValue(0.0!)> _
  Public Property ScaleTop() As Single
    Get
      Return m_ScaleTop
    End Get
    Set(ByVal Value As Single)
      If Value <> ScaleTop Then
        SetUserScaleMode()
        m_ScaleTop = Value
      End If
    End Set
  End Property

  ' workaround to avoid serializing chunks of numbers in scale properties
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeScaleTop() As Boolean
    Return ScaleMode = ScaleModeConstants.vbUser AndAlso ScaleTop <> 0
  End Function

  <Category("Scale")> _
  Public Property ScaleWidth() As Single
    Get
      Return ClientRectangle.Width * RatioX
    End Get
    Set(ByVal Value As Single)
      If Value <> ScaleWidth Then
        SetUserScaleMode()
        ' The ratio is units per pixel for the current client width. A client width of 0 makes
        ' this Single division produce infinity. Resizing the control later does not change the
        ' ratio, so ScaleWidth then scales with the new width.
        RatioX = Value / ClientRectangle.Width
      End If
    End Set
  End Property

  ' workaround to avoid serializing chunks of numbers in scale properties
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeScaleWidth() As Boolean
    ' Width and height are written only for a user scale. For any other mode they follow from
    ' the control size and the mode ratio.
    Return ScaleMode = ScaleModeConstants.vbUser
  End Function

  <Category("Scale")> _
  Public Property ScaleHeight() As Single
    Get
      Return ClientRectangle.Height * RatioY
    End Get
    Set(ByVal Value As Single)
      If Value <> ScaleHeight Then
        SetUserScaleMode()
        RatioY = Value / ClientRectangle.Height
      End If
    End Set
  End Property

  ' workaround to avoid serializing chunks of numbers in scale properties
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeScaleHeight() As Boolean
    Return ScaleMode = ScaleModeConstants.vbUser
  End Function

  ' change the scale mode and recalculate the scale ratios
  Private Sub SetUserScaleMode(Optional ByVal newScaleMode As ScaleModeConstants = ScaleModeConstants.vbUser)
    Dim saveScaleMode As Integer
    saveScaleMode = Me.ScaleMode
    m_ScaleMode = newScaleMode
    ' In design mode only the mode is stored. Ratios and offsets stay as they are, so the
    ' designer does not serialize values computed at run time.
    If VB6Utils.IsDesignMode = False Then
      ' make all operations only at run-time to avoid serializing values in designer

      ' reset properties now if scale really changed
      If saveScaleMode = newScaleMode Then Exit Sub
      ' Offsets are kept while the control has no parent form yet. Designer-generated code can
      ' then set ScaleLeft and ScaleTop before or after ScaleMode in any order.
      If ObjectIsInitializing() = False Then
        ' don't reset scale offset if object is being initialized
        m_ScaleLeft = 0
        m_ScaleTop = 0
      End If
      ' calculates the ratio
      If newScaleMode <> ScaleModeConstants.vbUser Then
        ' vbUser keeps the current ratios. They are set explicitly through ScaleWidth,
        ' ScaleHeight or Scale.
        RatioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
        RatioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
      End If
    End If
  End Sub

  ' wrapper of the .Invalidate method
  Private Sub IVB6ControlContainer_Invalidate() Implements IVB6ControlContainer.Invalidate
    InvalidateMe()
  End Sub

  ' change coordinate system for this object
  ' the receiving method (e.g. the Line or Circle method) invokes the ToPixelXXX
  ' methods to convert values before rendering graphics
  <VB6Annotation(GraphicMethod:=True)> _
  Public Shadows Sub Scale(ByVal ParamArray args As Single())
    If args.Length = 0 Then
      ' if no argument, switch scale to twips
      SetUserScaleMode(ScaleModeConstants.vbTwips)
    ElseIf args.Length = 4 Then
      ' Scale(x1, y1, x2, y2) takes two corners, not a size. For example, Scale(0, 0, 100, 50)
      ' on a 200x100 client gives ScaleWidth 100 and RatioX = 100 / 200 = 0.5 units per pixel.
      ' Corners given in reverse order give a negative width, which flips that axis.
      ScaleLeft = args(0)
      ScaleTop = args(1)
      ScaleWidth = args(2) - args(0)
      ScaleHeight = args(3) - args(1)
    Else
      ' any other number of elements isn't accepted
      Throw New ArgumentException("Invalid number of arguments")
    End If
  End Sub

  Public Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
    Return ScaleXY(width, fromScale, toScale, True)
  End Function

  Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
    Return ScaleXY(height, fromScale, toScale, False)
  End Function

  ' helper function
  Private Function ScaleXY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
    Dim k As Single

    ' never scale while in designer
    If DesignMode Then Return value

    ' Docs are incorrect when they say that omitted paramters are passed as 0. 
    ' See article http://support.microsoft.com/default.aspx?scid=kb;EN-US;186827
    If fromScale < 0 AndAlso toScale < 0 Then
      ' none is specified: convert himetric to user scalemode
      fromScale = ScaleModeConstants.vbHimetric
      toScale = ScaleMode
    ElseIf fromScale < 0 OrElse toScale < 0 Then
      Err.Raise(448)
    ElseIf fromScale < 0 Then
      fromScale = ScaleMode
    ElseIf toScale < 0 Then
      toScale = ScaleMode
    End If
    If fromScale = 0 OrElse toScale = 0 Then
      Err.Raise(5)
    End If

    ' convert the value to pixels
    k = VB6Utils.UnitToPixelRatio(fromScale, xAxis)
    ' Each ratio is units per pixel, so dividing gives pixels and multiplying gives the target
    ' units. For example, with a from-ratio of 15 and a to-ratio of 1, a value of 1500 becomes
    ' 100 / ... more precisely 1500 / 15 * 1 = 100.
    value /= k
    ' now apply the scale
    k = VB6Utils.UnitToPixelRatio(toScale, xAxis)
    value *= k
    Return value
  End Function

  ' convert from the current scale to pixels
  Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
    If isSize = False Then x -= ScaleLeft
    ' A position first has the scale origin subtracted and is then divided by units per pixel.
    ' For example, ScaleLeft 100 and RatioX 15 turn x = 400 into (400 - 100) / 15 = 20 pixels.
    ' CType rounds halves to even, so 2.5 becomes 2. Sizes skip the offset.
    Return CType(x / RatioX, Integer)
  End Function

  ' convert to the current scale from pixels
  Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
    Dim res As Single = x * RatioX
    If isSize = False Then res += ScaleLeft
    Return res
  End Function

  ' convert from the current scale to pixels
  Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
    If isSize = False Then y -= ScaleTop
    Dim res As Integer = CType(y / RatioY, Integer)
    If isSize = False AndAlso ignoreMenu = False Then
      ' Only positions are moved down by the main menu height. Sizes and callers passing
      ' ignoreMenu stay unshifted.
      res += VB6Utils.GetMainMenuHeight(Me)
    End If
    Return res
  End Function

  ' convert to the current scale from pixels
  Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
    If isSize = False AndAlso ignoreMenu = False Then
      ' This is the inverse of ToPixelsY. The menu height is removed before scaling, so both
      ' conversions round-trip except for integer rounding.
      y -= VB6Utils.GetMainMenuHeight(Me)
    End If
    Dim res As Single = y * RatioY
    If isSize = False Then res += ScaleTop
    Return res
  End Function

  ' convert from the current scale to pixels for both coordinates
  Friend Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, _
          Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Point
    Dim x1, y1 As Integer
    x1 = ToPixelsX(x, isSize)
    y1 = ToPixelsY(y, isSize, ignoreMenu)
    Return New Point(x1, y1)
  End Function

  ' convert to the current scale from pixels for both coordinates
  Friend Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, _
          Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As PointF
    Dim x1, y1 As Single
    x1 = FromPixelsX(x, isSize)
    y1 = FromPixelsY(y, isSize, ignoreMenu)
    Return New PointF(x1, y1)
  End Function


  ' AutoRedraw property
  <DefaultValue(False), Category("Behavior")> _
  Public Property AutoRedraw() As Boolean
    Get
      Return Me.m_AutoRedraw
    End Get
    Set(ByVal Value As Boolean)
      ' update the flag
      Me.m_AutoRedraw = Value
    End Set
  End Property

  ' clear image and graphics, optionally restoring the saved graphics
  ' note: doesn't invoke the ClearGraphics method on child controls
  Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
    ' avoid flickering while clearing
    SetRedrawFlag(False)
    ' Redraw is switched off while clearing, so the blank background is not shown before the
    ' picture and cached graphics are painted back.
    Using gr As Graphics = CreateGraphics()
      ' first clear the background
      gr.Clear(BackColor)
      If AutoRedrawGraphics IsNot Nothing Then
        If preserveSavedGraphics = True Then
          ' restore graphics copying the cached Graphics
          RenderAutoRedrawGraphics(gr)
        Else
          ' erase saved graphics and redraw the background Picture 
          AutoRedrawGraphics.Graphics.Clear(BackColor)
          RenderPicture()
        End If
      Else
        ' redraw the background Picture
        RenderPicture()
      End If
      ' refresh lightweight controls
      VB6Utils.RefreshLightweightControls(Me, gr)
    End Using
    ' reactivate redrawing before refreshing
    SetRedrawFlag(True)
    ' Redraw has to be enabled again before this refresh. If it were still off, the refresh
    ' would show nothing.
    RefreshMe()
  End Sub

  Private Sub SetRedrawFlag(ByVal enabled As Boolean)
    ' do nothing if the control isn't visible
    If Me.Visible = False Then Exit Sub
    ' send a WM_SETREDRAW message to the control
    Dim m As Message = Message.Create(Me.Handle, &HB, Functions.IIF(enabled, New IntPtr(1), IntPtr.Zero), IntPtr.Zero)
    ' This calls MyBase.WndProc directly, so the message skips the filtering in this class's
    ' WndProc override. Reading Me.Handle would create the window if it does not exist yet,
    ' which is why a hidden control is skipped above.
    MyBase.WndProc(m)
  End Sub

  ' the Graphics object shouldn't be released if the AutoRedraw is True
  ''' <summary>
  ''' The Graphics to draw on: the AutoRedraw buffer, made on first use, or a new one for the
  ''' window; ReleaseGraphics takes it back.
  ''' </summary>
  Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
    If Not AutoRedraw Then Return CreateGraphics()
    If AutoRedrawGraphics Is Nothing Then AutoRedrawGraphics = VB6Utils.CreateAutoRedrawBuffer(Me, AutoRedrawContext, AutoRedrawRect)
    Return AutoRedrawGraphics.Graphics
  End Function

  Protected Sub ReleaseGraphics(ByVal gr As Graphics)
    ' Callers must pass every Graphics from AllocateGraphics back here and must not dispose it
    ' themselves. With AutoRedraw True the Graphics is kept and the Invalidate makes the new
    ' drawing visible. Otherwise drawing has already gone to the screen and the object is
    ' disposed.
    If AutoRedraw = True Then
      ' do nothing but post a Paint event
      InvalidateMe()
    Else
      gr.Dispose()
    End If
  End Sub

  ' invokes the Protected ReleaseGraphics method
  Private Sub IVB6ControlContainer_ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
    ReleaseGraphics(gr)
  End Sub

  ' coordinates of last graphic method
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property CurrentX() As Single
    Get
      Return m_CurrentX
    End Get
    Set(ByVal Value As Single)
      m_CurrentX = Value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property CurrentY() As Single
    Get
      Return m_CurrentY
    End Get
    Set(ByVal Value As Single)
      m_CurrentY = Value
    End Set
  End Property

  ' DrawStyle property
  <DefaultValue(GetType(DrawStyleConstants), "0"), Category("Behavior")> _
  Public Property DrawStyle() As DrawStyleConstants
    Get
      Return m_DrawStyle
    End Get
    Set(ByVal Value As DrawStyleConstants)
      m_DrawStyle = Value
    End Set
  End Property

  ' DrawWidth property
  <DefaultValue(CShort(1)), Category("Behavior")> _
  Public Property DrawWidth() As Short
    Get
      Return m_DrawWidth
    End Get
    Set(ByVal Value As Short)
      If Value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
      m_DrawWidth = Value
    End Set
  End Property

  <Localizable(True), Category("Behavior")> _
  Public Property FillColor() As Color
    Get
      Return m_FillColor
    End Get
    Set(ByVal Value As Color)
      m_FillColor = Value
    End Set
  End Property

  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeFillColor() As Boolean
    Return Not FillColor.Equals(Color.Black)
  End Function

  ' FillStyle property
  <DefaultValue(GetType(FillStyleConstants), "1"), Category("Behavior")> _
  Public Property FillStyle() As FillStyleConstants
    Get
      Return m_FillStyle
    End Get
    Set(ByVal Value As FillStyleConstants)
      m_FillStyle = Value
    End Set
  End Property

  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeFillStyle() As Boolean
    Return FillStyle <> FillStyleConstants.vbFSTransparent
  End Function
#End Region

#Region "Methods for Forms, PictureBoxes and UserControls (1)"

  ' the Cls method clears both the buffered and unbuffered graphics
  Public Sub Cls()
    ' With AutoRedraw True the buffer itself is erased. With AutoRedraw False only the screen is
    ' cleared and any buffer left from earlier persistent drawing is painted back.
    ClearGraphics(Not AutoRedraw)
    ' the current position is reset on completion of this method
    CurrentX = ScaleLeft
    ' The position is reset to the scale origin, not to 0, so a user scale with ScaleLeft 100
    ' starts the next Print at x = 100.
    CurrentY = ScaleTop
  End Sub

  ' NOTE: circles are always round when aspect is 1
  <VB6Annotation(GraphicMethod:=True)> _
  Public Sub Circle(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, _
                    Optional ByVal color As Object = Nothing, _
                    Optional ByVal arcStart As Double = 0, _
                    Optional ByVal arcEnd As Double = 2 * Math.PI, _
                    Optional ByVal aspect As Single = 1)

    ' use the current ForeColor property as the default color for lines
    If color Is Nothing Then color = ForeColor

    ' shift coordinates if requested
    If (options And GraphicsOptions.Step) <> 0 Then
      x += CurrentX
      y += CurrentY
    End If

    ' calculate the Point objects used to draw the ellipse
    Dim centerPoint, pt1Point, pt2Point As Point
    Dim width1, height1 As Single
    width1 = radius
    height1 = radius

    Dim x1, y1, x2, y2 As Single
    ' apply the aspect to x and y
    If aspect < 1 Then
      ' aspect below 1 shrinks the vertical radius and aspect above 1 shrinks the horizontal
      ' one, so the given radius is always the larger axis. For example, radius 100 gives 100x50
      ' with aspect 0.5 and 50x100 with aspect 2.
      height1 *= aspect
    ElseIf aspect > 1 Then
      width1 /= aspect
    End If
    x1 = x - width1 : y1 = y - height1
    x2 = x + width1 : y2 = y + height1

    ' convert all points to pixels
    centerPoint = ScaleCoordsToPixels(x, y)
    pt1Point = ScaleCoordsToPixels(x1, y1)
    pt2Point = ScaleCoordsToPixels(x2, y2)

    ' build the rectangle to be passed to DrawEllipse
    Dim r As New Rectangle(Math.Min(pt1Point.X, pt2Point.X), _
      Math.Min(pt1Point.Y, pt2Point.Y), _
      Math.Abs(pt2Point.X - pt1Point.X), _
      Math.Abs(pt2Point.Y - pt1Point.Y))

    ' make the circle round when aspect is 1
    If aspect = 1 AndAlso r.Width <> r.Height Then
      ' Different X and Y ratios can make a circle with aspect 1 non-square in pixels. The width
      ' is used for both sides and the square is centred vertically. For example, a 40x30 box
      ' becomes 40x40 moved up by (30 - 40) \ 2 = -5.
      r = New Rectangle(r.X, r.Y + (r.Height - r.Width) \ 2, r.Width, r.Width)
    End If

    Dim gr As Graphics = AllocateGraphics(Nothing)
    ' draw either part of the ellipse or a full ellipse
    If arcStart = 0 AndAlso arcEnd = 2 * Math.PI Then
      ' fill the shape, if necessary
      If FillStyle <> FillStyleConstants.vbFSTransparent Then
        Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
          gr.FillEllipse(br, r)
        End Using
      End If

      ' we can now create a temp pen and draw the shape
      Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
        gr.DrawEllipse(pen, r)
      End Using
    Else
      ' if one of the two args is negative, the relevant radius is drawn
      Dim drawStartRadius As Boolean = arcStart < 0
      ' A negative angle means "draw the radius to this point", and its absolute value is the
      ' angle. A start of -0 equals 0 and draws no radius.
      Dim drawEndRadius As Boolean = arcEnd < 0
      ' angles are inverted because our Y axis is upside-down for VB
      arcStart = 2 * Math.PI - Math.Abs(arcStart)
      arcEnd = 2 * Math.PI - Math.Abs(arcEnd)
      ' GDI+ angles run clockwise in degrees with Y pointing down, so each angle is mirrored as
      ' 2π minus the angle and the arc is drawn from the end angle. For example, start π/2 and
      ' end π become 3π/2 and π, giving a sweep of π/2 that starts at 180°.
      Dim arcSweep As Double = arcStart - arcEnd
      ' avoids negative values for arcSweep
      If arcSweep < 0 Then arcSweep += 2 * Math.PI

      ' first fill the shape, if necessary (only when the path is closed)
      If drawStartRadius AndAlso drawEndRadius AndAlso FillStyle <> FillStyleConstants.vbFSTransparent Then
        Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
          ' A pie is filled only when both radii are drawn, because only then is the outline
          ' closed.
          gr.FillPie(br, r, ToDegrees(arcEnd), ToDegrees(arcSweep))
        End Using
      End If

      ' we can now create a temp pen and draw the shape
      Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
        ' then draw the arc -- angles must be expressed in degrees for .NET
        gr.DrawArc(pen, r, ToDegrees(arcEnd), ToDegrees(arcSweep))

        ' draw the radii, if requested
        If drawStartRadius Then gr.DrawLine(pen, centerPoint, EvalLineEndPoint(x, y, radius, aspect, arcStart))
        If drawEndRadius Then gr.DrawLine(pen, centerPoint, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
      End Using
    End If
    ReleaseGraphics(gr)

    ' on exit, assign the X and Y values to the CurrentX and CurrentY properties
    CurrentX = x
    ' CurrentX and CurrentY end at the centre, after any Step offset, not on the arc.
    CurrentY = y
  End Sub

  ' helper function for the Circle method: returns the end of the line of a given length and angle
  ' (angle is in radians)
  Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, ByVal length As Single, _
      ByVal aspect As Single, ByVal radians As Double) As Point
    Dim xl, yl As Single
    ' The angle here is already mirrored for screen space. Cos and sin give the offset from the
    ' centre in user units before the aspect is applied.
    xl = CSng(length * Math.Cos(radians))
    yl = CSng(length * Math.Sin(radians))
    ' account for flipped axes
    If ScaleWidth < 0 Then xl = -xl
    ' A negative scale flips the axis in ToPixels. The offset is negated so the radius still
    ' meets the arc drawn in pixel space.
    If ScaleHeight < 0 Then yl = -yl
    ' apply the aspect to x and y
    If aspect < 1 Then
      yl *= aspect
    ElseIf aspect > 1 Then
      xl /= aspect
    End If
    Return ScaleCoordsToPixels(x + xl, y + yl)
  End Function

  ' overload that draws from the current position
  <VB6Annotation(GraphicMethod:=True)> _
  Public Sub Line(ByVal options As GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, _
          Optional ByVal color As Integer = &H80000000I)
    ' convert the Step flag into the Step2 flag
    If (options And GraphicsOptions.Step) <> 0 Then
      ' In this overload the start is CurrentX and CurrentY, so Step has to apply to the end
      ' point. It becomes Step2, which adds x1 and y1 to x2 and y2.
      options = (options And Not GraphicsOptions.Step) Or GraphicsOptions.Step2
    End If
    Line(options, CurrentX, CurrentY, x2, y2, If(color = &H80000000I, Nothing, CObj(color)))
  End Sub

  ' the Line method includes the code for the PSet method, too
  <VB6Annotation(GraphicMethod:=True)> _
  Public Sub Line(ByVal options As GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, _
          ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Object = Nothing)

    ' use the current ForeColor property as the default color for lines
    If color Is Nothing Then color = ForeColor

    ' shift coordinates if requested
    If (options And GraphicsOptions.Step) <> 0 Then
      x1 += CurrentX
      y1 += CurrentY
    End If
    ' Step2 is applied after Step. The end is relative to the start after the start has been
    ' shifted, so Step and Step2 together chain both offsets from CurrentX and CurrentY.
    If (options And GraphicsOptions.Step2) <> 0 Then
      x2 += x1
      y2 += y1
    End If

    ' calculate the two Point objects to be passed to DrawLine
    Dim pt1Point, pt2Point As Point
    pt1Point = ScaleCoordsToPixels(x1, y1)
    pt2Point = ScaleCoordsToPixels(x2, y2)
    ' build the rectangle to be passed to DrawRectangle or FillRectangle
    Dim r As New Rectangle(Math.Min(pt1Point.X, pt2Point.X), _
      Math.Min(pt1Point.Y, pt2Point.Y), _
      Math.Abs(pt2Point.X - pt1Point.X), _
      Math.Abs(pt2Point.Y - pt1Point.Y))

    Dim gr As Graphics = AllocateGraphics(Nothing)
    ' Box is tested before BoxFilled, so if both flags are set an unfilled rectangle is drawn.
    If (options And GraphicsOptions.Box) <> 0 Then
      ' draw a rectangle
      Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
        gr.DrawRectangle(pen, r)
      End Using
    ElseIf (options And GraphicsOptions.BoxFilled) <> 0 Then
      ' draw a filled rectangle
      Using br As Brush = VB6Utils.CreateBrush(color, FillStyleConstants.vbFSSolid)
        ' A filled box always uses a solid brush in the line colour and ignores FillStyle and
        ' FillColor.
        gr.FillRectangle(br, r)
      End Using
    Else
      ' draw a simple line
      Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Round)
        ' Plain lines use round caps and boxes flat caps, so a very short line still shows as a
        ' dot of DrawWidth size. PSet relies on this.
        gr.DrawLine(pen, pt1Point, pt2Point)
      End Using
    End If
    ReleaseGraphics(gr)

    ' on exit, assign the X and Y values to the CurrentX and CurrentY properties
    CurrentX = x2
    ' The new position is the absolute end point after Step2, so consecutive Step lines continue
    ' from here.
    CurrentY = y2
  End Sub

  <VB6Annotation(GraphicMethod:=True)> _
  Public Sub PSet(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Object = Nothing)
    ' PSet method is implemented with a special call to the Line method: a line as long as
    ' the current DrawWidth, starting at the given point
    Dim drawWidth2 As Single = FromPixelsX(Me.DrawWidth, True)
    ' A point is a horizontal line from (x, y) as long as DrawWidth in pixels, converted to
    ' current units. For example, DrawWidth 3 with RatioX 15 gives a length of 45 units. The
    ' Step flag still offsets the start from CurrentX and CurrentY.
    Line(options Or GraphicsOptions.Step2, x, y, drawWidth2, 0, color)
  End Sub


  ' retrieve the color of a pixel at a given coordinate 
  Public Function Point(ByVal x As Single, ByVal y As Single) As Integer
    Dim pt As Point = ScaleCoordsToPixels(x, y)
    Dim gr As Graphics = AllocateGraphics(Nothing)
    ' the hDC must be released before retrieving the color 
    If m_hDC <> 0 Then m_hDCGraphics.ReleaseHdc()
    ' Same rule as in RenderAutoRedrawGraphics. The DC lent out through hDC is released first so
    ' this Graphics can hand out its own DC. m_hDC is refreshed afterwards and may change value.
    Dim c As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), pt.X, pt.Y, Me)
    gr.ReleaseHdc()
    If m_hDC <> 0 Then m_hDC = m_hDCGraphics.GetHdc().ToInt32()
    ReleaseGraphics(gr)
    Return c
  End Function

#End Region

#Region "Print methods"

  Public Sub PrintLine(ByVal ParamArray arguments As Object())
    Print(arguments)
    ' MyClass makes the trailing CrLf go through this class's Print even if a derived class
    ' overrides it, which ends the line and resets CurrentX to ScaleLeft.
    MyClass.Print(ControlChars.CrLf)
  End Sub

  ' Tab, Spc and a string can be passed to the Print method.
  ' - Tab(n) and Spc(n) functions move CurrentX
  ' - string is analyzed and linefeed and tab chars are correctly handled
  <VB6Annotation(GraphicMethod:=True)> _
  Public Sub Print(ByVal ParamArray arguments As Object())
    Dim gr As Graphics = AllocateGraphics(Nothing)
    Dim strFormat As New StringFormat(StringFormatFlags.FitBlackBox)
    strFormat.LineAlignment = StringAlignment.Near
    Dim sb As New StringBuilder()

    ' preserve ForeColor in a brush object 
    Using br As Brush = New SolidBrush(ForeColor)
      For Each arg As Object In arguments
        Select Case True
          Case TypeOf arg Is TabInfo
            ' a previous string can be now printed
            PrintString(sb, gr, br, strFormat)

            ' Text gathered so far is drawn before any Tab or Spc, so the new position is
            ' computed from where that text ended.
            With DirectCast(arg, TabInfo)
              If .Column < 0 Then
                ' this is a Spc(n)
                Dim s As String = Space(15)
                Dim interval As Single = TextWidth(s) * 1.5!
                ' The position moves to the next multiple of the interval, which is the measured
                ' width of 15 spaces times 1.5. For example, with an interval of 90 and CurrentX
                ' 100 it moves to 180. When it is already on a multiple it moves a full
                ' interval.
                CurrentX += interval - (CurrentX Mod interval)
              Else
                ' this is a Tab(n)
                Dim s As String = Space(Math.Max(.Column - 1, 0))
                Dim threshold As Single = TextWidth(s) * 1.5!
                ' Tab(n) targets the width of n - 1 spaces times 1.5, so Tab(1) and Tab(0) both
                ' target 0. If the text has already passed the target, printing moves down one
                ' line and still continues at the target.
                If threshold < CurrentX Then
                  ' printing continues on the next line
                  CurrentY += TextHeight("Gg")
                End If
                CurrentX = threshold
              End If
            End With
          Case Else
            ' convert value to its display string
            Dim s As String = VB6Utils.GetDisplayString(arg)
            ' put the string to print in the string builder
            sb.Append(s)
        End Select
      Next

      ' continue printing any remaining string
      PrintString(sb, gr, br, strFormat)
    End Using   ' frees the brush

    ReleaseGraphics(gr)
  End Sub

  ' print a string preserving newlines and Tab chars
  Private Sub PrintString(ByVal sb As StringBuilder, ByVal gr As Graphics, ByVal brush As Brush, ByVal strFormat As StringFormat)
    Const options As RegexOptions = RegexOptions.Compiled

    ' An empty buffer draws nothing and leaves CurrentX and CurrentY as they are.
    If sb.Length = 0 Then Exit Sub
    ' split the text into newlines, tabs and plain text
    Dim mc As MatchCollection = Regex.Matches(sb.ToString(), "\r\n|\r|\n|\t|[^\r\n\t]+", options)
    ' reset the stringbuilder object
    sb.Length = 0
    ' The pattern makes CrLf one token, so "ab" + CrLf + "cd" gives three tokens and moves down
    ' one line, not two. A lone Cr or Lf also counts as a line break.
    For ctr As Integer = 0 To mc.Count - 1
      Dim token As String = mc.Item(ctr).Value
      Select Case token
        Case ControlChars.Cr, ControlChars.Lf, ControlChars.CrLf
          CurrentX = ScaleLeft
          CurrentY += TextHeight("Gg")

        Case ControlChars.Tab
          ' Tab char moves to next x position, spaced in intervals of 8 spaces (1.5 times their measured width)
          Dim s As String = Space(8)
          Dim threshold As Single = TextWidth(s) * 1.5!
          ' Tab stops are measured from x = 0 in current units, not from ScaleLeft. The stop
          ' interval is 1.5 times the width of 8 spaces, and a position already on a stop moves
          ' a full interval.
          CurrentX += (threshold - CurrentX Mod threshold)

        Case Else
          ' a normal string
          Dim pt As Point = ScaleCoordsToPixels(CurrentX, CurrentY)
          ' The text's top-left corner is placed at CurrentX and CurrentY, which includes the
          ' main menu offset added by ToPixelsY.
          gr.DrawString(token, Font, brush, pt.X, pt.Y, strFormat)
          ' update CurrentX property only if this is the last token
          ' or the following token isn't a newline
          If ctr = mc.Count - 1 OrElse mc.Item(ctr + 1).Value.IndexOfAny(crlfArr) < 0 Then
            ' The next line break resets CurrentX to ScaleLeft anyway, so the width is added
            ' only when no break follows. The last token always adds it, so the next Print
            ' continues on the same line.
            CurrentX += TextWidth(token)
          End If
      End Select
    Next
  End Sub

#End Region

#Region "Methods for Forms, PictureBoxes and UserControls (2)"
  Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue, Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1, Optional ByVal opcode As DrawModeConstants = DrawModeConstants.vbNop)
    If picture Is Nothing Then Return
    Dim gr As Graphics = AllocateGraphics(Nothing)
    ' For this control the value is always True. It is passed as ignoreMenu, so destination and
    ' source points get no main menu offset.
    Dim useMenuHeight As Boolean = TypeOf CObj(Me) IsNot VB6Form
    ' NOTE: preliminary implementation that handles only Forms and VB.PictureBoxes
    Dim ptDest As Point = ScaleCoordsToPixels(x1, y1, , useMenuHeight)
    Dim ptSource As Point = ScaleCoordsToPixels(x2, y2, , useMenuHeight)

    Dim destSize, sourceSize As Point
    ' size of source rectangle: the rest of the picture is used as default
    If width2 < 0 Then
      ' A negative width2 or height2 means "to the edge of the picture". For example, a
      ' 200-pixel-wide picture with the source starting at pixel 50 gives a 150-pixel source
      ' width.
      sourceSize.X = picture.Width - ptSource.X
    Else
      sourceSize.X = ToPixelsX(width2, True)
    End If
    If height2 < 0 Then
      sourceSize.Y = picture.Height - ptSource.Y
    Else
      sourceSize.Y = ToPixelsY(height2, True)
    End If
    ' size of destination rectangle: the size of source rectangle is used as default
    If width1 = Single.MinValue Then
      ' Single.MinValue marks an omitted width1 or height1. The destination then has the source
      ' size, so the picture is copied unscaled.
      destSize.X = sourceSize.X
    Else
      destSize.X = ToPixelsX(width1, True)
    End If
    If height1 = Single.MinValue Then
      destSize.Y = sourceSize.Y
    Else
      destSize.Y = ToPixelsY(height1, True)
    End If

    Dim destRect As New RectangleF(ptDest.X, ptDest.Y, destSize.X, destSize.Y)
    Dim srcRect As New RectangleF(ptSource.X, ptSource.Y, sourceSize.X, sourceSize.Y)
    gr.DrawImage(picture, destRect, srcRect, GraphicsUnit.Pixel)

    ReleaseGraphics(gr)
  End Sub

  ' return the width of a text expressed in the current scale
  ' wordwrap isn't handled
  Public Function TextWidth(ByVal text As String) As Single
    Dim maxWidthPixels As Single = 0
    ' Only Cr and CrLf split lines here. A lone Lf stays inside a line, unlike in PrintString.
    Dim lines As String() = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
    Dim sf As StringFormat = StringFormat.GenericTypographic
    ' MeasureTrailingSpaces is required. Tab, Spc and tab stops measure strings made only of
    ' spaces, and without it they would measure as 0.
    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
    Dim gr As Graphics = AllocateGraphics(Nothing)
    ' measure with antialiasing, then restore the original rendering hint
    Dim oldTRH As TextRenderingHint = gr.TextRenderingHint
    gr.TextRenderingHint = TextRenderingHint.AntiAlias

    ' Only the widest line counts. The 9999-pixel layout width keeps lines shorter than that
    ' from wrapping.
    For Each line As String In lines
      ' the width of the widest line is returned
      maxWidthPixels = Math.Max(maxWidthPixels, gr.MeasureString(line, Font, 9999, sf).Width)
    Next
    gr.TextRenderingHint = oldTRH
    ' Math.Abs below keeps widths positive when ScaleWidth is negative, so flipped axes still
    ' give usable sizes.
    ReleaseGraphics(gr)

    ' convert from pixels to current Scale value
    Return Math.Abs(FromPixelsX(CInt(maxWidthPixels), True))
  End Function

  ' return the height of a text expressed in the current scale
  Public Function TextHeight(ByVal text As String) As Single
    ' see comments above for TextWidth function
    Dim heightPixels As Single = 0
    Dim lines As String() = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
    Dim sf As StringFormat = StringFormat.GenericTypographic
    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
    Dim gr As Graphics = AllocateGraphics(Nothing)
    Dim oldTRH As TextRenderingHint = gr.TextRenderingHint
    gr.TextRenderingHint = TextRenderingHint.AntiAlias

    For Each line As String In lines
      ' Each line height is rounded before summing. Print uses TextHeight("Gg") as the line step
      ' because it spans both ascenders and descenders.
      heightPixels += CInt(gr.MeasureString(line, Font, 9999, sf).Height)
    Next
    gr.TextRenderingHint = oldTRH
    ReleaseGraphics(gr)

    ' convert from pixels to current Scale value
    Return Math.Abs(FromPixelsY(CInt(heightPixels), True, False))
  End Function

  ' after changing the background color at run time, the control's content is cleared
  Public Overrides Property BackColor() As Color
    Get
      Return MyBase.BackColor
    End Get
    Set(ByVal Value As Color)
      MyBase.BackColor = Value
      ' At run time on a control that already has a parent form, changing BackColor erases all
      ' drawings through Cls and resets the position. Designer code and code running before the
      ' control is on a form keep the drawings.
      If VB6Utils.IsDesignMode = False AndAlso ObjectIsInitializing() = False Then Cls()
    End Set
  End Property

  Public Function ShouldSerializeBackColor() As Boolean
    ' BackColor is always written by the designer, even when it matches the default.
    Return True
  End Function

  ' foreground color
  ' this property is used by the drawing methods Circle, Line, Print, and PSet
  Public Overrides Property ForeColor() As Color
    Get
      Return m_ForeColor
    End Get
    Set(ByVal Value As Color)
      ' Only the Circle, Line, Print and PSet methods read this value. Text and controls painted
      ' by the base class use MyBase.ForeColor.
      m_ForeColor = Value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public ReadOnly Property hWnd() As Integer
    Get
      ' Reading Handle creates the window if it has not been created yet.
      Return Me.Handle.ToInt32()
    End Get
  End Property
#End Region

#Region "Keyboard and mouse properties, methods, and events"

  Public Shadows Event KeyDown As VB6KeyEventHandler

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Only the key code is passed on. Modifier state is taken from elsewhere by the dispatcher.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
  End Sub

  Public Shadows Event KeyUp As VB6KeyEventHandler

  Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
  End Sub

  Public Shadows Event KeyPress As VB6KeyPressEventHandler

  Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

  ' NOTE: link to the VB6 Left, Top, Width and Height properties
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Left() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Top() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
    End Set
  End Property
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Width() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal Value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Height() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
    End Set
  End Property

  ' Move method: used as a sort of batch property setting 
  Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
    ' omitted arguments keep their current values
    If top = Single.MinValue Then top = Me.Top
    ' Single.MinValue marks an omitted argument. The current value, in the same units VB6Utils
    ' uses for Left, Top, Width and Height, is kept.
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' One SetBounds call gives one layout pass and one Resize, instead of one for each property.
    SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ' bring the control to front (0) or send it to back (any other value)
  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    If position = 0 Then
      BringToFront()
    Else
      SendToBack()
    End If
  End Sub
#End Region

#Region "Font shadowed properties"
  ' NOTE: link to the Font object
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontName() As String
    Get
      Return MyBase.Font.Name
    End Get
    Set(ByVal Value As String)
      If Value <> FontName Then
        ' A new Font is built only when the name really changes, which avoids extra font-changed
        ' handling for repeated assignments.
        MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
      End If
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property FontSize() As Single
    Get
      Return MyBase.Font.Size
    End Get
    Set(ByVal Value As Single)
      If Value <> FontSize Then
        MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
      End If
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property FontBold() As Boolean
    Get
      Return Font.Bold
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property FontItalic() As Boolean
    Get
      Return Font.Italic
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
    End Set
  End Property
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontStrikethru() As Boolean
    Get
      Return Font.Strikeout
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
    End Set
  End Property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property FontUnderline() As Boolean
    Get
      Return Font.Underline
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
    End Set
  End Property
  <VB6Annotation(WarningID:=VB6WarningID.FontTransparent), Browsable(False), Obsolete("FontTransparent property isn't supported. Assigning False to this property throws an exception."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontTransparent() As Boolean
    Get
      Return True
    End Get
    Set(ByVal Value As Boolean)
      If Value = False Then
        VB6Errors.UnsupportedMember(Me, "FontTransparent property isn't supported. Assigning False to this property throws an exception.")
      End If
    End Set
  End Property
#End Region

#Region "Mouse properties"

  ' NOTE: property replacing .Net Cursor 
  <Browsable(False), DefaultValue(GetType(MousePointerConstants), "0")> _
  Public Property MousePointer() As MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal newValue As MousePointerConstants)
      ' The cursor is rebuilt from the new pointer and the current icon. MouseIcon does the
      ' reverse, so the two can be set in either order.
      VB6Utils.SetMouseCursor(CInt(newValue), m_MouseIcon, MyBase.Cursor)
      m_MousePointer = newValue
    End Set
  End Property

  <DefaultValue(GetType(Bitmap), Nothing), Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
  Public Property MouseIcon() As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal Value As Bitmap)
      VB6Utils.SetMouseCursor(CInt(m_MousePointer), Value, MyBase.Cursor)
      m_MouseIcon = Value
    End Set
  End Property

  Public Shadows Event Click As VB6EventHandler

  Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseClick(e)
    VB6EventDispatcher.Raise(Me, "Click")
  End Sub

  Public Event DblClick As VB6EventHandler

  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  Public Shadows Event MouseDown As VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  Public Shadows Event MouseUp As VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  Public Shadows Event MouseMove As VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub


#End Region

#Region "Focus-related methods and events"

  ' wrapper for the Focus method
  Public Sub SetFocus()
    Focus()
  End Sub

  Public Shadows Event GotFocus As VB6EventHandler

  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  Public Shadows Event LostFocus As VB6EventHandler

  Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

  Public Event Validate As VB6CancelEventHandler

  Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
    MyBase.OnValidating(e)
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#End Region

#Region "shadowed properties"
  ' property not supported by .NET 
  <VB6Annotation(WarningID:=VB6WarningID.ClipControls), Browsable(False), Obsolete("The ClipControls property isn't supported. Writing a True value to this property throws an exception."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property ClipControls() As Boolean
    Get
      Return False
    End Get
    Set(ByVal Value As Boolean)
      If Value = True Then
        VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Writing a True value to this property throws an exception.")
      End If
    End Set
  End Property

  ' NOTE: property not supported in .NET
  <VB6Annotation(WarningID:=VB6WarningID.DrawMode), Obsolete("DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception."), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property DrawMode() As DrawModeConstants
    Get
      ' Reads always return vbBlackness, and the stored m_DrawMode is never changed after
      ' construction.
      Return DrawModeConstants.vbBlackness
    End Get
    Set(ByVal Value As DrawModeConstants)
      If Value <> DrawModeConstants.vbBlackness Then
        VB6Errors.UnsupportedMember(Me, "DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception.")
      End If
    End Set
  End Property

  <VB6Annotation(WarningID:=VB6WarningID.HasDC), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The HasDC property isn't supported and always returns False.")> _
  Public ReadOnly Property HasDC() As Boolean
    Get
      Return False
    End Get
  End Property

  ' NOTE: property partially supported in .NET
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.hDC)> _
  Public ReadOnly Property hDC() As Integer
    Get
      ' The DC is created lazily and stays held until ReleaseHdc is called or the control is
      ' disposed. Each call after the first returns the same cached value.
      If m_hDC = 0 Then
        ' allocate a Graphics object and obtain a DC from it
        m_hDCGraphics = AllocateGraphics(Nothing)
        m_hDC = m_hDCGraphics.GetHdc().ToInt32()
      End If
      Return m_hDC
    End Get
  End Property

  ' NOTE: this method has been added to avoid a resource leakage
  Public Sub ReleaseHdc()
    ' Dispose calls this before it disposes the AutoRedraw buffer, so the DC is returned while
    ' m_hDCGraphics is still usable. Setting m_hDC to 0 makes a second call do nothing.
    If m_hDC <> 0 Then
      m_hDCGraphics.ReleaseHdc(New IntPtr(m_hDC))
      ' With AutoRedraw True this only invalidates and does not dispose, because the Graphics
      ' belongs to the buffer.
      ReleaseGraphics(m_hDCGraphics)
      m_hDC = 0
    End If
  End Sub

  ' NOTE: property binding to ToolTip.SetToolTip method
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property ToolTipText() As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal Value As String)
      VB6Utils.SetTooltip(Me, Value)
    End Set
  End Property
#End Region

#Region "Properties that are binding to the data source"

  ' whether current control value is different from the one stored in the data source
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
    Get
      Return m_DataChanged
    End Get
    Set(ByVal Value As Boolean)
      m_DataChanged = Value
    End Set
  End Property

  ' the field in the data source bound to this control
  <Category("Data"), DefaultValue("")> _
  Public Property DataField() As String Implements IVB6BoundControl.DataField
    Get
      Return m_DataField
    End Get
    Set(ByVal Value As String)
      m_DataField = FixNullString(Value)
      VB6Utils.SetDataField(Me)
    End Set
  End Property

  ' object that controls the formatting of the displayed value
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
    Get
      ' The getter never returns Nothing. The first read creates a default format object.
      If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
      Return m_DataFormat
    End Get
    Set(ByVal Value As VB6StdDataFormat)
      m_DataFormat = Value
    End Set
  End Property

  ' the name of the data member to be bound
  <DefaultValue(""), Category("Data")> _
  Public Property DataMember() As String Implements IVB6BoundControl.DataMember
    Get
      Return m_DataMember
    End Get
    Set(ByVal Value As String)
      m_DataMember = FixNullString(Value)
      ' DataSource and DataMember each recompute the bound source from the current pair, so
      ' either can be set first.
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  ' the object that holds the data to be bound to this control
  <DefaultValue(GetType(Object), Nothing), Editor(GetType(DataSourceEditor), GetType(Drawing.Design.UITypeEditor)), TypeConverter(GetType(DataSourceConverter)), Category("Data")> _
  Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
    Get
      Return m_DataSource
    End Get
    Set(ByVal Value As Object)
      m_DataSource = Value
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  <Browsable(False), DefaultValue("")> _
  Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
    Get
      Return m_DataFormatValues
    End Get
    Set(ByVal Value As String)
      m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
    End Set
  End Property

  Private Property IVB6BoundControl_RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
    Get
      Return m_RealDataSource
    End Get
    Set(ByVal Value As IVB6DataSource)
      m_RealDataSource = Value
    End Set
  End Property

  ' NOTE: BoundValue property added due to architectural differences.
  Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
    Get
      Return Me.Picture
    End Get
    Set(ByVal value As Object)
      ' Setting the bound value replaces Picture, which clears drawings and raises Change.
      Me.Picture = VB6Utils.ValueToBoundProperty(Of Image)(value)
    End Set
  End Property
#End Region

#Region "Help properties and methods"
  ' the help context ID of this control
  <DefaultValue(0), Category("Help"), Localizable(True)> _
  Public Property HelpContextID() As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(ByVal Value As Integer)
      m_HelpContextID = Value
    End Set
  End Property

  ' the help topic shown by the What's This? help
  <Category("Help"), Localizable(True), DefaultValue(0)> _
  Public Property WhatsThisHelpID() As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(ByVal Value As Integer)
      m_WhatsThisHelpID = Value
    End Set
  End Property

  ' emulate the user clicking on the What's This? HELP menu command
  Public Sub ShowWhatsThis()
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  ' show the help topic linked to the HelpContextID and WhatsThisHelpID properties
  Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
    ' The base handler, and with it any HelpRequested handlers, runs only when ShowHelp returns
    ' False.
    If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) = False Then
      ' if can't show help, let .NET handle this event
      MyBase.OnHelpRequested(e)
    End If
  End Sub
#End Region

#Region "Automatic OLE drag and drop"

  Private Sub AutomaticDragStart(ByVal data As DataObject)
    ' add the picture, if any
    If Me.Picture IsNot Nothing Then data.SetData(DataFormats.Bitmap, Me.Picture)
  End Sub

  ''' <summary>
  ''' A drag that ended as a Move sets Picture to Nothing, which also erases drawings and raises
  ''' Change.
  ''' </summary>
  Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
    ' clear the picture if it was moved to another object
    If effect = DragDropEffects.Move Then Me.Picture = Nothing
  End Sub

  Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
    ' make the code work only at run-time
    If VB6Utils.IsDesignMode OrElse e.Data Is Nothing Then Exit Sub
    If e.Data.GetDataPresent(DataFormats.Bitmap, True) AndAlso (e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Move)) <> 0 Then
      ' the Ctrl key (8) requests a copy
      If ((e.KeyState And 8) <> 0 AndAlso (e.AllowedEffect And DragDropEffects.Copy) <> 0) OrElse (e.AllowedEffect And DragDropEffects.Move) = 0 Then
        ' Move is the default. Copy is chosen when Ctrl is held and the source allows
        ' copying, or when the source does not allow Move.
        e.Effect = DragDropEffects.Copy
      Else
        e.Effect = DragDropEffects.Move
      End If
    End If
  End Sub

  Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
    ' make the code work only at run-time
    If VB6Utils.IsDesignMode Then
      Exit Sub
    End If
    ' The dropped data is converted to a bitmap if possible. If reading or casting fails, the
    ' exception is swallowed and Picture is left unchanged.
    If e.Data.GetDataPresent(DataFormats.Bitmap, True) Then

      Try
        ' assign the dropped bitmap to the Picture property
        Me.Picture = DirectCast(e.Data.GetData(DataFormats.Bitmap, True), Image)
      Catch ex As Exception
      End Try
    End If
  End Sub

#End Region

#Region "OLE Drag and drop methods and events"

  Public Event OLEStartDrag As VB6OLEStartDragEventHandler

  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  Public Event OLEDragOver As VB6OLEDragOverEventHandler

  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  Public Event OLEDragDrop As VB6OLEDragDropEventHandler

  Public Event OLESetData As VB6OLESetDataEventHandler

  ' NOTE: one of the OLE properties 
  <DefaultValue(GetType(OLEDragConstants), "0"), Localizable(True), Category("Behavior")> _
  Public Property OLEDragMode() As OLEDragConstants
    Get
      Return m_OLEDragMode
    End Get
    Set(ByVal Value As OLEDragConstants)
      m_OLEDragMode = Value
    End Set
  End Property

  ' NOTE: one of the OLE properties
  <Category("Behavior"), Localizable(True), DefaultValue(GetType(OLEDropConstants), "0")> _
  Public Property OLEDropMode() As OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(ByVal Value As OLEDropConstants)
      ' Any drop mode other than vbOLEDropNone turns on AllowDrop, so drag events start
      ' arriving.
      m_OLEDropMode = Value
      ' the AllowDrop property is false if OLEDropMode is vbOLEDropNone
      AllowDrop = (Value <> OLEDropConstants.vbOLEDropNone)
    End Set
  End Property

  Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

    ' An automatic drag starts only when the pointer leaves the client area with a button held,
    ' so clicks and moves inside the control never start one.
    If OLEDragMode = OLEDragConstants.vbOLEDragAutomatic Then
      ' start the OLE drag when the mouse leaves the control with a button pressed
      If Not ClientRectangle.Contains(e.Location) AndAlso e.Button <> Windows.Forms.MouseButtons.None Then
        ' When there is no picture the DataObject stays empty and no drag starts.
        Dim data As New DataObject()
        ' add custom data to the DataObject, if any
        AutomaticDragStart(data)
        ' no need to start a drag-and-drop if there isn't anything to drop
        If data.GetFormats().Length = 0 Then Exit Sub

        ' temporarily disable .AllowDrop
        Dim saveAllowDrop As Boolean = Me.AllowDrop
        ' AllowDrop is off during the control's own drag, so the picture cannot be dropped back
        ' onto itself. The value is restored after DoDragDrop returns.
        Me.AllowDrop = False
        ' can only use COPY or MOVE in VB, not LINK
        Dim effect As DragDropEffects = DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
        ' restore .AllowDrop property
        Me.AllowDrop = saveAllowDrop

        ' invokes the AutomaticDragEnd method to perform cleanup
        AutomaticDragEnd(effect)
      End If
    End If
  End Sub

  ' start a manual OLE drag-and-drop operation
  Public Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    ProcessDragOver(e, DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    ProcessDragOver(e, DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
    MyBase.OnDragLeave(e)
    Dim e2 As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(e2, DragOverConstants.vbLeave)
  End Sub

  Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
    If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
      AutomaticDragOver(e, state)
    Else
      VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End If
  End Sub

  ' if drop accepted, attempt to assign data to the Picture property
  Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
    ' In automatic mode MyBase.OnDragDrop is not called, so no .NET DragDrop handlers and no
    ' OLEDragDrop event run.
    If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
      AutomaticDragDrop(e)
    Else
      MyBase.OnDragDrop(e)
      ' fire the VB6 OLEDragDrop event
      VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End If
  End Sub

#End Region

#Region "Properties and methods that aren't supported in .NET"
  <VB6Annotation(WarningID:=VB6WarningID.DragIcon), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
  Public Property DragIcon() As Image
    Get
      Return Nothing
    End Get
    Set(ByVal Value As Image)
      If Value IsNot Nothing Then
        VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
      End If
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragMode), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
  Public Property DragMode() As DragModeConstants
    Get
      Return DragModeConstants.vbManual
    End Get
    Set(ByVal Value As DragModeConstants)
      If Value <> DragModeConstants.vbManual Then
        VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
      End If
    End Set
  End Property

  <VB6Annotation(WarningID:=VB6WarningID.Drag), Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
  Public Sub Drag(Optional ByVal action As Object = Nothing)
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False), Obsolete("DragDrop event isn't supported.")> _
  Public Shadows Event DragDrop As VB6DragDropEventHandler

  <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragOver), Obsolete("DragOver event isn't supported.")> _
  Public Shadows Event DragOver As VB6DragOverEventHandler

#Region "obsolete Link* properties, methods, and events"
  ' DDE link properties, methods, and events aren't supported
  <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.LinkItem)> _
  Public Property LinkItem() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
      If String.IsNullOrEmpty(Value) = False Then
        VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
      End If
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.LinkTimeout), Browsable(False), Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")> _
  Public Property LinkTimeout() As Short
    Get
      Return 0
    End Get
    Set(ByVal Value As Short)
      If Value <> 0 Then
        VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
      End If
    End Set
  End Property

  <Obsolete("The LinkExecute method isn't supported. Invoking this method throws an exception."), VB6Annotation(WarningID:=VB6WarningID.LinkExecute)> _
  Public Sub LinkExecute(ByVal command As String)
    VB6Errors.UnsupportedMember(Me, "The LinkExecute method isn't supported. Invoking this method throws an exception.")
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.LinkPoke), Obsolete("The LinkPoke method isn't supported. Invoking this method throws an exception.")> _
  Public Sub LinkPoke()
    VB6Errors.UnsupportedMember(Me, "The LinkPoke method isn't supported. Invoking this method throws an exception.")
  End Sub

  <Obsolete("The LinkRequest method isn't supported. Invoking this method throws an exception."), VB6Annotation(WarningID:=VB6WarningID.LinkRequest)> _
  Public Sub LinkRequest()
    VB6Errors.UnsupportedMember(Me, "The LinkRequest method isn't supported. Invoking this method throws an exception.")
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.LinkSend), Obsolete("The LinkSend method isn't supported. Invoking this method throws an exception.")> _
  Public Sub LinkSend()
    VB6Errors.UnsupportedMember(Me, "The LinkSend method isn't supported. Invoking this method throws an exception.")
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.LinkMode), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")> _
  Public Property LinkMode() As Short
    Get
      Return 0
    End Get
    Set(ByVal Value As Short)
      If Value <> 0 Then
        VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
      End If
    End Set
  End Property

  <VB6Annotation(WarningID:=VB6WarningID.LinkTopic), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception"), Browsable(False)> _
  Public Property LinkTopic() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
      If String.IsNullOrEmpty(Value) = False Then
        VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
      End If
    End Set
  End Property

  <Browsable(False), Obsolete("The LinkClose event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.LinkClose)> _
  Public Event LinkClose As VB6EventHandler

  <Obsolete("The LinkError event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.LinkError), Browsable(False)> _
  Public Event LinkError As VB6ByrefShortEventHandler

  <VB6Annotation(WarningID:=VB6WarningID.LinkNotify), Browsable(False), Obsolete("The LinkNotify event isn't supported.")> _
  Public Event LinkNotify As VB6EventHandler

  <VB6Annotation(WarningID:=VB6WarningID.LinkOpen), Obsolete("The LinkOpen event isn't supported."), Browsable(False)> _
  Public Event LinkOpen As VB6ByrefShortEventHandler

#End Region
#End Region

End Class
