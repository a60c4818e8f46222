' Wraps a Windows Forms RadioButton so that it exposes the members and events of the legacy option
' button. Properties given in legacy units and constants are translated onto the base control, and
' framework events are forwarded under legacy names through VB6EventDispatcher and VB6Utils.
' Style, Alignment, the three pictures, Enabled changes and checked-state changes all run
' SetControlImage, which decides the base Appearance, the alignments and which stored picture is
' shown. Becoming checked raises Click from OnCheckedChanged unless ResetValue has set
' IgnoreClickEvents, and setting Value also moves the tab stop onto the checked button among its
' siblings.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports VBRUN

<DefaultEvent("Click")>
<VB6Object("VB.OptionButton", DefaultMember:="Value")>
Public Class VB6OptionButton
    Inherits RadioButton
    Implements IVB6Control

    ''' <summary>
    ''' Shared default for MaskColor. ShouldSerializeMaskColor and SetMaskColor both compare against
    ''' it, so a MaskColor equal to this color is neither persisted nor applied.
    ''' </summary>
    Private Shared Transparent_Color As Drawing.Color = Drawing.Color.FromArgb(12632256)

    ''' <summary>
    ''' Backing field for Picture. It is kept apart from the base Image because SetControlImage
    ''' chooses which stored picture, if any, becomes the base Image.
    ''' </summary>
    Private m_Picture As Image = Nothing
    ''' <summary>
    ''' Starts as the standard style, so a new control draws as an ordinary radio button with its
    ''' glyph and shows no picture.
    ''' </summary>
    Private m_Style As VBRUN.ButtonConstants = ButtonConstants.vbButtonStandard

    ''' <summary>
    ''' Used in graphical style while the button is checked. When it is Nothing, SetControlImage
    ''' falls back to Picture.
    ''' </summary>
    Private m_DownPicture As Image
    ''' <summary>
    ''' Used in graphical style while the control is disabled, and it takes precedence over
    ''' DownPicture. When it is Nothing, SetControlImage falls back to the next choice.
    ''' </summary>
    Private m_DisabledPicture As Image

    ''' <summary>
    ''' Sets the legacy default ButtonFace background and makes the button a tab stop. EnsureTabStop
    ''' later narrows tab stops to the checked button of a group.
    ''' </summary>
    Public Sub New()
        MyBase.BackColor = SystemColors.ButtonFace
        Me.TabStop = True
    End Sub

    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Not stored. The index is computed on every read by VB6Utils, and the attributes keep it out
    ''' of the designer and out of serialization.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' The setter hands the move to VB6Utils.ChangeContainer. EnsureTabStop reads this getter to
    ''' find the sibling buttons.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Derived from CheckAlign instead of being stored. Only MiddleRight reads back as
    ''' right-justify, and every other CheckAlign value reads as left-justify.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Alignment As VBRUN.AlignmentConstants
        Get
            If Me.CheckAlign = Drawing.ContentAlignment.MiddleRight Then Return AlignmentConstants.vbRightJustify
            Return AlignmentConstants.vbLeftJustify
        End Get
        Set(ByVal value As VBRUN.AlignmentConstants)
            ' Only the two justify values are accepted, and any other value goes to
            ' VB6Errors.InvalidPropertyValue. For example, vbRightJustify sets CheckAlign to
            ' MiddleRight, and SetControlImage then right-aligns the text in standard style.
            Select Case value
                Case AlignmentConstants.vbLeftJustify
                    Me.CheckAlign = Drawing.ContentAlignment.MiddleLeft
                Case AlignmentConstants.vbRightJustify
                    Me.CheckAlign = Drawing.ContentAlignment.MiddleRight
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            SetControlImage()
        End Set
    End Property


    ''' <summary>
    ''' Maps onto FlatStyle rather than onto the base Appearance, because Style drives the base
    ''' Appearance. Only Flat reads as Flat, so Popup and System read as ThreeD.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Appearance As VB6AppearanceConstants
        Get
            If Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat Then Return VB6AppearanceConstants.Flat
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            Select Case value
                Case VB6AppearanceConstants.Flat
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    Me.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Setting this stores the image and refreshes the display. The picture only becomes visible
    ''' when Style is graphical and neither the disabled nor the down picture takes precedence.
    ''' </summary>
    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <Category("Appearance")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property Picture As Image
        Get
            Return m_Picture
        End Get
        Set(ByVal value As Image)
            ' Set Property
            m_Picture = value

            ' Set Control Image
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Only the standard and graphical styles are accepted, and other values go to
    ''' VB6Errors.InvalidPropertyValue without changing the stored style.
    ''' </summary>
    <DefaultValue(GetType(ButtonConstants), "0")>
    <RefreshProperties(RefreshProperties.All)>
    <Category("Appearance")>
    <Localizable(True)>
    Public Property Style As VBRUN.ButtonConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As VBRUN.ButtonConstants)
            Select Case value
                Case VBRUN.ButtonConstants.vbButtonStandard,
                     VBRUN.ButtonConstants.vbButtonGraphical
                    ' Set Property
                    m_Style = value

                    ' Change Appearance
                    If value = VBRUN.ButtonConstants.vbButtonStandard Then
                        ' Standard style shows the normal radio glyph, while graphical style makes
                        ' the control look like a toggle button.
                        MyBase.Appearance = Windows.Forms.Appearance.Normal
                    Else
                        MyBase.Appearance = Windows.Forms.Appearance.Button
                    End If

                    ' Set Control Image
                    SetControlImage()
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <Category("Appearance")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DownPicture As Image
        Get
            Return m_DownPicture
        End Get
        Set(ByVal value As Image)
            ' Set image
            m_DownPicture = value

            ' Set control image
            SetControlImage()
        End Set
    End Property

    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <Category("Appearance")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DisabledPicture As Image
        Get
            Return m_DisabledPicture
        End Get
        Set(ByVal value As Image)
            ' Set image
            m_DisabledPicture = value

            ' Set control image
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Maps onto Checked. Assigning the current value does nothing, so no CheckedChanged and no
    ''' Click occur. Otherwise the base assignment runs OnCheckedChanged, which raises Click when
    ''' the button becomes checked, and EnsureTabStop then runs.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Value As Boolean
        Get
            Return MyBase.Checked
        End Get
        Set(ByVal value As Boolean)
            If MyBase.Checked <> value Then
                MyBase.Checked = value
                Me.EnsureTabStop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns early unless this button is checked. It then walks the direct children of the
    ''' container and sets each option button's TabStop to its Value. For example, with three
    ''' options in a frame where the second becomes checked, the results are False, True, False.
    ''' Other kinds of children are left as they are.
    ''' </summary>
    Private Sub EnsureTabStop()
        If Not Me.Value Then Return
        Dim CC As Windows.Forms.Control = TryCast(Me.Container, Windows.Forms.Control)
        ' Returns when the container is not a Windows Forms control, for example when the
        ' container lookup yields a non-control object or Nothing, or when the container has no
        ' children to update.
        If (CC Is Nothing) OrElse (Not CC.HasChildren) Then Return
        Dim R As Windows.Forms.Control, RB As VB6OptionButton
        For Each R In CC.Controls
            RB = TryCast(R, VB6OptionButton)
            If RB IsNot Nothing Then RB.TabStop = RB.Value
        Next
    End Sub

    ''' <summary>
    ''' Called whenever anything that affects the look changes. In standard style the base Image is
    ''' cleared, so stored pictures never show, and TextAlign follows Alignment. In graphical style
    ''' the picture is centred and the caption sits at the bottom.
    ''' </summary>
    Private Sub SetControlImage()
        If Me.Style = VBRUN.ButtonConstants.vbButtonStandard Then
            ' Set appearance
            MyBase.Appearance = Windows.Forms.Appearance.Normal

            ' Set image
            MyBase.Image = Nothing

            ' Set Alignment
            If Me.Alignment <> AlignmentConstants.vbRightJustify Then
                MyBase.TextAlign = Drawing.ContentAlignment.MiddleLeft
            Else
                MyBase.TextAlign = Drawing.ContentAlignment.MiddleRight
            End If
        Else
            ' Set appearance
            MyBase.Appearance = Windows.Forms.Appearance.Button

            ' Set image alignment
            MyBase.ImageAlign = Drawing.ContentAlignment.MiddleCenter

            ' Set text alignment
            MyBase.TextAlign = Drawing.ContentAlignment.BottomCenter

            ' Set image
            If (Not Me.Enabled) AndAlso (Me.DisabledPicture IsNot Nothing) Then
                ' Disabled image
                MyBase.Image = Me.DisabledPicture
            ElseIf Me.Value AndAlso (Me.DownPicture IsNot Nothing) Then
                ' Pressed image
                MyBase.Image = Me.DownPicture
            Else
                ' Default image
                MyBase.Image = Me.Picture
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base call runs first so Enabled already holds its new value, and the refresh then swaps
    ''' DisabledPicture in or out.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)

        SetControlImage()
    End Sub

    ''' <summary>
    ''' Starts at the shared default color, which leaves SetMaskColor inactive until a different
    ''' color is assigned.
    ''' </summary>
    Private m_MaskColor As Drawing.Color = Transparent_Color

    <Category("Appearance")>
    <Localizable(True)>
    Public Property MaskColor As Drawing.Color
        Get
            Return m_MaskColor
        End Get
        Set(ByVal value As Drawing.Color)
            ' Set Property
            m_MaskColor = value

            ' Set Mask Color
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Follows the designer's ShouldSerialize naming convention, so MaskColor is written out only
    ''' when it differs from the shared default.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    ''' <summary>
    ''' Defaults to False, and while it is False SetMaskColor changes nothing.
    ''' </summary>
    Private m_UseMaskColor As Boolean

    <DefaultValue(False)>
    <Localizable(True)>
    <Category("Appearance")>
    Public Property UseMaskColor As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            m_UseMaskColor = value

            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Runs only from the MaskColor and UseMaskColor setters. It acts only when UseMaskColor is
    ''' True, MaskColor differs from the default and a BackgroundImage exists. It copies the
    ''' BackgroundImage into a new Bitmap, makes the MaskColor pixels transparent and assigns the
    ''' copy as the BackgroundImage.
    ''' </summary>
    Private Sub SetMaskColor()
        If Me.UseMaskColor Then
            If Not Me.MaskColor.Equals(Transparent_Color) Then
                Dim BT As Drawing.Bitmap
                If MyBase.BackgroundImage IsNot Nothing Then
                    Dim oldImage As Drawing.Image = MyBase.BackgroundImage
                    BT = New Drawing.Bitmap(MyBase.BackgroundImage)
                    BT.MakeTransparent(Me.MaskColor)
                    MyBase.BackgroundImage = BT
                    ' Disposes the previous image only when it is the bitmap this method created
                    ' earlier. An image assigned from elsewhere is left to its owner.
                    If m_MaskedBitmap IsNot Nothing AndAlso oldImage Is m_MaskedBitmap Then m_MaskedBitmap.Dispose()
                    m_MaskedBitmap = BT
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Holds the last bitmap created by SetMaskColor, so that the next masking pass can dispose it
    ''' once it has been replaced.
    ''' </summary>
    Private m_MaskedBitmap As Drawing.Bitmap

    ''' <summary>
    ''' The getter returns Text unchanged, while the setter passes the value through
    ''' VB6Utils.SetCaption before storing it as Text.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Caption As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = VB6Utils.SetCaption(value)
        End Set
    End Property

    ''' <summary>
    ''' Reads True only for RightToLeft.Yes, so an inherited setting reads False. Assigning False
    ''' stores No, not Inherit.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = Functions.IIF(Of Windows.Forms.RightToLeft)(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    ''' <summary>
    ''' Position and size are exposed in legacy units through VB6Utils conversions. The position
    ''' properties pass False as the flag after the value, and Width and Height pass True.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument. Each omitted value is read back through the
    ''' shadowed properties in legacy units, and all four values are converted and applied in one
    ''' SetBounds call. For example, Move(120) changes only the left edge.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single,
                       Optional ByVal top As Single = Single.MinValue,
                       Optional ByVal width As Single = Single.MinValue,
                       Optional ByVal height As Single = Single.MinValue)
        ' Restore user data
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' Move control
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' A position of 0 brings the control to the front, and any other value sends it to the back.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' A Font cannot be changed in place, so a new Font is built from the new name with the current
    ''' size and style. Assigning the current name skips building a new one.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            If value <> Me.FontName Then
                MyBase.Font = New Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as FontName: a new Font is built with the current name and style, and
    ''' only when the size actually changes.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> Me.FontSize Then
                MyBase.Font = New Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The style getters read flags from the base Font. The setters delegate to
    ''' VB6Utils.SetVB6FontStyle with the single flag to turn on or off.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' MousePointer and MouseIcon together determine the cursor. Each setter passes its new value
    ''' along with the other field's current value to VB6Utils.SetMouseCursor, and stores the new
    ''' value only after that call.
    ''' </summary>
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
    Private m_MouseIcon As Drawing.Bitmap

    <Browsable(False)>
    <DefaultValue(GetType(MousePointerConstants), "0")>
    Public Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property


    <Browsable(False)>
    <DefaultValue(GetType(Drawing.Bitmap), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property MouseIcon As Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Drawing.Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Event Click As VB6EventHandler

    ''' <summary>
    ''' Set only while ResetValue runs. While it is set, OnCheckedChanged neither refreshes the
    ''' image nor raises Click.
    ''' </summary>
    Private IgnoreClickEvents As Boolean

    ''' <summary>
    ''' The base call runs first so CheckedChanged subscribers are notified even when Click is
    ''' suppressed. Click is raised only for the button that becomes checked, so a sibling that the
    ''' radio group unchecks raises nothing.
    ''' </summary>
    Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
        MyBase.OnCheckedChanged(e)

        If IgnoreClickEvents Then Return
        Me.SetControlImage()

        If Me.Checked Then VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    ''' <summary>
    ''' Assigning the opposite value first guarantees that the final assignment changes state and so
    ''' fires CheckedChanged. For example, ResetValue(True) sets Checked to False and then to True
    ''' while Click is suppressed. Unlike the Value setter, this path does not run EnsureTabStop.
    ''' </summary>
    Public Sub ResetValue(Optional ByVal newValue As Boolean = False)
        IgnoreClickEvents = True
        MyBase.Checked = Not newValue
        MyBase.Checked = newValue
        IgnoreClickEvents = False
    End Sub

    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' Each mouse and double-click override runs the base handler first, so framework subscribers
    ''' are notified before the legacy event is dispatched by name.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' The legacy event name is passed as a string together with the framework arguments to
        ' VB6Utils.DispatchMouseEvent.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Reading Handle makes Windows Forms create the window if it does not exist yet, so this
    ''' getter can force handle creation.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    Public Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)

        ' Only the key code is forwarded to KeyDown and KeyUp, while KeyPress receives the whole
        ' argument object.
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e.KeyCode)
    End Sub

    Public Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)

        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e.KeyCode)
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)

        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Shadows Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)

        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Public Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)

        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    Public Event Validate As VB6CancelEventHandler
    ''' <summary>
    ''' The base Validating handlers run first, and the same CancelEventArgs then goes to
    ''' VB6Utils.DispatchValidate, so either side can set Cancel.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)

        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Stored only. It is read by ShowWhatsThis and OnHelpRequested, together with the
    ''' application's help file.
    ''' </summary>
    Private m_HelpContextID As Integer

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The base HelpRequested processing runs only when VB6Utils.ShowHelp returns False, so
    ''' framework subscribers see the request only when the legacy help path did not handle it.
    ''' </summary>
    Overrides Protected Sub OnHelpRequested(ByVal e As Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Any value other than vbOLEDropNone turns AllowDrop on, and the drag overrides below only
    ''' receive events while AllowDrop is on.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = OLEDropConstants.vbOLEDropNone

    <Category("Behavior")>
    <DefaultValue(GetType(OLEDropConstants), "0")>
    <Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' Set Property
            m_OLEDropMode = value

            ' Set AllowDrop
            MyBase.AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Shadows Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    ''' <summary>
    ''' Entering and hovering are both sent to the same dispatcher and told apart only by the
    ''' drag-over state constant.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)

        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)

        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' The framework supplies no drag data on leave, so arguments are built with no data, zero key
    ''' state and zero coordinates, and with All for both the allowed and the current effect.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)

        Dim DE As New Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, DE, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)

        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' The getter always returns Nothing. Assigning Nothing is accepted silently, so code that
    ''' clears the icon still runs, and any other value goes to VB6Errors.UnsupportedMember.
    ''' </summary>
    <Browsable(False),
     VB6Annotation(WarningID:=VB6WarningID.DragIcon),
     Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DragIcon As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Always reads as vbManual. Assigning vbManual is accepted, and any other mode goes to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <Browsable(False),
     VB6Annotation(WarningID:=VB6WarningID.DragMode),
     Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DragMode As VBRUN.DragModeConstants
        Get
            Return DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any call, with or without an action, goes straight to VB6Errors.UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Drag), Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragDrop), Obsolete("DragDrop event isn't supported.")>
    Public Event DragDrop As VB6DragDropEventHandler

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragOver), Obsolete("DragOver event isn't supported.")>
    Public Event DragOver As VB6DragOverEventHandler
End Class
