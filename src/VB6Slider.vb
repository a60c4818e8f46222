Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' Implements the Slider control.
''' </summary>
<VB6Object("MSComctlLib.Slider", DefaultMember:="Value", IgnoreMembers:="Appearance|Negotiate"), DefaultEvent("Click")> _
Public Class VB6Slider
    Inherits TrackBar
    Implements IVB6Control

#Region "Enhanced properties"

    ''' <summary>
    ''' Determines whether <see cref="Minimum"/> is actually greater than <see cref="Maximum"/>. 
    ''' </summary>
    ''' <remarks>
    ''' <see cref="TrackBar"/> doesn't accept <see cref="Minimum"/>&gt;<see cref="Maximum"/>.
    ''' The VB6 Slider, instead, accepts reverse ranges and inverts the minimum and the maximum.
    ''' We want the Minimum and Maximum of TrackBar to always be in the correct order. To do this,
    ''' we set the two properties in the correct and not in the order specified.
    ''' </remarks>
    Private MinMaxInverted As Boolean = False

    ''' <summary>
    ''' Gets or sets the name of the control.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the index of the control in its control array. Read-only.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the container of the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the form that contains the control. Read-only.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Raised when the value of the slider changes.
    ''' </summary>
    Public Event Change As VB6EventHandler

    Private Sub Slider_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ValueChanged
        ' Raised from the ValueChanged event, which Mono's TrackBar raises without calling
        ' OnValueChanged. Change also fires for changes made in code, including the clamping in
        ' SetMinMax, and not only for user scrolling.
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Raised when the user changes the value of the slider by scrolling.
    ''' </summary>
    Public Shadows Event Scroll As VB6EventHandler

    Protected Overrides Sub OnScroll(ByVal e As System.EventArgs)
        MyBase.OnScroll(e)
        ' The base Scroll event is raised before the VB6 Scroll.
        VB6EventDispatcher.Raise(Me, "Scroll")
    End Sub

    ''' <summary>
    ''' Not supported; always returns Nothing.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    <Browsable(False)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Not supported; always returns 1-FixedSingle. A Set operation which assigns a value
    ''' other then 1-FixedSingle throws an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")> _
    Public Shadows Property BorderStyle() As Integer
        Get
            Return 1
        End Get
        Set(ByVal value As Integer)
            ' The one supported value is accepted silently, so converted code that assigns the
            ' default keeps running. The other unsupported setters below follow the same
            ' pattern with their own default.
            If value <> 1 Then
                VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always " & _
                    "returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal position of the slider. Read/Write Single.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the slider’s vertical position. Read/Write Single.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the slider’s width. Read/Write Single.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the slider’s height. Read/Write Single.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves the control to a new location. 
    ''' </summary>
    ''' <param name="left">Sets the left edge of the control.</param>
    ''' <param name="top">Sets the top edge of the control. Optional.</param>
    ''' <param name="width">Sets a new width for the control. Optional.</param>
    ''' <param name="height">Sets a new height for the control. Optional.</param>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
       Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        'Handle optional parameters
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument, so that exact value cannot be passed on
        ' purpose. Omitted values are read back through the shadowed properties in the
        ' caller's units and converted to pixels again below.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' SetBounds applies position and size in one call. Position arguments pass False and
        ' size arguments pass True as the third conversion argument, the same as the Left/Top
        ' and Width/Height properties, so keep them paired when editing.
        SetBounds(VB6Utils.ToPixelX(Me, left, False), _
            VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), _
            VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Moves the slider control to the back or front of the z-order within its container.
    ''' </summary>
    ''' <param name="position">Determines the relative position. If 0, the control is moved to the front; 
    ''' otherwise, sent to the back. Optional.</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then
            ' Zero brings the control to the front; every other value, negative ones included,
            ' sends it to the back.
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the type of mouse pointer displayed over the control.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSComctlLib.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSComctlLib.MousePointerConstants)
            ' The cursor is built from the new pointer and the stored icon before the field
            ' changes. If SetMouseCursor throws, the stored pointer keeps its old value.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

    ''' <summary>
    ''' Gets or sets the custom mouse icon.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    <Browsable(False)> _
    <DefaultValue(GetType(Bitmap), Nothing)> _
    Public Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            ' This mirrors MousePointer: the new icon is combined with the stored pointer, so
            ' either property can be set first.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Bitmap
#End Region

#Region "Replacement properties"

    ''' <summary>
    ''' Gets the minimum position of the slider or sets both the minimum and maximum 
    ''' position of the slider. Read/write Integer.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Min() As Integer
        Get
            ' When the range is reversed, the base Maximum holds the caller's Min. CShort
            ' limits the result to -32768..32767, so a bound outside that range raises
            ' OverflowException here even though the base properties accept any Integer.
            Return CShort(Functions.IIF(Not MinMaxInverted, MyBase.Minimum, MyBase.Maximum))
        End Get
        Set(ByVal value As Integer)
            ' The current logical Max is read before SetMinMax changes the inversion flag, so
            ' setting Min alone keeps the other bound. Setting Min above Max reverses the
            ' range instead of failing. Example: Min 0, Max 10, then Min = 20 gives base range
            ' 10..20 with the flag set, and Min then reads 20.
            SetMinMax(value, Max)
        End Set
    End Property

    ''' <summary>
    ''' Gets the maximum position of the slider or sets both the maximum and minimum 
    ''' position of the slider. Read/write Integer.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Shadows Property Max() As Integer
        Get
            Return CShort(Functions.IIF(Not MinMaxInverted, MyBase.Maximum, MyBase.Minimum))
        End Get
        Set(ByVal value As Integer)
            ' As with Min, setting Max below Min reverses the range instead of raising an
            ' error.
            SetMinMax(Min, value)
        End Set
    End Property

    ''' <summary>
    ''' Sets minimum or maximum fields; this methods deal with inverted values.
    ''' This method preserves inverted minimum and maximum values.
    ''' </summary>
    ''' <param name="min">Minimum value to assign.</param>
    ''' <param name="max">Maximum value to assign.</param>
    Private Sub SetMinMax(ByVal min As Integer, ByVal max As Integer)
        ' The value is read through the shadowed Value property, so it is the logical position
        ' under the old inversion flag. It is written back at the end under the new flag,
        ' which keeps the logical position rather than the raw TrackBar position. Example: Min
        ' 0, Max 10, Value 3, then Max = -5. The base range becomes -5..0, 3 is clamped to 0,
        ' and the stored base value is -5 + (0 - 0) = -5, which reads back as 0.
        Dim v As Integer = Me.Value

        ' Equal bounds count as not inverted.
        MinMaxInverted = max < min

        'If the inverted flag is set, then swap minimum and maximum
        If MinMaxInverted Then
            Dim tmp As Integer = min
            min = max
            max = tmp
        End If

        'This is the default order
        MyBase.Minimum = min
        ' After the swap, min is never above max. Whatever TrackBar does to its other bound
        ' while Minimum is assigned, this assignment leaves the base range exactly min..max.
        MyBase.Maximum = max

        'Normalize the value
        If v < min Then
            ' The old position may lie outside the new range. It is clamped to the nearer
            ' bound here because the Value setter does no clamping of its own.
            v = min
        ElseIf v > max Then
            v = max
        End If
        ' Assigning through the shadowed setter applies the new inversion. If the base value
        ' changes, OnValueChanged raises Change, so changing Min or Max can fire Change.
        Me.Value = v
    End Sub

    ''' <summary>
    ''' Gets or sets the current position of the slider. Read/write Integer. Defaults to 0.
    ''' </summary>
    <DefaultValue(0)> _
    <Category("Behavior")> _
    Public Shadows Property Value() As Integer
        Get
            ' Vertical orientation toggles the mapping. A reversed range shown vertically uses
            ' the base value directly, while either condition alone mirrors it.
            Dim inverted As Boolean = MinMaxInverted
            If MyBase.Orientation = Windows.Forms.Orientation.Vertical Then
                inverted = Not inverted
            End If

            ' The mirror is Minimum + (Maximum - base), which maps the range onto itself end
            ' for end. Example: base range 0..10 with base value 2 reads as 8; base range
            ' 5..15 with base value 6 reads as 14. Switching Orientation leaves the base value
            ' in place, so the value read here becomes its mirror.
            Return CShort(Functions.IIF(Not inverted, MyBase.Value, MyBase.Minimum + (MyBase.Maximum - MyBase.Value)))
        End Get
        Set(ByVal value As Integer)
            Dim inverted As Boolean = MinMaxInverted
            If MyBase.Orientation = Windows.Forms.Orientation.Vertical Then
                inverted = Not inverted
            End If

            ' The mirror is its own inverse, so the getter returns what was set. There is no
            ' clamping: a value outside Min..Max reaches the TrackBar, which rejects it with
            ' ArgumentOutOfRangeException. A result outside the Short range raises
            ' OverflowException first.
            If inverted Then value = CShort(MyBase.Minimum + (MyBase.Maximum - value))
            MyBase.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the number of tick increments between the minimum and maximum positions of the slider. 
    ''' Read-only Integer. 
    ''' </summary>
    Public ReadOnly Property GetNumTicks() As Integer
        Get
            ' Integer division drops the remainder: Min 0, Max 10, TickFrequency 3 gives 3.
            ' The sign follows Max - Min, so a reversed range gives a negative count. A
            ' TickFrequency of zero would raise DivideByZeroException.
            Return (Max - Min) \ TickFrequency
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets whether the control is drawn horizontally or vertically.
    ''' </summary>
    ''' <remarks>Read/write Integer.</remarks>
    <DefaultValue(GetType(MSComctlLib.OrientationConstants), "0")> _
    <Category("Appearance")> _
    <Localizable(True)> _
    Public Shadows Property Orientation() As MSComctlLib.OrientationConstants
        Get
            Select Case MyBase.Orientation
                Case Windows.Forms.Orientation.Horizontal
                    Return MSComctlLib.OrientationConstants.ccOrientationHorizontal
                ' Any base orientation other than Horizontal is reported as vertical.
                Case Else  'Vertical
                    Return MSComctlLib.OrientationConstants.ccOrientationVertical
            End Select
        End Get
        Set(ByVal value As MSComctlLib.OrientationConstants)
            Select Case value
                Case MSComctlLib.OrientationConstants.ccOrientationHorizontal
                    MyBase.Orientation = System.Windows.Forms.Orientation.Horizontal
                Case MSComctlLib.OrientationConstants.ccOrientationVertical
                    MyBase.Orientation = System.Windows.Forms.Orientation.Vertical
                Case Else
                    ' Values other than the two constants go to InvalidPropertyValue, and the
                    ' orientation is not changed.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Set or get the tick style and location. Read/write Integer.
    ''' </summary>
    ''' <remarks>Accepts predefined constants in <see cref="MSComctlLib.TickStyleConstants"/>.</remarks>
    <Category("Appearance")> _
    <Localizable(True)> _
    <DefaultValue(GetType(MSComctlLib.TickStyleConstants), "0")> _
    Public Shadows Property TickStyle() As MSComctlLib.TickStyleConstants
        Get
            Select Case MyBase.TickStyle
                Case Windows.Forms.TickStyle.None
                    Return MSComctlLib.TickStyleConstants.sldNoTicks
                Case Windows.Forms.TickStyle.BottomRight
                    Return MSComctlLib.TickStyleConstants.sldBottomRight
                Case Windows.Forms.TickStyle.TopLeft
                    Return MSComctlLib.TickStyleConstants.sldTopLeft
                ' Any base style not matched above is reported as sldBoth.
                Case Else    'Windows.Forms.TickStyle.Both
                    Return MSComctlLib.TickStyleConstants.sldBoth
            End Select
        End Get
        Set(ByVal value As MSComctlLib.TickStyleConstants)
            Select Case value
                Case MSComctlLib.TickStyleConstants.sldNoTicks
                    MyBase.TickStyle = Windows.Forms.TickStyle.None
                Case MSComctlLib.TickStyleConstants.sldBottomRight
                    MyBase.TickStyle = Windows.Forms.TickStyle.BottomRight
                Case MSComctlLib.TickStyleConstants.sldTopLeft
                    MyBase.TickStyle = Windows.Forms.TickStyle.TopLeft
                Case MSComctlLib.TickStyleConstants.sldBoth
                    MyBase.TickStyle = Windows.Forms.TickStyle.Both
                Case Else
                    ' Unknown constants go to InvalidPropertyValue, and the tick style is not
                    ' changed.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' TrackBar doesn't support selection ranges, so always return False.
    ''' Attempts to set the SelectRange property throw an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelectRange)> _
    <Obsolete("The SelectRange property isn't supported. It always returns False. Assigning a True " & _
        "value to it throws an exception.")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelectRange() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("The SelectRange property isn't supported. It always returns " & _
                    "False. Assigning a True value to it throws an exception.", Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' TrackBar doesn't support selection ranges, so always returns 0.
    ''' Attempts to set the SelLength property throw an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelLength)> _
    <Obsolete("The SelLength property isn't supported. It always returns 0. Assigning a non-zero " & _
            "value to it throws an exception.")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember("The SelLength property isn't supported. It always returns " & _
                    "0. Assigning a non-zero value to it throws an exception.", Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' TrackBar doesn't support selection ranges, so always returns 0.
    ''' Attempts to set the SelStart property throw an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelStart)> _
    <Obsolete("The SelStart property isn't supported. It always returns 0. Assigning a non-zero " & _
            "value to it throws an exception.")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember("The SelStart property isn't supported. It always returns " & _
                    "0. Assigning a non-zero value to it throws an exception.", Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the label for the slider control. This replacement property always returns
    ''' an empty string; assigning a non-empty string to it throws an exception.
    ''' </summary>
    ''' <remarks>Applies to: MSComctlLib.Slider, read/write String.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_Text)> _
    <Obsolete("The Text property isn't suported. This replacement property always returns an empty " & _
        "string; assigning a non-empty string to it thows an exception.")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Text() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' Both Nothing and an empty string count as the default and are accepted.
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "The Text property isn't suported. " & _
                      "This replacement property always returns an empty string; assigning " & _
                      "a non-empty string to it thows an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the position of the label on the control. Applies to: MSComctlLib.Slider
    ''' </summary>
    ''' <remarks>Always returns 0-AboveLeft; assigning any other value throws an exception.
    ''' </remarks>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_TextPosition)> _
    <Obsolete("The TextPosition property isn't supported. It always returns 0-AboveLeft. Assigning " & _
        "a non-zero value to it throws an exception.")> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property TextPosition() As MSComctlLib.TextPositionConstants
        Get
            Return MSComctlLib.TextPositionConstants.sldAboveLeft
        End Get
        Set(ByVal value As MSComctlLib.TextPositionConstants)
            If value <> MSComctlLib.TextPositionConstants.sldAboveLeft Then
                VB6Errors.UnsupportedMember("The TextPosition property isn't supported. It always returns " & _
                    "0-AboveLeft. Assigning a non-zero value to it throws an exception.", Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the set of selected ranges on the control. Always throws an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_ClearSel)> _
    <Obsolete("The ClearSel method isn't supported. Invoking this method throws an exception.")> _
    Public Sub ClearSel()
        VB6Errors.UnsupportedMember("The ClearSel method isn't supported. " & _
            "Invoking this method throws an exception.", Nothing)
    End Sub

#End Region

#Region "Standard events"
    'Don't support: OLECompleteDrag, OLEDragDrop, OLEDragOver, OLEGiveFeedback, OLEStartDrag

    ''' <summary>
    ''' Raised when the user clicks a mouse button.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Only mouse clicks raise the VB6 Click, and the base MouseClick event is raised
        ' before it.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Raised when the user double-clicks the control.
    ''' </summary>
    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' Raised when a mouse button has been pressed.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' Raised when a mouse button has been released.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Raised when the pointer moves over the control.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Raised when the user presses a key.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    ''' <summary>
    ''' Raised when the user releases a key.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    ''' <summary>
    ''' Raised when the user presses and releases a character key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Sets the focus to the Slider control.
    ''' </summary>
    Public Shadows Sub SetFocus()
        ' The Boolean result of Focus is discarded, so a control that cannot take focus stays
        ' unfocused without an error.
        Focus()
    End Sub

    ''' <summary>
    ''' Raised when the control receives the input focus.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Raised when the control loses the input focus.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Gets the window handle (HWnd) of the control as an Integer value. Read-only.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the window if it does not exist yet. In a 64-bit process,
            ' ToInt32 raises OverflowException when the handle does not fit in 32 bits.
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    ''' <summary>
    ''' Sets or retrieves the ToolTip text that appears when the mouse hovers over the control.
    ''' This property is simulated using <see cref="System.Windows.Forms.ToolTip"/> provider component. 
    ''' </summary>
    ''' <remarks>Applies to: MSComctlLib.Slider, read/write String.</remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets the instance of the control. Read-only.
    ''' </summary>
    ''' <remarks>Always returns 'Me'.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <Obsolete("The Object property isn't supported. This replament property returns a reference to " & _
        "the control itself.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so late-bound code that goes through Object reaches
            ' these same members.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Raised while validation is in progress.
    ''' </summary>
    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs goes to the base Validating handlers first and then to
        ' Validate, so either side can set Cancel.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Gets or sets the Help context ID associated with the control. Read/write Integer. Defaults to zero.
    ''' </summary>
    <Localizable(True)> _
    <DefaultValue(0), Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Dim m_HelpContextID As Integer

    ''' <summary>
    ''' Returns or sets the What's This help ID for the control. Read/write Integer. Defaults to 0.
    ''' </summary>
    <Localizable(True)> _
    <DefaultValue(0), Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Dim m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Displays the What's This help topic associated with the control. 
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Raised whenever the user requests help for this control.
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when ShowHelp
        ' reports that nothing was shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID) Then _
            MyBase.OnHelpRequested(e)
    End Sub

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Not supported; never raised.
    ''' </summary>
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Determines whether the Slider control can act as an OLE drop target.
    ''' This property defaults to 0 -- vbOLEDropNone. Read/write Integer.
    ''' </summary>
    <Localizable(True)> _
    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    Public Shadows Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, which lets the drag
            ' overrides below receive events. The mode itself is kept separately for the
            ' getter.
            MyBase.AllowDrop = Not value = VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    ''' <summary>
    ''' Starts at vbOLEDropNone, matching the AllowDrop default of False.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ''' <summary>
    ''' Manually starts an OLE drag/drop operation.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no data, keys or position, so empty arguments are built in order
        ' to reuse the DragOver dispatcher with vbLeave. Handlers receive no data object and
        ' zero coordinates.
        Dim args As New Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, _
            DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "Unsupported members"
    'DragIcon, DragMode, Drag, DragDrop, DragOver

    ''' <summary>
    ''' Not supported; this replacement property always returns Nothing. Assigning
    ''' a non-nothing image to this property throws an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DragIcon() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. " & _
                    "Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not supported; this replacement property always returns 0-Manual. Assigning
    ''' a value other than 0-Manual throws an exception.
    ''' </summary>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. " & _
                    "Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not supported; always throws an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' Not supported; this event is never raised.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    <Obsolete("DragDrop event isn't supported.")> _
    <Browsable(False)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ''' <summary>
    ''' Not supported; this event is never raised.
    ''' </summary>
    <Obsolete("DragOver event isn't supported.")> _
    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region
End Class
