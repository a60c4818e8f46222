Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

''' <summary>Standard VB6 CommandButton control.</summary>
<VB6Object("VB.CommandButton", _
           DefaultMember:="Value", _
           IgnoreMembers:="Default|Cancel|LinkTopic")> _
<DefaultEvent("Click")> _
Public Class VB6CommandButton
  Inherits System.Windows.Forms.Button
  Implements IVB6Control

  ''' <summary>Special VB6 color that denotes a transparent color.</summary>
  Private Shared Transparent_Color As Color = Color.FromArgb(&HC0C0C0)

  '''-------------------------------------------------------------------------
  ''' Properties
  '''-------------------------------------------------------------------------
#Region "Properties"
  ''' <summary>Initializes a new instance of the VB6CommandButton class.</summary>
  Public Sub New()
    ' This runs before UseVisualStyleBackColor, so the visual-style flag is what ends up in
    ' effect.
    Me.BackColor = SystemColors.Control
    Me.UseVisualStyleBackColor = True
  End Sub

  ''' <summary>Gets or sets the name of the VB6 control.</summary>
  Public Shadows Property Name() As String Implements IVB6Component.Name
    Get
      Name = MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  ''' <summary>The control array index or Nothing if it's not part of a control array.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Index() As Short Implements IVB6Component.Index
    Get
      ' This is computed on each read rather than stored, so it follows the control when control
      ' array membership changes.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ''' <summary>Gets or sets a reference to the control container.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Container() As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal Value As Object)
      ' A new container is applied through ChangeContainer rather than by setting the WinForms
      ' Parent directly.
      VB6Utils.ChangeContainer(Me, Value)
    End Set
  End Property

  ''' <summary>Gets a reference to the control parent window.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ''' <summary>Determines whether or not an object is painted at run time with 3-D effects.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property Appearance() As VB6AppearanceConstants
    Get
      ' Only FlatStyle.Flat reads as Flat. Standard, Popup and System all read as ThreeD, so
      ' setting Flat and reading it back works, but a Popup style set elsewhere becomes Standard
      ' after a read-and-write round trip.
      If Me.FlatStyle = FlatStyle.Flat Then
        Appearance = VB6AppearanceConstants.Flat
      Else
        Appearance = VB6AppearanceConstants.ThreeD
      End If
    End Get
    Set(ByVal Value As VB6AppearanceConstants)
      Select Case Value
        Case VB6AppearanceConstants.Flat : Me.FlatStyle = FlatStyle.Flat
        Case VB6AppearanceConstants.ThreeD : Me.FlatStyle = FlatStyle.Standard
        ' Values outside the two legacy constants are reported through InvalidPropertyValue and
        ' FlatStyle stays as it is.
        Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>Determines whether or not this control is the Cancel button.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property Cancel() As Boolean
    Get
      Dim VB6Form As VB6Form = Parent
      Cancel = (VB6Form IsNot Nothing AndAlso VB6Form.CancelButton Is Me)
    End Get
    Set(ByVal Value As Boolean)
      Dim VB6Form As VB6Form = Parent
      ' With no parent form the assignment is dropped silently, and the getter then reports
      ' False.
      If VB6Form Is Nothing Then Exit Property
      ' Set the CancelButton property of the parent form
      If Value Then
        VB6Form.CancelButton = Me
      ElseIf VB6Form.CancelButton Is Me Then
        VB6Form.CancelButton = Nothing
      End If
    End Set
  End Property

  ''' <summary>Determines whether or not this control is the default button.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property [Default]() As Boolean
    Get
      Dim VB6Form As VB6Form = Parent
      [Default] = (VB6Form IsNot Nothing AndAlso VB6Form.AcceptButton Is Me)
    End Get
    Set(ByVal Value As Boolean)
      Dim VB6Form As VB6Form = Parent
      ' With no parent form the assignment is dropped silently, and the getter then reports
      ' False.
      If VB6Form Is Nothing Then Exit Property
      ' Set the AcceptButton property of the parent form
      If Value Then
        VB6Form.AcceptButton = Me
      ElseIf VB6Form.AcceptButton Is Me Then
        VB6Form.AcceptButton = Nothing
      End If
    End Set
  End Property

  ''' <summary>
  ''' Sets the graphic to be displayed on the face of a command button or CheckBox, or in the Tag 
  ''' area of a grid.
  ''' </summary>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, True, True)> _
  <Localizable(True)> _
  <Category("Appearance")> _
  <DefaultValue(GetType(Image), Nothing)> _
  Public Overloads Property Picture() As Image
    Get
      Picture = m_Picture
    End Get
    Set(ByVal Value As Image)
      m_Picture = Value
      ' Each picture setter reselects the shown image at once, so changing a picture while it is
      ' on display takes effect right away.
      SetControlImage()
    End Set
  End Property
  Private m_Picture As Image = Nothing

  ''' <summary>Determines whether command buttons can display graphics.</summary>
  <Localizable(True)> _
  <Category("Appearance")> _
  <DefaultValue(GetType(VBRUN.ButtonConstants), "0")> _
  Public Overloads Property Style() As VBRUN.ButtonConstants
    Get
      Style = m_Style
    End Get
    Set(ByVal Value As VBRUN.ButtonConstants)
      ' Only the standard and graphical constants are accepted. Any other value goes to
      ' InvalidPropertyValue and leaves the current style and image unchanged.
      Select Case Value
        Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical
          m_Style = Value
          SetControlImage()
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select

    End Set
  End Property
  Private m_Style As VBRUN.ButtonConstants = VBRUN.ButtonConstants.vbButtonStandard

  ''' <summary>Called when the enabled state of the button changes.</summary>
  Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
    ' The base handler runs first, so Enabled already has its new value when the image is
    ' chosen.
    MyBase.OnEnabledChanged(e)
    ' Adjust the graphic shown in the button
    SetControlImage()
  End Sub

  ''' <summary>
  ''' Sets the graphic to be displayed on the face of a command button when it is pressed.
  ''' </summary>
  <Localizable(True)> _
  <Category("Appearance")> _
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, True, True)> _
  <DefaultValue(GetType(Image), Nothing)> _
  Public Property DownPicture() As Image
    Get
      DownPicture = m_DownPicture
    End Get
    Set(ByVal Value As Image)
      m_DownPicture = Value
      SetControlImage()
    End Set
  End Property
  Private m_DownPicture As Image

  ''' <summary>Specifies the graphic to be displayed on the face of a command button or CheckBox when it is disabled, or in the Tag area of a grid.</summary>
  <Localizable(True)> _
  <Category("Appearance")> _
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, True, True)> _
  <DefaultValue(GetType(Image), Nothing)> _
  Public Property DisabledPicture() As Image
    Get
      DisabledPicture = m_DisabledPicture
    End Get
    Set(ByVal Value As Image)
      m_DisabledPicture = Value
      SetControlImage()
    End Set
  End Property
  Private m_DisabledPicture As Image

  ''' <summary>Determines whether a control is selected, pressed, checked, or has a certain value.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Value() As Boolean
    Get
      Value = m_Value
    End Get
    Set(ByVal Value As Boolean)
      ' Only a change from False to True does anything, so assigning False is always a no-op.
      ' Assigning True while the value is already True is ignored too, which keeps a Click
      ' handler that sets Value = True from re-raising Click.
      If Value And Not m_Value Then
        ' Simulate click
        Try
          ' Value reads True for the length of the Click dispatch, so handlers see the button as
          ' pressed, just as during a real mouse press.
          m_Value = True
          ' Click is raised through the dispatcher directly, not through OnClick, so the base
          ' Click event does not fire for a simulated click.
          VB6EventDispatcher.Raise(Me, "Click")
        Finally
          ' The Finally resets the flag even if a Click handler throws, so Value never stays
          ' True after a simulated click.
          m_Value = False
        End Try
      End If
    End Set
  End Property
  Private m_Value As Boolean

  ' Handles mouse down event so that we can update the control image
  Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
    ' This handler is attached to the base MouseDown event, which MyBase.OnMouseDown raises
    ' before OnMouseDown dispatches the legacy MouseDown. So Value is already True and the down
    ' picture is already chosen when legacy handlers run.
    m_Value = True
    SetControlImage()
  End Sub

  ' Handles mouse up event so that we can update the control image
  Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
    ' The pressed state is cleared on any mouse button release over the control, and the up
    ' picture or disabled picture is restored.
    m_Value = False
    SetControlImage()
  End Sub

  ' Sets the image for the control
  Private Sub SetControlImage()
    Dim Image As Image = Nothing

    ' In standard style no image is shown at all, even if Picture, DownPicture or
    ' DisabledPicture is set. Pictures take effect only in graphical style.
    If Me.Style <> VBRUN.ButtonConstants.vbButtonStandard Then
      ' The priority is disabled, then pressed, then normal. A disabled button with no
      ' DisabledPicture falls through to the pressed and normal checks, and a pressed button
      ' with no DownPicture shows Picture.
      If Not Me.Enabled AndAlso Me.DisabledPicture IsNot Nothing Then
        Image = Me.DisabledPicture
      ElseIf Me.Value AndAlso Me.DownPicture IsNot Nothing Then
        Image = Me.DownPicture
      Else
        Image = Me.Picture
      End If
    End If
    ' This is assigned on every call, so leaving graphical style removes any image already
    ' shown.
    MyBase.Image = Image

    ' In graphical style the caption is moved to the bottom so it sits below the picture rather
    ' than over it.
    If Me.Style = VBRUN.ButtonConstants.vbButtonStandard Then
      MyBase.TextAlign = ContentAlignment.MiddleCenter
    Else
      MyBase.TextAlign = ContentAlignment.BottomCenter
    End If
  End Sub

  ''' <summary>Color to be treated as transparent when a graphic is displayed.</summary>
  <Localizable(True)> _
  <Category("Appearance")> _
  Public Property MaskColor() As Color
    Get
      MaskColor = m_MaskColor
    End Get
    Set(ByVal Value As Color)
      m_MaskColor = Value
      SetMaskColor()
    End Set
  End Property
  Private m_MaskColor As Color = Transparent_Color

  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeMaskColor() As Boolean
    ' Color.Equals compares the full value, including the alpha byte, as well as whether the
    ' color is a named color. Only a color equal to Transparent_Color in that sense is treated
    ' as the default and left out of serialization.
    ShouldSerializeMaskColor = Not m_MaskColor.Equals(Transparent_Color)
  End Function

  ''' <summary>Determines whether a picture is used as a mask.</summary>
  <Localizable(True)> _
  <Category("Appearance")> _
  <DefaultValue(False)> _
  Public Property UseMaskColor() As Boolean
    Get
      UseMaskColor = m_UseMaskColor
    End Get
    Set(ByVal Value As Boolean)
      m_UseMaskColor = Value
      SetMaskColor()
    End Set
  End Property
  Private m_UseMaskColor As Boolean

  ' Used to set the mask color for the control back ground
  Private Sub SetMaskColor()
    If UseMaskColor Then
      ' Nothing is done while the mask color is still the default or there is no background
      ' image. Turning UseMaskColor off does not restore an earlier image.
      If MaskColor.Equals(Transparent_Color) OrElse MyBase.BackgroundImage Is Nothing Then Exit Sub
      ' The transparency is applied to a new Bitmap built from the background image, which then
      ' replaces it as BackgroundImage. Only BackgroundImage is touched here, never the Image
      ' set by SetControlImage.
      Dim oldImage As Image = MyBase.BackgroundImage
      Dim Bitmap As New Bitmap(MyBase.BackgroundImage)
      Bitmap.MakeTransparent(MaskColor)
      MyBase.BackgroundImage = Bitmap
      If m_MaskedBitmap IsNot Nothing AndAlso oldImage Is m_MaskedBitmap Then m_MaskedBitmap.Dispose()
      m_MaskedBitmap = Bitmap
    End If
  End Sub
  Private m_MaskedBitmap As Bitmap

  ''' <summary>Shows the button's contents.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Caption() As String
    Get
      Caption = MyBase.Text
    End Get
    Set(ByVal value As String)
      ' The getter returns MyBase.Text, so it returns what SetCaption produced, not the exact
      ' string assigned.
      MyBase.Text = VB6Utils.SetCaption(value)
    End Set
  End Property

  ''' <summary>Gets or sets a value indicating whether text is displayed from right to left.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property RightToLeft() As Boolean
    Get
      ' RightToLeft.Inherit reads as False, and assigning False stores No rather than Inherit.
      Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
    End Get
    Set(ByVal Value As Boolean)
      MyBase.RightToLeft = Functions.IIF(Value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
    End Set
  End Property

  ''' <summary>Gets or sets the X-coordinate of the left edge of a control.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Left() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal Value As Single)
      ' The final argument False marks a position rather than a size, while Width and Height
      ' pass True. Keep that flag in step if these conversions change.
      MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
    End Set
  End Property

  ''' <summary>Gets or sets the Y-coordinate of the top edge of a control.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Top() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
    End Set
  End Property

  ''' <summary>Gets or sets the width of a control.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Width() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal Value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
    End Set
  End Property

  ''' <summary>Gets or sets the height of a control.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Height() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
    End Set
  End Property

  ''' <summary>Moves the specified control or form.</summary>
  Public Sub Move(ByVal left As Single, _
                  Optional ByVal top As Single = Single.MinValue, _
                  Optional ByVal width As Single = Single.MinValue, _
                  Optional ByVal height As Single = Single.MinValue)
    ' Compute the parameters
    If top = Single.MinValue Then top = Me.Top
    ' Single.MinValue marks an omitted argument, so passing exactly Single.MinValue also keeps
    ' the current value. The current values are read through the legacy-unit properties, so all
    ' four arguments are converted back to pixels in the same way.
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height

    ' Set the new bounds
    SetBounds(VB6Utils.ToPixelX(Me, left, False), _
              VB6Utils.ToPixelY(Me, top, False, False), _
              VB6Utils.ToPixelX(Me, width, True), _
              VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ''' <summary>Moves a form or control to the front or back of the z-order.</summary>
  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    ' Zero brings the control to the front. Any other value, not only 1, sends it to the back.
    If position = 0 Then BringToFront() Else SendToBack()
  End Sub

  ' These properties are redefined as Browsable(False) because they 
  ' have no effect on the control but duplicate the information in the
  ' Font property
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontName() As String
    Get
      FontName = MyBase.Font.Name
    End Get
    Set(ByVal Value As String)
      ' The Font is rebuilt only when the name really changes, and size and style carry over.
      ' The same holds for FontSize with name and style.
      If Value <> FontName Then MyBase.Font = New Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontSize() As Single
    Get
      FontSize = MyBase.Font.Size
    End Get
    Set(ByVal Value As Single)
      If Value <> FontSize Then MyBase.Font = New Drawing.Font(MyBase.Font.Name, Value, MyBase.Font.Style)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontBold() As Boolean
    Get
      Return MyBase.Font.Bold
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontItalic() As Boolean
    Get
      Return MyBase.Font.Italic
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontStrikethru() As Boolean
    Get
      Return MyBase.Font.Strikeout
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontUnderline() As Boolean
    Get
      Return MyBase.Font.Underline
    End Get
    Set(ByVal Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
    End Set
  End Property

  ''' <summary>Returns/sets the type of mouse pointer displayed when over a part of an object in a Form.</summary>
  <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
  <Browsable(False)> _
  Public Property MousePointer() As VBRUN.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal value As VBRUN.MousePointerConstants)
      ' The cursor is set using the current MouseIcon before the new pointer is stored. If
      ' SetMouseCursor throws, MousePointer keeps its old value.
      VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
      m_MousePointer = value
    End Set
  End Property
  Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

  ''' <summary>Gets or sets a custom mouse icon.</summary>
  <DefaultValue(GetType(Bitmap), Nothing)> _
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, True, True)> _
  <Browsable(False)> _
  Public Property MouseIcon() As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      ' The cursor is rebuilt using the current MousePointer with the new icon, and the icon is
      ' stored only after that call returns.
      VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
      m_MouseIcon = value
    End Set
  End Property
  Private m_MouseIcon As Bitmap

  ''' <summary>Triggered when the button is clicked.</summary>
  Public Shadows Event Click As VB6EventHandler
  Protected Overrides Sub OnClick(ByVal e As EventArgs)
    ' The base event is raised first, so handlers on the inherited Click run before the legacy
    ' Click dispatch. Every mouse event override below follows the same order.
    MyBase.OnClick(e)
    VB6EventDispatcher.Raise(Me, "Click")
  End Sub

  ''' <summary>Triggered when the object is double clicked.</summary>
  Public Event DblClick As VB6EventHandler
  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  ''' <summary>Triggered when the user holds down the mouse button over an object.</summary>
  Public Shadows Event MouseDown As VB6MouseEventHandler
  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ''' <summary>Occurs when the user releases the mouse button over an object.</summary>
  Public Shadows Event MouseUp As VB6MouseEventHandler
  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  ''' <summary>Occurs when the user moves the mouse pointer.</summary>
  Public Shadows Event MouseMove As VB6MouseEventHandler
  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

  ''' <summary>Gets or sets the text displayed as a ToolTip.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property ToolTipText() As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property hWnd() As Integer
    Get
      ' Reading this creates the window handle if it does not exist yet. IntPtr.ToInt32 throws
      ' OverflowException when the handle value does not fit in 32 bits.
      Return MyBase.Handle.ToInt32()
    End Get
  End Property

  ''' <summary>Triggered when the user presses a key while an object has the focus.</summary>
  Public Shadows Event KeyDown As VB6KeyEventHandler
  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Only the key code is passed to the dispatcher, not the KeyEventArgs, so setting Handled or
    ' SuppressKeyPress on e here has no effect on the dispatch.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
  End Sub

  ''' <summary>Triggered when the user releases a key while an object has the focus.</summary>
  Public Shadows Event KeyUp As VB6KeyEventHandler
  Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
  End Sub

  ''' <summary>Triggered when the user presses and releases an ANSI key.</summary>
  Public Shadows Event KeyPress As VB6KeyPressEventHandler
  Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

  ''' <summary>Moves the focus to the specified control.</summary>
  Public Overloads Sub SetFocus()
    Me.Focus()
  End Sub

  ''' <summary>Occurs when an object receives the focus.</summary>
  Public Shadows Event GotFocus As VB6EventHandler
  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  ''' <summary>Occurs when an object loses the focus.</summary>
  Public Shadows Event LostFocus As VB6EventHandler
  Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

  ''' <summary>Enables access to context-sensitive help in VB.</summary>
  <Localizable(True)> _
  <Category("Help")> _
  <DefaultValue(0)> _
  Public Property HelpContextID() As Integer
    Get
      HelpContextID = m_HelpContextID
    End Get
    Set(ByVal value As Integer)
      m_HelpContextID = value
    End Set
  End Property
  Private m_HelpContextID As Integer

  ''' <summary>Enables access to pop-up help in VB.</summary>
  <Localizable(True)> _
  <Category("Help")> _
  <DefaultValue(0)> _
  Public Property WhatsThisHelpID() As Integer
    Get
      WhatsThisHelpID = m_WhatsThisHelpID
    End Get
    Set(ByVal value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property
  Private m_WhatsThisHelpID As Integer

  ''' <summary>Invokes the help for this control.</summary>
  Public Sub ShowWhatsThis()
    ' Both help IDs and the application help file are passed, and the choice between them is
    ' left to ShowWhatsThisHelp.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
  End Sub
  Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
    ' If the ShowHelp fails we call the base class to display help using the 
    ' current WhatsThisHelpProvider
    If (Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

  ''' <summary>Starts an OLE drag/drop operation manually.</summary>
  Public Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  ''' <summary>Occurs after OLE drag action begins and the left mouse button is released.</summary>
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler

  ''' <summary>Occurs after OLE drop action completes.</summary>
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  ''' <summary>Occurs, in a target control, during an OLE drag/drop operation, when a drag/drop enters, leaves, or hovers over this control.</summary>
  Public Event OLEDragOver As VB6OLEDragOverEventHandler

  ''' <summary>Occurs in a source control while it's being dragged using OLE to get feedback-effect</summary>
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  ''' <summary>Activates OLE drag/drop features for a destination control.</summary>
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler

  ''' <summary>Occurs when an OLE drag operation (outgoing) begins and OLEDropMode is set to manual.</summary>
  Public Event OLESetData As VB6OLESetDataEventHandler

  ''' <summary>Sets whether this object can act as an OLE drop target.</summary>
  <Localizable(True)> _
  <Category("Behavior")> _
  <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
  Public Property OLEDropMode() As VBRUN.OLEDropConstants
    Get
      OLEDropMode = m_OLEDropMode
    End Get
    Set(ByVal Value As VBRUN.OLEDropConstants)
      m_OLEDropMode = Value
      ' Every drop mode except None turns on AllowDrop, so manual and automatic modes both make
      ' the control a drop target.
      Me.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
    End Set
  End Property
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  ' Handles the DragEnter event and invokes the OLEDragOver event
  Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  ' Handles the DragOver event and invokes the OLEDragOver event
  Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
  End Sub

  ' Handles the DragLeave event and invokes the OLEDragOver event
  Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
    MyBase.OnDragLeave(e)
    ' DragLeave supplies no DragEventArgs, so a blank one is built, with no data, zero key
    ' state, position (0, 0) and all effects allowed and current. Handlers of the leave state
    ' must not rely on its data or coordinates.
    Dim DragEventArgs As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, System.Windows.Forms.DragDropEffects.All, System.Windows.Forms.DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, DragEventArgs, VBRUN.DragOverConstants.vbLeave)
  End Sub

  ' Handles the DragDrop event and invokes the OLEDragDrop event
  Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(e)
    ' The base DragDrop is raised first, then the legacy OLEDragDrop event is dispatched with
    ' the same arguments.
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

  ''' <summary>Used to set/get a custom drag-and-drop icon.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
  <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
  Public Property DragIcon() As Image
    Get
      Return Nothing
    End Get
    Set(ByVal value As Image)
      ' Nothing is accepted silently, so migrated code that resets the icon keeps running. Any
      ' real image raises an error.
      If value IsNot Nothing Then _
         VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
    End Set
  End Property

  ''' <summary>Returns or sets a value that determines whether manual or automatic drag mode is used.</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
  <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
  Public Property DragMode() As VBRUN.DragModeConstants
    Get
      Return VBRUN.DragModeConstants.vbManual
    End Get
    Set(ByVal value As VBRUN.DragModeConstants)
      ' Only vbManual is accepted, matching the value the getter always returns.
      If value <> VBRUN.DragModeConstants.vbManual Then _
         VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
    End Set
  End Property

  ''' <summary>Used to manually begin, end, or cancel a drag operation of any Control except Menu, Line, Shape, PictureBox (when serving as a container), Timer, or OLE Container.</summary>
  <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
  <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
  Public Sub Drag(Optional ByVal action As Object = Nothing)
    ' This throws however it is called, whatever the argument.
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>DragDrop event isn't supported.</summary>
  <Browsable(False)> _
  <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
  <Obsolete("DragDrop event isn't supported.")> _
  Public Shadows Event DragDrop As VB6DragDropEventHandler

  ''' <summary>DragOver event isn't supported.</summary>
  <Browsable(False)> _
  <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
  <Obsolete("DragOver event isn't supported.")> _
  Public Shadows Event DragOver As VB6DragOverEventHandler

  ''' <summary>The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkItem)> _
  Public Shadows Property LinkItem() As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      ' Nothing and the empty string are both accepted, matching the empty string the getter
      ' returns. The same rule holds for LinkTopic.
      If Not String.IsNullOrEmpty(value) Then _
         VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
    End Set
  End Property

  ''' <summary>The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkTimeout)> _
  Public Shadows Property LinkTimeout() As Short
    Get
      Return 0
    End Get
    Set(ByVal value As Short)
      ' Zero is accepted, matching the getter, so migrated code that assigns the default keeps
      ' running. The same holds for LinkMode.
      If value <> 0 Then _
         VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
    End Set
  End Property

  ''' <summary>Used to set or query commands to other Windows-based applications when they use DDE. Only Form, Image, PictureBox, or OLE Container controls can converse with another application.</summary>
  <VB6Annotation(WarningID:=VB6WarningID.LinkExecute)> _
  <Obsolete("The LinkExecute method isn't supported. Invoking this method throws an exception.")> _
  Public Shadows Sub LinkExecute(ByVal command As String)
    ' Each of these DDE methods throws however it is called. The command argument is never read.
    VB6Errors.UnsupportedMember(Me, "The LinkExecute method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>Used to set or query individual pieces of data to other Windows-based applications when they use DDE. Only Form, Image, PictureBox, or OLE Container controls can converse with another application.</summary>
  <VB6Annotation(WarningID:=VB6WarningID.LinkPoke)> _
  <Obsolete("The LinkPoke method isn't supported. Invoking this method throws an exception.")> _
  Public Shadows Sub LinkPoke()
    VB6Errors.UnsupportedMember(Me, "The LinkPoke method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>Used to request updates to items other Windows-based applications when they use DDE. Only Form, Image, PictureBox, or OLE Container controls can converse with another application.</summary>
  <VB6Annotation(WarningID:=VB6WarningID.LinkRequest)> _
  <Obsolete("The LinkRequest method isn't supported. Invoking this method throws an exception.")> _
  Public Shadows Sub LinkRequest()
    VB6Errors.UnsupportedMember(Me, "The LinkRequest method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>Used to send data to other Windows-based applications when they use DDE. Only Form, Image, PictureBox, or OLE Container controls can converse with another application.</summary>
  <VB6Annotation(WarningID:=VB6WarningID.LinkSend)> _
  <Obsolete("The LinkSend method isn't supported. Invoking this method throws an exception.")> _
  Public Shadows Sub LinkSend()
    VB6Errors.UnsupportedMember(Me, "The LinkSend method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkMode)> _
  Public Shadows Property LinkMode() As Short
    Get
      Return 0
    End Get
    Set(ByVal value As Short)
      If value <> 0 Then _
         VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
    End Set
  End Property

  ''' <summary>The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception</summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)> _
  Public Shadows Property LinkTopic() As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      If Not String.IsNullOrEmpty(value) Then _
         VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
    End Set
  End Property

  ''' <summary>The LinkClose event isn't supported.</summary>
  <Browsable(False)> _
  <Obsolete("The LinkClose event isn't supported.")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkClose)> _
  Public Event LinkClose As VB6EventHandler

  ''' <summary>The LinkError event isn't supported.</summary>
  <Browsable(False)> _
  <Obsolete("The LinkError event isn't supported.")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
  Public Event LinkError As VB6ByrefShortEventHandler

  ''' <summary>The LinkNotify event isn't supported.</summary>
  <Browsable(False)> _
  <Obsolete("The LinkNotify event isn't supported.")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)> _
  Public Event LinkNotify As VB6EventHandler

  ''' <summary>The LinkOpen event isn't supported.</summary>
  <Browsable(False)> _
  <Obsolete("The LinkOpen event isn't supported.")> _
  <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)> _
  Public Event LinkOpen As VB6ByrefShortEventHandler

#End Region

End Class
