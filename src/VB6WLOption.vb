' A RadioButton subclass whose checked state, tab stops and picture are managed by its own code,
' so that options sharing the same Group string within one parent act as a single choice. Changes
' to Value, Group or Checked flow into OnCheckedChanged, which clears the other checked options of
' the group through UncheckGroup, rebuilds the picture and raises Click by name through
' VB6EventDispatcher. Style, the three pictures, Alignment and Enabled all feed SetControlImage,
' which picks the look and image from the current state. Position and size properties convert
' between their own units and pixels through VB6Utils helpers, and WinForms mouse, key, focus,
' drag and help overrides forward to named dispatch helpers after the base handler runs.
Imports DorteTia.VB6Library.Events

Imports System
Imports System.ComponentModel
Imports System.Linq
Imports System.Drawing

Imports System.Windows.Forms

<DefaultEvent("Click")> _
<VB6Object("MSWLess.WLOption", DefaultMember:="Value")> _
Public Class VB6WLOption
  Inherits System.Windows.Forms.RadioButton
  Implements IVB6Control

  ''' <summary>
  ''' Shared default for MaskColor; SetMaskColor does nothing while MaskColor equals it, and
  ''' ShouldSerializeMaskColor skips writing any MaskColor that still equals it.
  ''' </summary>
  Private Shared Transparent_Color As Color = Color.FromArgb(12632256)

  Private m_Picture As Image = Nothing
  Private m_Style As MSWLess.StyleConstants = MSWLess.StyleConstants.wlStandard
  Private m_DownPicture As Image
  Private m_DisabledPicture As Image
  Private m_Group As String = ""
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
  Private m_MaskColor As Color = Transparent_Color
  Private m_UseMaskColor As Boolean
  Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault
  Private m_MouseIcon As Bitmap
  Private m_HelpContextID As Integer
  Private m_WhatsThisHelpID As Integer

  ' The constructor
  Public Sub New()
    MyBase.New()
    ' With AutoCheck off, the base RadioButton neither changes Checked when clicked nor clears
    ' sibling buttons, so grouping is left to UncheckGroup and its Group string.
    Me.AutoCheck = False
    MyBase.BackColor = SystemColors.ButtonFace
    Me.TabStop = True
  End Sub

  ' Name

  Public Overloads Property Name$() Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal Value$)
      MyBase.Name = Value
    End Set
  End Property

  ' Index

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Index() As Short Implements IVB6Component.Index
    Get
      ' The index comes from the VB6Utils helper for this control, not from a stored field, so it
      ' has no setter.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ' Container

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Container() As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal value As Object)
      ' Moving to another container is done by the helper; Container reads the result back through
      ' GetControlContainer.
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  ' Parent

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ' -----------------------------------------
  '            Public methods
  ' -----------------------------------------

  ' Alignment

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property Alignment() As MSWLess.AlignmentConstants
    Get
      ' Only MiddleRight reads back as wlRight; any other CheckAlign, such as TopRight set by
      ' other code, reads back as wlLeft.
      If Me.CheckAlign = ContentAlignment.MiddleRight Then
        Return MSWLess.AlignmentConstants.wlRight
      Else
        Return MSWLess.AlignmentConstants.wlLeft
      End If
    End Get
    Set(ByVal value As MSWLess.AlignmentConstants)
      Select Case value
        Case MSWLess.AlignmentConstants.wlLeft
          Me.CheckAlign = ContentAlignment.MiddleLeft
        Case MSWLess.AlignmentConstants.wlRight
          Me.CheckAlign = ContentAlignment.MiddleRight
        Case Else
          ' An unknown value reaches the error helper and leaves CheckAlign unchanged;
          ' SetControlImage still runs after the Select.
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
      ' build the and set image
      SetControlImage()
    End Set
  End Property

  ' Appearance

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Appearance() As MSWLess.AppearanceConstants
    Get
      ' Only Flat maps to wlFlat; Standard, Popup and System all read back as wl3D.
      If Me.FlatStyle = FlatStyle.Flat Then
        Return MSWLess.AppearanceConstants.wlFlat
      Else
        Return MSWLess.AppearanceConstants.wl3D
      End If
    End Get
    Set(ByVal value As MSWLess.AppearanceConstants)
      Select Case value
        Case MSWLess.AppearanceConstants.wlFlat
          Me.FlatStyle = FlatStyle.Flat
        Case MSWLess.AppearanceConstants.wl3D
          Me.FlatStyle = FlatStyle.Standard
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ' Picture

  <Category("Appearance"), Localizable(True), DefaultValue(GetType(Image), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
  Public Shadows Property Picture() As Image
    Get
      Return m_Picture
    End Get
    Set(ByVal value As Image)
      ' The setter keeps the image here rather than on the base Image, because SetControlImage
      ' decides whether the picture is shown at all.
      m_Picture = value
      ' build the and set image
      SetControlImage()
    End Set
  End Property

  ' Style

  <RefreshPropertiesAttribute(RefreshProperties.All), Category("Appearance"), DefaultValue(GetType(MSWLess.StyleConstants), "0"), Localizable(True)> _
  Public Property Style() As MSWLess.StyleConstants
    Get
      Return m_Style
    End Get
    Set(ByVal value As MSWLess.StyleConstants)
      ' Only the two listed styles are stored, and only a stored change triggers an image rebuild;
      ' an unknown value leaves m_Style as it was.
      Select Case value
        Case MSWLess.StyleConstants.wlStandard, MSWLess.StyleConstants.wlGraphical
          m_Style = value
          ' build the and set image
          SetControlImage()
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ' DownPicture

  <Localizable(True), Category("Appearance"), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Image), Nothing)> _
  Public Property DownPicture() As Image
    Get
      Return m_DownPicture
    End Get
    Set(ByVal value As Image)
      m_DownPicture = value
      ' build the and set image
      SetControlImage()
    End Set
  End Property

  ' DisabledPicture

  <Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Image), Nothing), Category("Appearance")> _
  Public Property DisabledPicture() As Image
    Get
      Return m_DisabledPicture
    End Get
    Set(ByVal value As Image)
      m_DisabledPicture = value
      ' build the and set image
      SetControlImage()
    End Set
  End Property

  ' Value

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Value() As Boolean
    Get
      Return Me.Checked
    End Get
    Set(ByVal value As Boolean)
      ' Assigning the current value does nothing, so no CheckedChanged, Click or tab-stop pass
      ' follows. When it does change, setting Checked first runs OnCheckedChanged (grouping and
      ' Click), and EnsureTabStop runs after that.
      If Me.Checked <> value Then
        Me.Checked = value
        EnsureTabStop()
      End If
    End Set
  End Property

  ' only the checked option of a group is a tab stop
  Private Sub EnsureTabStop()
    ' An unchecked option changes no tab stops; the pass runs only from the option that just
    ' became checked.
    If Not Value Then Return
    Dim containerCtrl As System.Windows.Forms.Control = TryCast(Container, System.Windows.Forms.Control)
    If containerCtrl IsNot Nothing AndAlso containerCtrl.HasChildren Then
      ' Only direct children of the container are visited, this option included, so after the loop
      ' the checked member of the group is the only one with TabStop set. Example: options A, B
      ' and C in Group "x" with B set True give B.TabStop True and A and C False.
      For Each ctl As System.Windows.Forms.Control In containerCtrl.Controls
        Dim opt As VB6WLOption = TryCast(ctl, VB6WLOption)
        If opt IsNot Nothing AndAlso opt.Group = Me.Group Then
          opt.TabStop = opt.Value
        End If
      Next
    End If
  End Sub

  ' Build the control image and set it
  ' ----------------------------------------

  ' Set the UpPicture by using current styles settings
  Private Sub SetControlImage()
    ' Standard style shows a normal radio button with no image and puts the caption on the same
    ' side as Alignment.
    If Me.Style = MSWLess.StyleConstants.wlStandard Then
      MyBase.Appearance = System.Windows.Forms.Appearance.Normal
      ' no image
      MyBase.Image = Nothing
      If Alignment <> MSWLess.AlignmentConstants.wlRight Then
        MyBase.TextAlign = ContentAlignment.MiddleLeft
      Else
        MyBase.TextAlign = ContentAlignment.MiddleRight
      End If
    Else
      ' Graphical style draws as a push button with the picture centred and the caption at the
      ' bottom.
      MyBase.Appearance = System.Windows.Forms.Appearance.Button
      ' image alignment
      MyBase.ImageAlign = ContentAlignment.MiddleCenter
      ' caption alignment
      MyBase.TextAlign = ContentAlignment.BottomCenter
      ' specialized images
      If Not MyBase.Enabled AndAlso Me.DisabledPicture IsNot Nothing Then
        ' set the disabled image
        MyBase.Image = Me.DisabledPicture
      ElseIf Me.Value AndAlso Me.DownPicture IsNot Nothing Then
        ' set the down image
        MyBase.Image = Me.DownPicture
      Else  ' set the normal image
        MyBase.Image = Me.Picture
      End If
    End If
  End Sub

  Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
    MyBase.OnEnabledChanged(e)
    ' The base handler runs first so Enabled is already updated when the image is chosen, letting
    ' DisabledPicture swap in or out.
    SetControlImage()
  End Sub

  ' Object

  <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Object), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
  Public ReadOnly Property [Object]() As Object
    Get
      ' Returns the control itself in place of a wrapped object.
      Return Me
    End Get
  End Property

  ' Group

  <Category("Behavior"), DefaultValue("")> _
  Public Property Group() As String
    Get
      Return m_Group
    End Get
    Set(ByVal value As String)
      m_Group = value
      ' At run time a Group assignment also tries to check this option; in the designer only the
      ' string is stored.
      If Not Me.DesignMode Then
        SetCheckedState()
      End If
    End Set
  End Property

  Private Sub SetCheckedState()
    ' Does nothing when this option is already checked or has no parent yet. Otherwise every
    ' other checked option with the same Group in the same container is cleared, and this one
    ' becomes checked.
    If Not Me.Checked AndAlso Not MyBase.Parent Is Nothing Then
      UncheckGroup()
      ' Setting Checked here enters OnCheckedChanged, which calls UncheckGroup again and raises
      ' Click unless IgnoreClickEvents is set.
      Me.Checked = True
    End If
  End Sub

  ''' <summary>
  ''' Clears every other checked option with the same Group in the same container.
  ''' </summary>
  Private Sub UncheckGroup()
      ' Callers check that MyBase.Parent is not Nothing before calling. Only direct siblings are
      ' visited, and Group is compared as a string, so every option left with the default empty
      ' Group belongs to one shared group.
      For Each ctl As System.Windows.Forms.Control In MyBase.Parent.Controls
        If Not ctl Is Me AndAlso TypeOf ctl Is VB6WLOption Then
          Dim def As VB6WLOption = DirectCast(ctl, VB6WLOption)
          If (def.Group = Me.Group) AndAlso def.Checked Then
            ' Clearing a sibling enters that sibling's OnCheckedChanged, which rebuilds its image
            ' but neither raises Click nor recurses into UncheckGroup, because it is now
            ' unchecked.
            def.Checked = False
          End If
        End If
      Next
  End Sub

  ' DataBindings

  <VB6Annotation(WarningID:=VB6WarningID.DataBindings), Browsable(False), System.Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
  Public Overloads ReadOnly Property DataBindings() As VB6DataBindings
    Get
      'No Databinding available
      Return Nothing
    End Get
  End Property

  Public Event OLEStartDrag As Events.VB6OLEStartDragEventHandler
  Public Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler
  Public Event OLEDragOver As Events.VB6OLEDragOverEventHandler
  Public Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler
  Public Event OLEDragDrop As Events.VB6OLEDragDropEventHandler
  Public Event OLESetData As Events.VB6OLESetDataEventHandler

  <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)> _
  Public Property OLEDropMode() As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(ByVal value As VBRUN.OLEDropConstants)
      m_OLEDropMode = value
      ' Any mode other than vbOLEDropNone turns on AllowDrop, which lets the drag overrides below
      ' receive drag events.
      MyBase.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
    End Set
  End Property

  ' OLEDrag

  Public Sub OLEDrag()
    ' The drag is started by the helper with this control as the source.
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  ' OnDragEnter

  Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    ' Enter, over and leave all go to one dispatch helper, which receives a state constant to tell
    ' them apart.
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  ' OnDragOver

  Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
  End Sub

  ' OnDragLeave

  Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
    MyBase.OnDragLeave(e)
    ' create the instance of the DragEventArgs
    Dim drgevent As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, drgevent, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(e)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

  ' DragIcon

  <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragIcon), System.Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property DragIcon() As Image
    Get
      Return Nothing
    End Get
    Set(ByVal value As Image)
      ' Assigning Nothing is accepted silently; any image reaches UnsupportedMember.
      If value IsNot Nothing Then _
       VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
    End Set
  End Property

  ' DragMode

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), System.Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
  Public Overloads Property DragMode() As VBRUN.DragModeConstants
    Get
      Return VBRUN.DragModeConstants.vbManual
    End Get
    Set(ByVal value As VBRUN.DragModeConstants)
      ' Only vbManual is accepted silently, matching the getter, which always reports vbManual.
      If value <> VBRUN.DragModeConstants.vbManual Then _
       VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
    End Set
  End Property

  ' Drag

  <System.Obsolete("The Drag method isn't supported. Invoking this method throws an exception."), VB6Annotation(WarningID:=VB6WarningID.Drag)> _
  Public Overloads Sub Drag(Optional ByVal action As Object = Nothing)
    ' Every call, with or without an action, goes to UnsupportedMember.
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' DragDrop
  <System.Obsolete("DragDrop event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DragDrop), System.ComponentModel.Browsable(False)> _
  Public Shadows Event DragDrop As Events.VB6DragDropEventHandler

  ' DragOver
  <System.ComponentModel.Browsable(False), System.Obsolete("DragOver event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
  Public Shadows Event DragOver As Events.VB6DragOverEventHandler

  ' --- MaskColor

  <Category("Appearance"), Localizable(True)> _
  Public Property MaskColor() As Color
    Get
      Return m_MaskColor
    End Get
    Set(ByVal value As Color)
      m_MaskColor = value
      SetMaskColor()
    End Set
  End Property

  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeMaskColor() As Boolean
    ' Tells the designer to write MaskColor only when it differs from the shared default.
    Return Not m_MaskColor.Equals(Transparent_Color)
  End Function

  ' --- UseMaskColor

  <Category("Appearance"), DefaultValue(False), Localizable(True)> _
  Public Property UseMaskColor() As Boolean
    Get
      Return m_UseMaskColor
    End Get
    Set(ByVal value As Boolean)
      m_UseMaskColor = value
      SetMaskColor()
    End Set
  End Property

  ' helper routine
  Private Sub SetMaskColor()
    If UseMaskColor Then
      ' Masking needs UseMaskColor on, a MaskColor other than the default, and a BackgroundImage;
      ' otherwise the image is left untouched. It works on BackgroundImage, not on Picture.
      If Not MaskColor.Equals(Transparent_Color) AndAlso Not Me.BackgroundImage Is Nothing Then
        Dim oldImage As Image = Me.BackgroundImage
        ' A copy is made so the pixels matching MaskColor become transparent without altering the
        ' caller's image.
        Dim btmp As New Bitmap(Me.BackgroundImage)
        btmp.MakeTransparent(MaskColor)
        Me.BackgroundImage = btmp
        ' Only a bitmap created by an earlier call is disposed, and only when it is the image
        ' being replaced; an image supplied from outside is never disposed here.
        If m_MaskedBitmap IsNot Nothing AndAlso oldImage Is m_MaskedBitmap Then m_MaskedBitmap.Dispose()
        m_MaskedBitmap = btmp
      End If
    End If
  End Sub
  ''' <summary>
  ''' The last bitmap SetMaskColor created, kept so it can be disposed when a later call replaces
  ''' it.
  ''' </summary>
  Private m_MaskedBitmap As Bitmap

  ' Caption

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Overloads Property Caption$()
    Get
      Return MyBase.Text
    End Get
    Set(ByVal Value$)
      ' The caption passes through VB6Utils.SetCaption before it becomes the base Text.
      MyBase.Text = VB6Utils.SetCaption(Value)
    End Set
  End Property


  ' RightToLeft

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property RightToLeft() As Boolean
    Get
      ' RightToLeft.Inherit reads as False, the same as No.
      Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
    End Get
    Set(ByVal value As Boolean)
      MyBase.RightToLeft = Functions.IIF(Of System.Windows.Forms.RightToLeft)(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
    End Set
  End Property

  ' Left

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Left() As Single
    Get
      ' Left and Top pass False as the size flag, while Width and Height pass True, so the helpers
      ' can convert positions and sizes differently.
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  ' Top

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Top() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  ' Width

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Width() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  ' Height

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Height() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ' ----------------------------------------

  ' Move

  Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument; the current value is read in the same units, so a
    ' single SetBounds applies every coordinate at once.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ' ZOrder

  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    ' Zero brings the control to the front; any other value sends it to the back.
    If position = 0 Then
      Me.BringToFront()
    Else
      Me.SendToBack()
    End If
  End Sub

  ' Click
  Public Shadows Event Click As Events.VB6EventHandler
  Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
    MyBase.OnCheckedChanged(e)
    ' Only one option of a group is checked, whether a click or the code checks it.
    If Me.Checked AndAlso MyBase.Parent IsNot Nothing Then UncheckGroup()
    ' During ResetValue, grouping has already run above, but the image rebuild and Click are
    ' skipped.
    If Me.IgnoreClickEvents Then Return
    ' if not alredy done, must check for image update
    SetControlImage()
    ' Click is raised only when the option becomes checked; becoming unchecked raises none.
    If Me.Checked Then
      DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
    End If
  End Sub

  Private IgnoreClickEvents As Boolean
  Public Sub ResetValue(Optional ByVal newValue As Boolean = False)
    ' reset the Value so that Click event is NOT raised twice
    IgnoreClickEvents = True
    ' Setting the opposite value first means Checked changes twice, so the final state always
    ' passes through OnCheckedChanged, and its grouping, even when the option already held
    ' newValue. Example: ResetValue(True) on a checked option goes False, then True, and clears
    ' the rest of the group.
    Me.Checked = Not newValue
    Me.Checked = newValue
    IgnoreClickEvents = False
  End Sub

  ' DblClick
  Public Shadows Event DblClick As Events.VB6EventHandler
  Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    ' The base event is raised first, then the named DblClick through the dispatcher.
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  ' MouseDown
  Public Shadows Event MouseDown As Events.VB6MouseEventHandler
  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' Mouse events are forwarded with their WinForms arguments and the event name, after the base
    ' handler.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ' MouseUp
  Public Shadows Event MouseUp As Events.VB6MouseEventHandler
  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  ' MouseMove
  Public Shadows Event MouseMove As Events.VB6MouseEventHandler
  Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

  ' MousePointer

  <Browsable(False), DefaultValue(GetType(MSWLess.MousePointerConstants), "0")> _
  Public Overloads Property MousePointer() As MSWLess.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal value As MSWLess.MousePointerConstants)
      ' The cursor is built from the new pointer and the current icon before the pointer is
      ' stored.
      VB6Utils.SetMouseCursor(CInt(value), m_MouseIcon, MyBase.Cursor)
      m_MousePointer = value
    End Set
  End Property

  ' MouseIcon

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Bitmap), Nothing), Browsable(False)> _
  Public Overloads Property MouseIcon() As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      ' Mirrors MousePointer: the cursor is rebuilt with the current pointer and the new icon.
      VB6Utils.SetMouseCursor(CInt(m_MousePointer), value, MyBase.Cursor)
      m_MouseIcon = value
    End Set
  End Property

  ' ToolTipText

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property ToolTipText() As String
    Get
      ' The tooltip text is kept by the VB6Utils helpers, not in a field of this class.
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

  ' KeyDown

  Public Shadows Event KeyDown As Events.VB6KeyEventHandler
  Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Only KeyCode is passed, so modifier flags are not part of the forwarded value.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
  End Sub

  ' KeyUp

  Public Shadows Event KeyUp As Events.VB6KeyEventHandler
  Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
  End Sub

  ' KeyPress

  Public Shadows Event KeyPress As Events.VB6KeyPressEventHandler
  Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    ' Key presses are forwarded with the full KeyPressEventArgs.
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

  ' SetFocus

  Public Shadows Sub SetFocus()
    MyBase.Focus()
  End Sub

  ' GotFocus

  Public Shadows Event GotFocus As Events.VB6EventHandler
  Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
    MyBase.OnGotFocus(e)
    ' Focus changes are re-raised by name after the base event.
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  ' LostFocus

  Public Shadows Event LostFocus As Events.VB6EventHandler
  Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
    MyBase.OnLostFocus(e)
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

  ' Validate
  Public Shadows Event Validate As Events.VB6CancelEventHandler
  Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
    MyBase.OnValidating(e)
    ' The CancelEventArgs is handed on, so the dispatch helper can change its Cancel flag after
    ' the base handler has run.
    VB6Utils.DispatchValidate(Me, e)
  End Sub

  ' HelpContextID
  <Localizable(True), Category("Help"), DefaultValue(0)> _
  Public Property HelpContextID() As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(ByVal value As Integer)
      ' HelpContextID and WhatsThisHelpID are only stored; they are used by ShowWhatsThis and
      ' OnHelpRequested.
      m_HelpContextID = value
    End Set
  End Property

  ' WhatsThisHelpID
  <Localizable(True), DefaultValue(0), Category("Help")> _
  Public Property WhatsThisHelpID() As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(ByVal value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property

  ' ShowWhatsThis
  Public Sub ShowWhatsThis()
    ' Help is shown with the application help file, this control's window handle and both help
    ' IDs.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  ' OnHelpRequested
  Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
    ' The base handler, and so any HelpRequested subscriber, runs only when ShowHelp reports that
    ' it did not handle the request.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

End Class
