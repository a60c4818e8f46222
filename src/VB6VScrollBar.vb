Imports System.ComponentModel
Imports System.Drawing
Imports DorteTia.VB6Library.Events
Imports Ctls = System.Windows.Forms

''' <summary>
''' Encapsulates the intrinsic <b>VScrollBar</b> control.
''' </summary>
<DefaultEvent("Change")>
<VB6Object("VB.VScrollBar", DefaultMember:="Value")>
Public Class VB6VScrollBar
   Inherits Ctls.VScrollBar
   Implements IVB6Control

   Public Sub New()
      MyBase.New()
      ' Windows Forms stops user scrolling at Maximum - LargeChange + 1, so with a base
      ' LargeChange of 1 the thumb can reach Maximum.
      MyBase.LargeChange = 1
      ' Goes through SetMinMax, so the base range becomes 0 through 32,767 and the current value
      ' is clamped into it.
      Max = &H7FFF
   End Sub

   ''' <summary>
   ''' Gets or sets a value indicating the name used in code to identify an object.
   ''' </summary>
   ''' <value>A name that is a string.</value>
   Public Overloads Property Name As String Implements IVB6Component.Name
      Get
         Return MyBase.Name
      End Get
      Set(ByVal value As String)
         MyBase.Name = value
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets a value uniquely identifying a control in a <see cref="VB6Container"/> container.
   ''' </summary>
   ''' <value>An integer greater than or equal to 0 that uniquely identifies a component in a container.</value>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public ReadOnly Property Index As Short Implements IVB6Component.Index
      Get
         Return GetControlIndex(Me)
      End Get
   End Property

   ''' <summary>
   ''' Returns or sets the <see cref="VB6Container"/> object that contains a control.
   ''' </summary>
   ''' <value>A <see cref="VB6Container"/> object that represents the container of a form component.</value>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Shadows Property Container As Object Implements IVB6Control.Container
      Get
         Return GetControlContainer(Me)
      End Get
      Set(ByVal value As Object)
         ChangeContainer(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' Returns a reference to the container for a form or control.
   ''' </summary>
   ''' <value>
   ''' A reference to the container, as appropriate. Read-only.
   ''' </value>
   ''' <remarks>Represents the parent object of a control.</remarks>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
      Get
         Return GetControlParent(Me)
      End Get
   End Property

   ''' <summary>
   ''' Gets or sets the minimum value of a scroll bar.
   ''' </summary>
   ''' <value>An integer from -32,768 through 32,767.
   ''' The default value is 0.</value>
   ''' <remarks>
   ''' The minimum value can be greater than the maximum value; in that case the scroll bar is inverted.
   ''' </remarks>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Property Min As Short
      Get
         ' When inverted, the larger stored bound is the logical Min, so the base Maximum is
         ' returned.
         Return IIf(Not MinMaxInverted, Minimum, Maximum)
      End Get
      Set(ByVal value As Short)
         ' Passes the current logical Max, so assigning Min alone keeps Max and may switch the
         ' inversion on or off.
         SetMinMax(value, Max)
      End Set
   End Property
   Private MinMaxInverted As Boolean = False

   ''' <summary>
   ''' Gets or sets the maximum value of a scroll bar.
   ''' </summary>
   ''' <value>An integer from -32,768 through 32,767.
   ''' The default value is 32,767.</value>
   ''' <remarks>
   ''' The maximum value can be less than the minimum value; in that case the scroll bar is inverted.
   ''' </remarks>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   <Browsable(False)>
   Public Property Max As Short
      Get
         ' The mirror of Min: when inverted, the logical Max is the base Minimum.
         Return IIf(Not MinMaxInverted, Maximum, Minimum)
      End Get
      Set(ByVal value As Short)
         ' Passes the current logical Min, so assigning Max alone keeps Min and may switch the
         ' inversion on or off.
         SetMinMax(Min, value)
      End Set
   End Property

   ''' <summary>
   ''' Keeps the base Minimum no greater than Maximum and records the inversion in a flag instead,
   ''' so Min and Max still read back as the caller set them. Example: Min 0, Max 10, Value 3, then
   ''' Max = -5 gives Minimum -5, Maximum 0, the flag set, and Value clamped to 0.
   ''' </summary>
   Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
      ' This value is read before MinMaxInverted changes, so it is the logical value in the old
      ' orientation. It is clamped and then written back through the new orientation.
      Dim newValue As Short = Value
      MinMaxInverted = max < min
      If MinMaxInverted Then
         Dim tmp As Short = min
         min = max
         max = tmp
      End If
      ' Both bounds are sorted at this point, so after these two assignments the range is exactly
      ' min to max, whatever it was before.
      Me.Minimum = min
      Me.Maximum = max
      ' Clamping keeps the written value inside the new range, which the base Value setter
      ' requires.
      If newValue < min Then
         newValue = min
      ElseIf newValue > max Then
         newValue = max
      End If
      Value = newValue
   End Sub

   ''' <summary>
   ''' Gets or sets a value that represent the current <b>Value</b> of the control.
   ''' </summary>
   ''' <value>An integer from min to max.
   ''' The default value is 0.</value>
   ''' <remarks>
   ''' Default Property.
   ''' </remarks>
   <Category("Behavior"), DefaultValue(0S), Localizable(True)>
   Public Overloads Property Value As Short
      Get
         ' When inverted, the base position is mirrored across the range: logical = Minimum +
         ' Maximum - base. With Minimum -5 and Maximum 0, a base value of -5 reads as 0, which is
         ' the logical Min, so Min is always at the top of the bar.
         Return IIf(Not MinMaxInverted, MyBase.Value, Me.Minimum + (Me.Maximum - MyBase.Value))
      End Get
      Set(ByVal value As Short)
         ' The mirror is its own inverse, so the same formula turns a logical value into the base
         ' position.
         If MinMaxInverted Then value = Me.Minimum + (Me.Maximum - value)
         MyBase.Value = value
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the amount of change when the user clicks the scroll bar area.
   ''' </summary>
   ''' <value>An integer.
   ''' The default value is 1.</value>
   ''' <remarks>
   ''' The value is applied to the control only when <see cref="IgnoreLargeChange"/> is <see langword="false"/>.
   ''' </remarks>
   <Category("Behavior"), DefaultValue(1S)>
   Public Shadows Property LargeChange As Short
      Get
         Return m_LargeChange
      End Get
      Set(ByVal value As Short)
         ' The requested value is always stored, so it can be applied later if IgnoreLargeChange
         ' is turned off.
         m_LargeChange = value
         If Not IgnoreLargeChange Then MyBase.LargeChange = value
      End Set
   End Property
   Private m_LargeChange As Short = 1

   ''' <summary>
   ''' When <see langword="true"/>, uses a value of 1 as VB6 <b>LargeChange</b> property.
   ''' When <see langword="false"/>, use the value assigned to <see cref="LargeChange"/>.
   ''' </summary>
   ''' <value><b>Boolean</b> expression.</value>
   <Category("Behavior"), DefaultValue(True)>
   Public Property IgnoreLargeChange As Boolean
      Get
         Return m_IgnoreLargeChange
      End Get
      Set(ByVal value As Boolean)
         If m_IgnoreLargeChange <> value Then
            m_IgnoreLargeChange = value
            ' Turning the option on forces the base to 1 so the thumb can reach Maximum. Turning
            ' it off pushes the stored LargeChange. Assigning the current value does nothing.
            MyBase.LargeChange = IIf(value, 1, m_LargeChange)
         End If
      End Set
   End Property
   ''' <summary>
   ''' Defaults to True, which matches the constructor setting base LargeChange to 1.
   ''' </summary>
   Private m_IgnoreLargeChange As Boolean = True

   ''' <summary>
   ''' Occurs when the user clicks an arrow or moves the scroll box on a scroll bar or the user moves
   ''' the scroll bar with the arrow keys.
   ''' </summary>
   ''' <remarks>
   ''' Change event is the base class method <see cref="ValueChanged"/> event.
   ''' </remarks>
   Public Shadows Event Change As VB6EventHandler
   ''' <summary>
   ''' Raises the base class <see cref="ValueChanged"/> event, and then raises the Change event defined
   ''' in this class.
   ''' </summary>
   ''' <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
   ''' <remarks>
   ''' The default name for this method is OnValueChanged.
   ''' </remarks>
   Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
      MyBase.OnValueChanged(e)
      ' Base ValueChanged subscribers are still notified during a scroll; only the VB6 Change
      ' event is suppressed.
      If isScrolling Then Exit Sub
      ' The string names the Change event declared above.
      Call VB6EventDispatcher.Raise(Me, "Change")
   End Sub

   ''' <summary>
   ''' Occurs when the user clicks an arrow or moves the scroll box on a scroll bar by using the mouse.
   ''' </summary>
   Public Event Scroll As VB6EventHandler
   Private isScrolling As Boolean
   ''' <summary>
   ''' Raises the base class <see cref="Scroll"/> event, set the <see cref="Value"/> property,
   ''' and then raises the Scroll event defined in this class.
   ''' </summary>
   ''' <param name="e">An <see cref="ScrollEventArgs"/> that contains the event data.</param>
   ''' <remarks>
   ''' The default name for this method is OnScroll.
   ''' </remarks>
   Protected Overrides Sub OnScroll(ByVal e As Ctls.ScrollEventArgs)
      MyBase.OnScroll(e)
      ' Dragging the thumb raises Scroll; the value that an arrow, the track or the thumb's
      ' release sets afterwards raises Change.
      If e.Type = Ctls.ScrollEventType.ThumbTrack Then
         ' While this flag is set, the ValueChanged raised by the next line does not raise Change, so
         ' this value change raises Scroll and not Change.
         isScrolling = True
         MyBase.Value = e.NewValue
         ' Work-around VB6 ValueChanged event break to match expected VB6 behavior.
         VB6EventDispatcher.Raise(Me, "Scroll")
         ' The flag is cleared only after the Scroll handlers return, so value changes those handlers
         ' make also skip Change.
         isScrolling = False
      ElseIf e.Type = Ctls.ScrollEventType.ThumbPosition AndAlso MyBase.Value = e.NewValue Then
         ' Released where dragging left it, the value doesn't change again.
         VB6EventDispatcher.Raise(Me, "Change")
      End If
   End Sub

   ''' <summary>
   ''' Overrides base class Left property which uses VB6 twips as measurement units.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Left As Single
      Get
         ' Positions pass False and sizes pass True as the third argument of the pixel
         ' conversions.
         Return FromPixelX(Me, MyBase.Left, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Left = ToPixelX(Me, value, False)
      End Set
   End Property

   ''' <summary>
   ''' Overrides base class Top property which uses VB6 twips as measurement units.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Top As Single
      Get
         Return FromPixelY(Me, MyBase.Top, False, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Top = ToPixelY(Me, value, False, False)
      End Set
   End Property

   ''' <summary>
   ''' Overrides base class Width property which uses VB6 twips as measurement units.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property Width As Single
      Get
         Return FromPixelX(Me, MyBase.Width, True)
      End Get
      Set(ByVal value As Single)
         MyBase.Width = ToPixelX(Me, value, True)
      End Set
   End Property

   ''' <summary>
   ''' Overrides base class Height property which uses VB6 twips as measurement units.
   ''' </summary>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
   Public Shadows Property Height As Single
      Get
         Return FromPixelY(Me, MyBase.Height, True, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Height = ToPixelY(Me, value, True, False)
      End Set
   End Property

   ''' <summary>
   ''' Moves a control and resizes it.
   ''' </summary>
   ''' <param name="left">Required. Specifies the distance from the left inner edge of the container 
   ''' to the left edge of the control.</param>
   ''' <param name="top">Optional. Specifies the distance from the top inner edge of the container 
   ''' to the top edge of the control.</param>
   ''' <param name="width">Optional. Specifies the new width of the control.</param>
   ''' <param name="height">Optional. Specifies the new height of the control.</param>
   ''' <remarks>
   ''' To change the size of the form, you can also use the 
   ''' <see cref="M:System.Windows.Forms.Control.SetBounds(System.Int32,System.Int32,System.Int32,System.Int32)">Control.SetBounds</see> method.
   ''' </remarks>
   Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue,
                           Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
      ' Single.MinValue marks an omitted argument, so an explicit Single.MinValue is treated as
      ' omitted. Omitted values are read back in twips and converted again with the others.
      If top = Single.MinValue Then top = Me.Top
      If width = Single.MinValue Then width = Me.Width
      If height = Single.MinValue Then height = Me.Height
      ' Position and size are applied in one call, not through four separate property assignments.
      Me.SetBounds(ToPixelX(Me, left, False), ToPixelY(Me, top, False, False), ToPixelX(Me, width, True),
                   ToPixelY(Me, height, True, False))
   End Sub

   ''' <summary>
   ''' This method implementation simulate the version without arguments. Explicit positioning can be
   ''' set with Control.SendToBack() or Control.BringToFront() methods.
   ''' </summary>
   ''' <param name="position">VB6 constant <b>vbBringToFront (0)</b> or <b>vbSendToBack (1)</b>.</param>
   ''' <remarks>
   ''' VB6 documentation doesn't clearly specify the top-most and bottom-most <b>ZOrder</b> position
   ''' constant values assumed by these parameters in version with arguments.
   ''' Arguments range is assumed from <see cref="vbBringToFront"/> (0) to 
   ''' <see cref="vbSendToBack"/> (1).
   ''' </remarks>
   Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
      ' Any nonzero position sends the control to the back, not only 1.
      If position = 0 Then Me.BringToFront() Else Me.SendToBack()
   End Sub

   ''' <summary>
   ''' Returns or sets a value that determines the appearance of the mouse pointer.
   ''' </summary>
   ''' <value>VB6 <see cref="VBRUN.MousePointerConstants"/> value that represent standard
   ''' mouse pointer or a custom pointer.</value>
   <Browsable(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
   Public Overloads Property MousePointer As VBRUN.MousePointerConstants
      Get
         Return m_MousePointer
      End Get
      Set(ByVal value As VBRUN.MousePointerConstants)
         ' The current icon is passed along, so pointer and icon are applied together. The cursor
         ' is applied before the field is stored.
         SetMouseCursor(value, m_MouseIcon, Cursor)
         m_MousePointer = value
      End Set
   End Property
   Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

   ''' <summary>
   ''' Returns or sets a custom mouse icon.
   ''' </summary>
   ''' <value><see cref="System.Drawing.Bitmap"/> object of an icon.</value>
   ''' <remarks>
   ''' Set the <see cref="MousePointer"/> property to <b>vbCustom</b> in order to use the custom mouse pointer
   ''' specified by this property.
   ''' </remarks>
   ''' <seealso cref="VB6Utils.SetMouseCursor"/>
   <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Bitmap), Nothing),
   Browsable(False)>
   Public Overloads Property MouseIcon As Bitmap
      Get
         Return m_MouseIcon
      End Get
      Set(ByVal value As Bitmap)
         ' The current pointer is passed with the new icon, so both settings take effect together.
         SetMouseCursor(m_MousePointer, value, Cursor)
         m_MouseIcon = value
      End Set
   End Property
   Private m_MouseIcon As Bitmap


   ''' <summary>
   ''' Occurs when the user presses and releases a mouse button over an object.
   ''' </summary>
   ''' <remarks>
   ''' VB6 event Click is handled by the base class <see cref="System.Windows.Forms.Control.MouseClick"/>
   ''' event.
   ''' </remarks>
   Public Shadows Event Click As VB6EventHandler
   ''' <summary>
   ''' Occurs when the user presses and releases a mouse button and then presses and releases it again
   ''' over an object.
   ''' </summary>
   ''' <remarks>
   ''' VB6 event DblClick is handled by the base class <see cref="System.Windows.Forms.Control.MouseDoubleClick"/>
   ''' event.
   ''' </remarks>
   Public Shadows Event DblClick As VB6EventHandler
   Protected Overrides Sub OnMouseClick(ByVal e As Ctls.MouseEventArgs)
      ' The base runs first, so Windows Forms MouseClick handlers run before the VB6 Click.
      MyBase.OnMouseClick(e)
      Call VB6EventDispatcher.Raise(Me, "Click")
   End Sub
   Protected Overrides Sub OnMouseDoubleClick(ByVal e As Ctls.MouseEventArgs)
      ' The base runs first, so Windows Forms MouseDoubleClick handlers run before the VB6
      ' DblClick.
      MyBase.OnMouseDoubleClick(e)
      Call VB6EventDispatcher.Raise(Me, "DblClick")
   End Sub

   ''' <summary>
   ''' Occurs when the user presses a mouse button while over a control.
   ''' </summary>
   ''' <remarks>
   ''' VB6 MouseDown event is redirected to the overridden the base class 
   ''' <see cref="Ctls.Control.OnMouseDown"/> method, instead of the <see cref="Ctls.Control.MouseDown"/>
   ''' event in order to raise the event only after all ancestor classes OnMouseDown methods are executed.
   ''' </remarks>
   Public Shadows Event MouseDown As VB6MouseEventHandler

   Protected Overrides Sub OnMouseDown(ByVal e As Ctls.MouseEventArgs)
      ' The base runs first, so Windows Forms MouseDown handlers and ancestor overrides finish
      ' before the VB6 event.
      MyBase.OnMouseDown(e)
      DispatchMouseEvent(Me, e, "MouseDown")
   End Sub

   ''' <summary>
   ''' Occurs when the user releases a mouse button while over a control.
   ''' </summary>
   ''' <remarks>
   ''' VB6 MouseUp event is redirected to the overridden base class 
   ''' <see cref="Ctls.Control.OnMouseUp"/> method, instead of the <see cref="Ctls.Control.MouseUp"/>
   ''' event in order to raise the event only after all ancestor classes OnMouseUp methods are executed.
   ''' </remarks>
   Public Shadows Event MouseUp As VB6MouseEventHandler

   Protected Overrides Sub OnMouseUp(ByVal e As Ctls.MouseEventArgs)
      ' The base runs first, as in OnMouseDown.
      MyBase.OnMouseUp(e)
      DispatchMouseEvent(Me, e, "MouseUp")
   End Sub

   ''' <summary>
   ''' Occurs when the user moves the mouse.
   ''' </summary>
   Public Shadows Event MouseMove As VB6MouseEventHandler

   Protected Overrides Sub OnMouseMove(ByVal e As Ctls.MouseEventArgs)
      ' The base runs first, as in OnMouseDown.
      MyBase.OnMouseMove(e)
      DispatchMouseEvent(Me, e, "MouseMove")
   End Sub

   ''' <summary>
   ''' Occurs when the user presses a key while the control has focus.
   ''' </summary>
   Public Shadows Event KeyDown As VB6KeyEventHandler

   Protected Overrides Sub OnKeyDown(ByVal e As Ctls.KeyEventArgs)
      ' The base runs first. Only the key code is forwarded, not the modifier state carried in e.
      MyBase.OnKeyDown(e)
      DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
   End Sub

   ''' <summary>
   ''' Occurs when the user releases a key while the object has focus.
   ''' </summary>
   Public Shadows Event KeyUp As VB6KeyEventHandler

   Protected Overrides Sub OnKeyUp(ByVal e As Ctls.KeyEventArgs)
      ' The base runs first. Only the key code is forwarded, as in OnKeyDown.
      MyBase.OnKeyUp(e)
      DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
   End Sub

   ''' <summary>
   ''' Occurs when the user presses and releases an Alphanumeric key.
   ''' </summary>
   Public Shadows Event KeyPress As VB6KeyPressEventHandler

   Protected Overrides Sub OnKeyPress(ByVal e As Ctls.KeyPressEventArgs)
      ' The base runs first, so Windows Forms KeyPress handlers see the key before the VB6 event.
      MyBase.OnKeyPress(e)
      DispatchKeyPressEvent(Me, e)
   End Sub

   ''' <summary>
   ''' Moves the focus to the specified component.
   ''' </summary>
   ''' <remarks>
   ''' VB6 SetFocus method is handled by WinForm Focus method.
   ''' </remarks>
   Public Shadows Sub SetFocus()
      Me.Focus()
   End Sub

   ''' <summary>
   ''' Occurs when a form or control receives the focus.
   ''' </summary>
   ''' <remarks>
   ''' VB6 GotFocus event is handled by WinForm <see cref="GotFocus"/> event.
   ''' </remarks>
   Public Shadows Event GotFocus As VB6EventHandler
   ''' <summary>
   ''' Occurs when an object loses the focus.
   ''' </summary>
   ''' <remarks>
   ''' VB6 LostFocus event is handled by WinForm <see cref="LostFocus"/> event.
   ''' </remarks>
   Public Shadows Event LostFocus As VB6EventHandler

   Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
      ' The base runs first, so Windows Forms GotFocus handlers run before the VB6 event.
      MyBase.OnGotFocus(e)
      Call VB6EventDispatcher.Raise(Me, "GotFocus")
   End Sub

   Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
      ' The base runs first, so Windows Forms LostFocus handlers run before the VB6 event.
      MyBase.OnLostFocus(e)
      Call VB6EventDispatcher.Raise(Me, "LostFocus")
   End Sub

   ''' <summary>
   ''' Returns a value that represents the operating system's handle for the control or form.
   ''' </summary>
   ''' <value>A value that represents the operating system's handle for the control or form. Read-only.</value>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public ReadOnly Property hWnd As Integer
      Get
         ' Reading Handle creates the window handle if it does not exist yet.
         Return Me.Handle.ToInt32()
      End Get
   End Property

   ''' <summary>
   ''' Occurs when a control loses the focus.
   ''' </summary>
   ''' <remarks>
   ''' VB6 Validate event is handled by <see cref="Validating"/> event declared in all control includes
   ''' a behavior tied to the use of the VB6 CausesValidation property. In other words, if a control loses
   ''' focus and its CausesValidation property is <see langword="true"/>, the Validate event occurs for the
   ''' most recent form or container that contained the control with focus.
   ''' </remarks>
   Public Shadows Event Validate As VB6CancelEventHandler

   ''' <summary>
   ''' Raises the Validate event.
   ''' </summary>
   ''' <param name="e">A <see cref="CancelEventArgs"/> that contains the event data.</param>
   ''' <remarks>
   ''' Validate is internally handled by <see cref="VB6Utils.DispatchValidate"/> procedure.
   ''' </remarks>
   Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
      ' The base runs first, so Windows Forms Validating handlers can set Cancel before
      ' DispatchValidate sees the same arguments.
      MyBase.OnValidating(e)
      DispatchValidate(Me, e)
   End Sub

   ''' <summary>
   ''' Returns or sets a value indicating whether the control is displayed for right-to-left languages.
   ''' </summary>
   ''' <value><b>True</b>, if the control is displayed right-to-left; otherwise, <b>False</b>.
   ''' The default value is <b>False.</b></value>
   <Category("Appearance"), Localizable(True), DefaultValue(False)>
   Public Shadows Property RightToLeft As Boolean
      Get
         ' Inherit reads as False, even when the parent is right-to-left.
         Return (MyBase.RightToLeft = Ctls.RightToLeft.Yes)
      End Get
      Set(ByVal value As Boolean)
         ' False writes No, never Inherit, so after any assignment the control no longer follows
         ' its parent's setting.
         MyBase.RightToLeft = IIf(value, Ctls.RightToLeft.Yes, Ctls.RightToLeft.No)
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets an associated context number for an object.
   ''' </summary>
   ''' <value>A <see cref="Integer"/> expression.</value>
   ''' <remarks>This property is most often used to give a Help topic a bounds-check context number.
   ''' The <see cref="HelpContextID"/> property is commonly used in conjunction with the
   ''' <see cref="M:DorteTia.VB6Library.VB6Form.ShowHelp"/> methods to give context-sensitive Help.</remarks>
   <Category("Help"), Localizable(True), DefaultValue(0)>
   Public Property HelpContextID As Integer
      Get
         Return m_HelpContextID
      End Get
      Set(ByVal value As Integer)
         m_HelpContextID = value
      End Set
   End Property
   Private m_HelpContextID As Integer

   ''' <summary>
   ''' Returns or sets the What's This pop-up for an individual object at run time.
   ''' </summary>
   ''' <value>A <see cref="Integer"/> expression.</value>
   <Category("Help"), Localizable(True), DefaultValue(0)>
   Public Property WhatsThisHelpID As Integer
      Get
         Return m_WhatsThisHelpID
      End Get
      Set(ByVal value As Integer)
         m_WhatsThisHelpID = value
      End Set
   End Property
   Private m_WhatsThisHelpID As Integer

   ''' <summary>
   ''' Displays the What's This Help topic associated with the control.
   ''' </summary>
   ''' <remarks>
   ''' The topic is taken from the application's help file, using the <see cref="HelpContextID"/> and
   ''' <see cref="WhatsThisHelpID"/> properties.
   ''' </remarks>
   Public Sub ShowWhatsThis()
      ' Both help IDs are passed with the application's help file.
      ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
   End Sub

   Protected Overrides Sub OnHelpRequested(ByVal e As Ctls.HelpEventArgs)
      ' Base processing, and with it any HelpRequested handlers, runs only when ShowHelp returns
      ' False.
      If Not ShowHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
         MyBase.OnHelpRequested(e)
      End If
   End Sub

#Region "Not supported"

   ''' <summary>
   ''' Not supported. Returns or sets the icon to be displayed as the pointer in a drag-and-drop operation.
   ''' </summary>
   ''' <value><see cref="System.Drawing.Bitmap"/> object of an icon. The default value is <b>Nothing</b>.</value>
   <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws " &
             "an exception."), Browsable(False),
   VB6Annotation(WarningID:=VB6WarningID.DragIcon), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property DragIcon As Image
      Get
         ' Always Nothing, whatever was assigned.
         Return Nothing
      End Get
      Set(ByVal value As Image)
         ' Nothing is accepted silently, so assigning the default does not throw.
         If value IsNot Nothing Then UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning " &
                                                       "a non-nothing value to this property throws an exception.")
      End Set
   End Property

   ''' <summary>
   ''' Not supported. Use default <b>vbManual</b> value.
   ''' Setting a different value throws an exception.
   ''' </summary>
   <Browsable(False), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws " &
             "an exception."),
   VB6Annotation(WarningID:=VB6WarningID.DragMode), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Shadows Property DragMode As VBRUN.DragModeConstants
      Get
         ' Always vbManual, whatever was assigned.
         Return VBRUN.DragModeConstants.vbManual
      End Get
      Set(ByVal value As VBRUN.DragModeConstants)
         ' vbManual is accepted silently, so assigning the default does not throw.
         If value <> VBRUN.DragModeConstants.vbManual Then UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero " &
                                         "value to this property throws an exception.")
      End Set
   End Property

   ''' <summary>
   ''' Not supported. Invoking this method throws an exception.
   ''' </summary>
   <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."),
   VB6Annotation(WarningID:=VB6WarningID.Drag)>
   Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
      ' Every call reaches UnsupportedMember, whatever the argument.
      UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
   End Sub

   ''' <summary>
   ''' Not supported. This event isn't raised.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
   <Obsolete("DragDrop event isn't supported.")>
   <Browsable(False)>
   Public Shadows Event DragDrop As VB6DragDropEventHandler
   ''' <summary>
   ''' Not supported. This event isn't raised.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
   <Browsable(False)>
   <Obsolete("DragOver event isn't supported.")>
   Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

End Class
