' Wraps a WinForms Button so it offers the properties, methods and events of a windowless command
' button. Each member is mapped onto the Button base or onto the shared VB6Utils and
' VB6EventDispatcher helpers. Picture, DownPicture, DisabledPicture, Style, Enabled and the
' pressed state all feed one routine, SetControlImage, which picks the image the base Button
' shows, so every setter of those inputs ends by calling it. The pressed state lives in m_Value:
' mouse down and mouse up set and clear it, and the Value setter sets it briefly while raising
' Click. Position and size properties convert between container units and pixels. The overridden
' On* handlers run the base handler first and then forward to the dispatcher under the VB6 event
' names.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports MSWLess

''' <summary>
''' Click is the designer's default event; the VB6Object attribute ties the class to
''' MSWLess.WLCommand with Value as its default member and lists members to ignore.
''' </summary>
<DefaultEvent("Click")>
<VB6Object("MSWLess.WLCommand", DefaultMember:="Value", IgnoreMembers:="Default|Cancel|ForeColor")>
Public Class VB6WLCommand
 Inherits Button
 Implements IVB6Control

 Public Sub New()
  ' Sets the background on the base class at construction, before any other property is applied.
  MyBase.BackColor = SystemColors.ButtonFace
 End Sub

 ''' <summary>
 ''' Shadows the base Name only so the IVB6Component interface can map to it; both accessors forward
 ''' to the base.
 ''' </summary>
 Public Shadows Property Name As String Implements IVB6Component.Name
  Get
   Return MyBase.Name
  End Get

  Set(value As String)
   MyBase.Name = value
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public ReadOnly Property Index As Short Implements IVB6Component.Index
  Get
   ' Computed by VB6Utils on each read rather than stored, which is why it is read-only and not
   ' serialized by the designer.
   Return VB6Utils.GetControlIndex(Me)
  End Get
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Property Container As Object Implements IVB6Control.Container
  Get
   Return VB6Utils.GetControlContainer(Me)
  End Get

  Set(value As Object)
   ' Moving goes through VB6Utils, and the getter asks VB6Utils again, so no container reference
   ' is cached in this control.
   VB6Utils.ChangeContainer(Me, value)
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
  Get
   Return VB6Utils.GetControlParent(Me)
  End Get
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Property Appearance As AppearanceConstants
  Get
   ' Only FlatStyle.Flat reads as wlFlat; Standard, Popup and System all report wl3D.
   If FlatStyle <> FlatStyle.Flat Then
    Return AppearanceConstants.wl3D
   End If
   Return AppearanceConstants.wlFlat
  End Get

  Set(value As AppearanceConstants)
   If value <> AppearanceConstants.wl3D AndAlso value <> AppearanceConstants.wlFlat Then
    VB6Errors.InvalidPropertyValue(Nothing)
   End If
   ' wl3D maps to FlatStyle.Standard and wlFlat to Flat, so a Popup or System style set elsewhere
   ' is replaced on the next assignment.
   If value = AppearanceConstants.wl3D Then
    FlatStyle = FlatStyle.Standard
   Else
    FlatStyle = FlatStyle.Flat
   End If
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Property Cancel As Boolean
  Get
   ' Cancel is kept as the parent form's CancelButton rather than a field, so it reads False
   ' whenever the parent yields no form.
   Dim frm As VB6Form = CType(Parent, VB6Form)
   Return frm IsNot Nothing AndAlso frm.CancelButton Is Me
  End Get

  Set(value As Boolean)
   Dim frm As VB6Form = CType(Parent, VB6Form)
   If frm IsNot Nothing Then
    If value Then
     frm.CancelButton = Me
    ElseIf frm.CancelButton Is Me Then
     ' Clearing releases the form's CancelButton only when it points at this button, so setting
     ' False on another button leaves the current cancel button in place.
     frm.CancelButton = Nothing
    End If
   End If
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Property [Default] As Boolean
  Get
   Dim frm As VB6Form = CType(Parent, VB6Form)
   Return frm IsNot Nothing AndAlso frm.AcceptButton Is Me
  End Get

  Set(value As Boolean)
   Dim frm As VB6Form = CType(Parent, VB6Form)
   If frm IsNot Nothing Then
    If value Then
     frm.AcceptButton = Me
    ElseIf frm.AcceptButton Is Me Then
     ' Same rule as Cancel, applied to the form's AcceptButton: setting False clears it only if
     ' this button holds that role.
     frm.AcceptButton = Nothing
    End If
   End If
  End Set
 End Property

 <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <VB6Annotation(WarningID:=VB6WarningID.Object)>
 Public ReadOnly Property [Object] As Object
  Get
   ' Returns the control itself, so code that reads .Object still gets a usable reference.
   Return Me
  End Get
 End Property

 <Browsable(False)>
 <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
 <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
 Public Shadows ReadOnly Property DataBindings As VB6DataBindings
  Get
   Return Nothing
  End Get
 End Property

 <DefaultValue(GetType(Image), Nothing)>
 <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
 <Category("Appearance")> <Localizable(True)>
 Public Overloads Property Picture As Image

  Get
   Return m_Picture
  End Get

  Set(value As Image)
   m_Picture = value
   ' Re-runs SetControlImage so the shown image follows the new picture at once.
   SetControlImage()
  End Set
 End Property
 Private m_Picture As Image = Nothing

 <DefaultValue(GetType(StyleConstants), "0")>
 <Category("Appearance")> <Localizable(True)>
 Public Property Style As StyleConstants
  Get
   Return m_Style
  End Get

  Set(value As StyleConstants)
   ' Only wlStandard and wlGraphical are stored; each accepted value re-selects the image, because
   ' standard style shows none.
   Select Case value
    Case StyleConstants.wlStandard, StyleConstants.wlGraphical
     m_Style = value
     SetControlImage()
    Case Else
     VB6Errors.InvalidPropertyValue(Nothing)
   End Select
  End Set
 End Property
 Private m_Style As StyleConstants = StyleConstants.wlStandard
 Protected Overrides Sub OnEnabledChanged(e As EventArgs)
  MyBase.OnEnabledChanged(e)
  ' Enabling or disabling can switch between DisabledPicture and the normal pictures, so the image
  ' is rechecked after the base handler.
  SetControlImage()
 End Sub

 <DefaultValue(GetType(Image), Nothing)>
 <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
 <Category("Appearance")> <Localizable(True)>
 Public Property DownPicture As Image

  Get
   Return m_DownPicture
  End Get

  Set(value As Image)
   m_DownPicture = value
   SetControlImage()
  End Set
 End Property
 Private m_DownPicture As Image
 <DefaultValue(GetType(Image), Nothing)>
 <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
 <Category("Appearance")> <Localizable(True)>
 Public Property DisabledPicture As Image

  Get
   Return m_DisabledPicture
  End Get

  Set(value As Image)
   m_DisabledPicture = value
   SetControlImage()
  End Set
 End Property
 Private m_DisabledPicture As Image
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <Browsable(False)>
 Public Shadows Property Value As Boolean
  Get
   Return m_Value
  End Get

  Set(value As Boolean)
   ' Setting True while not pressed simulates a press: m_Value is True during the Click handlers,
   ' so Value reads True inside them. Finally restores False even if a handler throws. Setting
   ' False, or True while already pressed, does nothing.
   If value And Not m_Value Then
    Try
     m_Value = True
     VB6EventDispatcher.Raise(Me, "Click")
    Finally
     m_Value = False
    End Try
   End If
  End Set
 End Property
 ''' <summary>
 ''' Pressed state shared by the mouse handlers, the Value property and SetControlImage.
 ''' </summary>
 Private m_Value As Boolean
 Private Sub Button_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
  ' Marks the button pressed so SetControlImage can show DownPicture; the MouseUp handler below
  ' clears it again.
  m_Value = True
  SetControlImage()
 End Sub

 Private Sub Button_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
  m_Value = False
  SetControlImage()
 End Sub

 ''' <summary>
 ''' Only graphical style shows an image. Priority is DisabledPicture when disabled, then
 ''' DownPicture while pressed, then Picture. For example, a graphical button that is disabled, has
 ''' no DisabledPicture and is pressed with a DownPicture shows DownPicture.
 ''' </summary>
 Private Sub SetControlImage()
  Dim Img As Image = Nothing

  If Style <> StyleConstants.wlStandard Then
   If Not Enabled AndAlso DisabledPicture IsNot Nothing Then
    Img = DisabledPicture
   ElseIf Value AndAlso DownPicture IsNot Nothing Then
    Img = DownPicture
   Else
    Img = Picture
   End If
  End If
  ' Img is still Nothing for standard style, so switching back to wlStandard removes any picture
  ' from the base Button.
  MyBase.Image = Img
 End Sub
 <Category("Appearance")> <Localizable(True)>
 Public Property MaskColor As Color
  Get
   Return m_MaskColor
  End Get

  Set(value As Color)
   m_MaskColor = value
   SetMaskColor()
  End Set
 End Property
 ''' <summary>
 ''' Default mask color; SetMaskColor treats it as no masking, and ShouldSerializeMaskColor skips
 ''' writing it.
 ''' </summary>
 Private Shared Transparent_Color As Color = Color.FromArgb(&HC0C0C0)
 Private m_MaskColor As Color = Transparent_Color

 <EditorBrowsable(EditorBrowsableState.Never)>
 Public Function ShouldSerializeMaskColor() As Boolean
  ' The designer persists MaskColor only when it differs from the default color.
  Return Not m_MaskColor.Equals(Transparent_Color)
 End Function
 <Category("Appearance")> <Localizable(True)>
 <DefaultValue(False)>
 Public Property UseMaskColor As Boolean
  Get
   Return m_UseMaskColor
  End Get

  Set(value As Boolean)
   m_UseMaskColor = value
   SetMaskColor()
  End Set
 End Property
 Private m_UseMaskColor As Boolean
 Private Sub SetMaskColor()
  ' Masking needs UseMaskColor, a non-default MaskColor and a background image; in any other case
  ' the background is left as it is.
  If UseMaskColor Then
   Dim bmp As Bitmap
   Dim oldImage As Image = MyBase.BackgroundImage
   If Not MaskColor.Equals(Transparent_Color) AndAlso MyBase.BackgroundImage IsNot Nothing Then
    ' Works on a new Bitmap copied from the background, so MakeTransparent does not alter the
    ' image that was assigned.
    bmp = New Bitmap(MyBase.BackgroundImage)
    bmp.MakeTransparent(MaskColor)
    MyBase.BackgroundImage = bmp
    ' Disposes the previous bitmap only when this method created it and it is still the
    ' background, so an image assigned from outside is not disposed here.
    If m_MaskedBitmap IsNot Nothing AndAlso oldImage Is m_MaskedBitmap Then m_MaskedBitmap.Dispose()
    m_MaskedBitmap = bmp
   End If
  End If
 End Sub
 Private m_MaskedBitmap As Bitmap

 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <Browsable(False)>
 Public Property Caption As String
  Get
   Return Text
  End Get

  Set(value As String)
   ' The value passes through VB6Utils.SetCaption before reaching the base Text, while the getter
   ' returns Text unchanged.
   Text = VB6Utils.SetCaption(value)
  End Set
 End Property

 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <Browsable(False)>
 Public Shadows Property RightToLeft As Boolean
  Get
   ' True only for RightToLeft.Yes; Inherit and No both read False.
   Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
  End Get

  Set(value As Boolean)
   MyBase.RightToLeft = Functions.IIF(Of System.Windows.Forms.RightToLeft)(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
  End Set
 End Property

 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <Browsable(False)>
 Public Shadows Property Left As Single
  Get
   ' Positions convert with the size flag False, while Width and Height below pass True, so
   ' VB6Utils can treat lengths and coordinates differently.
   Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
  End Get

  Set(value As Single)
   MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Shadows Property Top As Single
  Get
   Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
  End Get

  Set(value As Single)
   MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
  End Set
 End Property

 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <Browsable(False)>
 Public Shadows Property Width As Single
  Get
   Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
  End Get

  Set(value As Single)
   MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Shadows Property Height As Single
  Get
   Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
  End Get

  Set(value As Single)
   MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
  End Set
 End Property

 Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
  ' Single.MinValue marks an omitted argument, which keeps the current Top, Width or Height. For
  ' example, Move(120) changes only Left. All four values are converted to pixels and applied in
  ' one SetBounds call.
  If top = Single.MinValue Then
   top = Me.Top
  End If
  If width = Single.MinValue Then
   width = Me.Width
  End If
  If height = Single.MinValue Then
   height = Me.Height
  End If
  SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
 End Sub

 Public Sub ZOrder(Optional position As Integer = 0)
  ' 0 brings the control to the front; any other number sends it to the back.
  If position = 0 Then
   BringToFront()
  Else
   SendToBack()
  End If
 End Sub

 Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

 Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

 Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

 Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

 Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

 Public Shadows Event OLESetData As VB6OLESetDataEventHandler

 <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
 <Category("Behavior")> <Localizable(True)>
 Public Shadows Property OLEDropMode As VBRUN.OLEDropConstants
  Get
   Return m_OLEDropMode
  End Get

  Set(value As VBRUN.OLEDropConstants)
   m_OLEDropMode = value
   ' The base control accepts drops for every mode except vbOLEDropNone.
   MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
  End Set
 End Property

 Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

 Public Sub OLEDrag()
  VB6Utils.StartOLEDragDrop(Me)
 End Sub

 Protected Overrides Sub OnDragEnter(e As DragEventArgs)
  MyBase.OnDragEnter(e)
  VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
 End Sub

 Protected Overrides Sub OnDragOver(e As DragEventArgs)
  MyBase.OnDragOver(e)
  VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
 End Sub

 Protected Overrides Sub OnDragLeave(e As EventArgs)
  MyBase.OnDragLeave(e)
  ' DragLeave provides no DragEventArgs, so an empty one is built for the vbLeave dispatch, with
  ' no data, zero coordinates and all effects allowed.
  Dim DragEvent As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
  VB6Utils.DispatchOLEDragOverEvent(Me, DragEvent, VBRUN.DragOverConstants.vbLeave)
 End Sub

 Protected Overrides Sub OnDragDrop(e As DragEventArgs)
  MyBase.OnDragDrop(e)
  VB6Utils.DispatchOLEDragDropEvent(Me, e)
 End Sub

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
 <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
 Public Overloads Property DragIcon As Image

  Get
   Return Nothing
  End Get

  Set(value As Image)
   ' Assigning Nothing passes silently; only a real image reports an unsupported member.
   If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
  End Set
 End Property

 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
 <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
 Public Overloads Property DragMode As VBRUN.DragModeConstants

  Get
   Return VBRUN.DragModeConstants.vbManual
  End Get

  Set(value As VBRUN.DragModeConstants)
   ' Assigning vbManual is accepted silently, matching what the getter always returns.
   If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
  End Set
 End Property

 <VB6Annotation(WarningID:=VB6WarningID.Drag)>
 <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
 Public Overloads Sub Drag(Optional action As Object = Nothing)
  VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
 End Sub

 <Browsable(False)>
 <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
 <Obsolete("DragDrop event isn't supported.")>
 Public Shadows Event DragDrop As VB6DragDropEventHandler

 <Browsable(False)>
 <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
 <Obsolete("DragOver event isn't supported.")>
 Public Shadows Event DragOver As VB6DragOverEventHandler

 Public Shadows Event Click As VB6EventHandler

 Protected Overrides Sub OnClick(e As EventArgs)
  ' The base Click runs first; then the VB6 Click is raised by name through the dispatcher, the
  ' same path the Value setter uses.
  MyBase.OnClick(e)
  VB6EventDispatcher.Raise(Me, "Click")
 End Sub

 Public Shadows Event DblClick As VB6EventHandler

 Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
  MyBase.OnMouseDoubleClick(e)
  VB6EventDispatcher.Raise(Me, "DblClick")
 End Sub

 Public Shadows Event MouseDown As VB6MouseEventHandler

 Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
  MyBase.OnMouseDown(e)
  ' Mouse events are forwarded with the WinForms arguments to VB6Utils.DispatchMouseEvent, which
  ' raises the event named by the string.
  VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
 End Sub

 Public Shadows Event MouseUp As VB6MouseEventHandler

 Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
  MyBase.OnMouseUp(e)
  VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
 End Sub

 Public Shadows Event MouseMove As VB6MouseEventHandler

 Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
  MyBase.OnMouseMove(e)
  VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
 End Sub
 <Browsable(False)>
 <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
 Public Property ToolTipText As String
  Get
   Return VB6Utils.GetTooltip(Me)
  End Get

  Set(value As String)
   VB6Utils.SetTooltip(Me, value)
  End Set
 End Property

 Public Shadows Event KeyDown As VB6KeyEventHandler

 Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
  MyBase.OnKeyDown(e)
  ' Key events pass the KeyCode as an Integer along with the VB6 event name.
  VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
 End Sub

 Public Shadows Event KeyUp As VB6KeyEventHandler

 Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
  MyBase.OnKeyUp(e)
  VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
 End Sub

 Public Shadows Event KeyPress As VB6KeyPressEventHandler

 Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
  MyBase.OnKeyPress(e)
  VB6Utils.DispatchKeyPressEvent(Me, e)
 End Sub

 Public Shadows Sub SetFocus()
  Focus()
 End Sub

 Public Shadows Event GotFocus As VB6EventHandler

 Protected Overrides Sub OnGotFocus(e As EventArgs)
  MyBase.OnGotFocus(e)
  VB6EventDispatcher.Raise(Me, "GotFocus")
 End Sub

 Public Shadows Event LostFocus As VB6EventHandler

 Protected Overrides Sub OnLostFocus(e As EventArgs)
  MyBase.OnLostFocus(e)
  VB6EventDispatcher.Raise(Me, "LostFocus")
 End Sub
 <Browsable(False)>
 <DefaultValue(GetType(MousePointerConstants), "0")>
 Public Overloads Property MousePointer As MousePointerConstants
  Get
   Return m_MousePointer
  End Get

  Set(value As MousePointerConstants)
   ' The cursor is rebuilt from the new pointer and the stored MouseIcon before the field is
   ' updated; the MouseIcon setter pairs the stored pointer with the new icon.
   VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
   m_MousePointer = value
  End Set
 End Property
 Private m_MousePointer As MousePointerConstants = MousePointerConstants.wlDefault
 <Browsable(False)>
 <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
 <DefaultValue(GetType(Bitmap), Nothing)>
 Public Overloads Property MouseIcon As Bitmap

  Get
   Return m_MouseIcon
  End Get

  Set(value As Bitmap)
   VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
   m_MouseIcon = value
  End Set
 End Property

 Private m_MouseIcon As Bitmap
 <Category("Help")> <Localizable(True)>
 <DefaultValue(0)>
 Public Overloads Property HelpContextID As Integer

  Get
   Return m_HelpContextID
  End Get

  Set(value As Integer)
   m_HelpContextID = value
  End Set
 End Property

 Private m_HelpContextID As Integer
 <Category("Help")> <Localizable(True)>
 <DefaultValue(0)>
 Public Property WhatsThisHelpID As Integer

  Get
   Return m_WhatsThisHelpID
  End Get

  Set(value As Integer)
   m_WhatsThisHelpID = value
  End Set
 End Property

 Private m_WhatsThisHelpID As Integer

 Public Sub ShowWhatsThis()
  ' Passes the application's help file, the window handle and both help IDs to VB6Utils.
  VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
 End Sub

 Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
  ' The base help handling runs only when VB6Utils.ShowHelp returns False.
  If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
 End Sub
End Class
