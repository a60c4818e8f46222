' A horizontal scroll bar built on the WinForms HScrollBar that presents VB6-style Short Min, Max,
' Value and LargeChange, VB6 events and VB6 coordinate units. Min and Max may be given in either
' order: SetMinMax stores them ascending in the base control and sets MinMaxInverted, and the
' Value property mirrors the position through that flag. Base value changes become Change events,
' while thumb dragging becomes Scroll events; the isScrolling flag keeps the two apart. Mouse,
' key, focus and validation overrides call the base handler first and then pass the event to
' shared dispatch helpers by name. The drag members are unsupported: they throw when used with
' anything but their neutral value.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

''' <summary>
''' DefaultEvent makes Change the event a designer picks first for this control.
''' </summary>
<DefaultEvent("Change"), VB6Object("VB.HScrollBar", DefaultMember:="Value")>
Public Class VB6HScrollBar : Inherits HScrollBar
	Implements IVB6Control

	Public Sub New()
		MyBase.New
		' The base LargeChange is held at 1 to match the default of IgnoreLargeChange, which is
		' True; with LargeChange 1 the WinForms scroll bar can reach Maximum, since its top
		' reachable value is Maximum - LargeChange + 1.
		MyBase.LargeChange = 1
        ' This goes through SetMinMax, keeping the current Min, so the base range and
        ' MinMaxInverted stay consistent from the start.
        Max = 32767
	End Sub

#Region "VB6 Properties and Methods"

#Region "Name"
    Public Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property
#End Region

#Region "Index"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return GetControlIndex(Me)
        End Get
    End Property
#End Region
#Region "Container, Parent and ZOrder"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Assigning a container moves the control through ChangeContainer rather than setting
            ' a stored field.
            ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return GetControlParent(Me)
        End Get
    End Property

#End Region

#Region "Min and Max"

    ''' <summary>
    ''' True when the VB6 Max is below the VB6 Min; the base Minimum and Maximum are always stored
    ''' ascending, and this flag records that the caller's order was reversed.
    ''' </summary>
    Private MinMaxInverted As Boolean = False

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Min As Short
        Get
            ' With the flag set, Min reads back the base Maximum, so Min=100 and Max=0 still read
            ' back as 100 and 0 after being stored as 0..100.
            Return CShort(Functions.IIF(Not MinMaxInverted, Minimum, Maximum))
        End Get
        Set(value As Short)
            ' Each setter passes the other bound's current VB6 value, so changing one bound never
            ' reorders the other.
            SetMinMax(value, Max)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Max As Short
        Get
            Return CShort(Functions.IIF(Not MinMaxInverted, Maximum, Minimum))
        End Get
        Set(value As Short)
            SetMinMax(Min, value)
        End Set
    End Property

    Private Sub SetMinMax(newMin As Short, newMax As Short)
        ' The value is read through the VB6 Value property before MinMaxInverted changes, so it is
        ' still in the caller's terms under the old mapping.
        Dim currValue As Short = Me.Value
        MinMaxInverted = newMax < newMin
        If MinMaxInverted Then
            Dim temp As Short = newMin
            newMin = newMax
            newMax = temp
        End If
        ' The range is applied in ascending order; only the flag remembers the original direction.
        Me.Minimum = newMin
        Me.Maximum = newMax
        ' The old value is clamped into the new range so that the assignment below stays inside
        ' it.
        If currValue < newMin Then
            currValue = newMin
        ElseIf currValue > newMax Then
            currValue = newMax
        End If
        ' Writing through Value re-applies the mirror under the new flag. Example: Min 0, Max 100,
        ' Value 30, then Max set to 0 gives the base range 0..100 and base value 0+(100-30)=70,
        ' which still reads back as 30.
        Me.Value = currValue
    End Sub

#End Region

#Region "Value"
    <Localizable(True), Category("Behavior"), DefaultValue(0s)>
    Public Overloads Property Value As Short
        Get
            ' When inverted, the base position is mirrored in the range: with base range 10..50
            ' and base value 20, Value reads 10+(50-20)=40.
            Return CShort(Functions.IIF(Not MinMaxInverted, MyBase.Value, Minimum + (Maximum - MyBase.Value)))
        End Get
        Set(newValue As Short)
            ' The same mirror formula undoes itself, so a value written and then read back is
            ' unchanged.
            If MinMaxInverted Then newValue = CShort(Minimum + (Maximum - newValue))
            MyBase.Value = newValue
        End Set
    End Property
#End Region

#Region "LargeChange and IgnoreLargeChange"
    ''' <summary>
    ''' Holds the VB6 LargeChange even while the base control is kept at 1, so it can be restored
    ''' when IgnoreLargeChange is turned off.
    ''' </summary>
    Private m_LargeChange As Short = 1

    <Category("Behavior"), DefaultValue(1s)>
    Public Overloads Property LargeChange As Short
        Get
            Return m_LargeChange
        End Get
        Set(value As Short)
            m_LargeChange = value
            ' The stored value only reaches the base control while IgnoreLargeChange is False.
            If Not IgnoreLargeChange Then MyBase.LargeChange = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, matching the base LargeChange of 1 set in the constructor.
    ''' </summary>
    Private m_IgnoreLargeChange As Boolean = True

    <DefaultValue(True)>
    Public Property IgnoreLargeChange As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(value As Boolean)
            ' Only a real change touches the base control; assigning the same value twice does
            ' nothing.
            If m_IgnoreLargeChange <> value Then
                m_IgnoreLargeChange = value
                ' Turning the flag on forces the base to 1; turning it off restores the stored
                ' LargeChange.
                MyBase.LargeChange = Functions.IIF(value, 1, m_LargeChange)
            End If
        End Set
    End Property

#End Region

#Region "Change event"
    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' Set only during a thumb drag, so that the value changes caused by dragging raise Scroll
    ''' instead of Change.
    ''' </summary>
    Private isScrolling As Boolean

    ''' <summary>
    ''' Every base value change reaches here, including changes made by Value, SetMinMax and
    ''' OnScroll.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        MyBase.OnValueChanged(e)

        If isScrolling Then Exit Sub
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#End Region

#Region "Scroll event"
    Public Event Scroll As VB6EventHandler

    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)

        ' Dragging the thumb raises Scroll; the value that an arrow, the track or the thumb's
        ' release sets afterwards raises Change.
        If e.Type = ScrollEventType.ThumbTrack Then
            ' The base value follows the thumb at once, so Value inside a Scroll handler reports
            ' the drag position; the ValueChanged this causes is suppressed by isScrolling.
            isScrolling = True
            MyBase.Value = e.NewValue
            VB6EventDispatcher.Raise(Me, "Scroll")
            ' Cleared right after the Scroll event so that later value changes raise Change again.
            isScrolling = False
        ElseIf e.Type = ScrollEventType.ThumbPosition AndAlso MyBase.Value = e.NewValue Then
            ' Released where dragging left it, the value doesn't change again.
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub
#End Region

#Region "Dimensions"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single
        Get
            Return FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            ' The base control stores pixels; the VB6-unit value is converted by the shared
            ' helpers, and the Boolean arguments choose the kind of conversion.
            MyBase.Left = ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single
        Get
            Return FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single
        Get
            Return FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single
        Get
            Return FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, which then keeps the current value; Move(120)
    ''' changes only the left edge.
    ''' </summary>
    Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four bounds go to SetBounds in one call, so the control moves and resizes in a
        ' single step.
        MyBase.SetBounds(ToPixelX(Me, left, False), ToPixelY(Me, top, False, False), ToPixelX(Me, width, True), ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Position 0 brings the control to the front; any other value sends it to the back.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional position As Integer = 0)
        If position = 0 Then
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

#End Region

#Region "MousePointer and MouseIcon"

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <Browsable(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    Public Overloads Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            ' The new pointer is combined with the current icon, and the field is updated only
            ' after SetMouseCursor returns.
            SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Bitmap
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Browsable(False), DefaultValue(GetType(Bitmap), Nothing)>
    Public Overloads Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(value As Bitmap)
            ' The new icon is combined with the current pointer, mirroring the MousePointer
            ' setter.
            SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

#End Region

#Region "Mouse and keyboard events"

#Region "Click event"
    Public Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' VB6 events are raised by name through the shared dispatcher, always after the base
        ' handler has run.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

#End Region

#Region "DblClick event"
    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub
#End Region

#Region "MouseDown event"
    Public Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The WinForms mouse arguments go to DispatchMouseEvent, which raises the VB6 mouse event
        ' named here.
        DispatchMouseEvent(Me, e, "MouseDown")
    End Sub
#End Region

#Region "MouseUp event"
    Public Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, e, "MouseUp")
    End Sub
#End Region

#Region "MouseMove event"
    Public Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region

#Region "KeyDown event"
    Public Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Only the key code is passed on; the rest of the WinForms key arguments are not
        ' forwarded.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub
#End Region

#Region "KeyUp event"
    Public Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub
#End Region

#Region "KeyPress event"
    Public Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

#Region "GotFocus event"
    ''' <summary>
    ''' Shadows the base member and focuses through Control.Focus.
    ''' </summary>
    Public Shadows Sub SetFocus()
        Me.Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub
#End Region

#Region "LostFocus event"
    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

#End Region

#Region "hWnd"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' Reading Handle creates the window handle if the control does not have one yet.
            Return Me.Handle.ToInt32()
        End Get
    End Property
#End Region

#Region "Validate event"
    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed on, so a Validate handler can cancel validation after
        ' the base handler has run.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "RightToLeft"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Overloads Property RightToLeft As Boolean
        Get
            ' Only RightToLeft.Yes reads as True; Inherit and No both read as False.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(value As Boolean)
            MyBase.RightToLeft = Functions.IIF(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property
#End Region

#Region "HelpContextID and WhatsThisHelpID"
    ''' <summary>
    ''' Stored only; the help methods below read it together with WhatsThisHelpID.
    ''' </summary>
    Private m_HelpContextID As Integer
    <Category("Help"), Localizable(True), DefaultValue(0I)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <Category("Help"), Localizable(True), DefaultValue(0I)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Help is shown from the application's help file, using both help IDs and the control's
        ' window handle.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

#End Region

#Region "OnHelpRequested"
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when ShowHelp returns
        ' False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub
#End Region

#Region "Drag Methods, Events and Properties (all unsupported)"

#Region "DragIcon"

    'THIS PROPERTY ISN'T SUPPORTED; actually, Nothing can be assigned to it, while any other value cause an error.
    '								The property is declared here to handle the documentation and issue a warning at designtime
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    Public Property DragIcon As Image
        Get
            ' Always reads Nothing, as no drag icon is ever stored.
            Return Nothing
        End Get
        Set(value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property
#End Region

#Region "DragMode"

    'THIS PROPERTY ISN'T SUPPORTED; actually, 0 can be assigned to it, while any other value cause an error.
    '								The property is declared here to handle the documentation and issue a warning at designtime
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Property DragMode As VBRUN.DragModeConstants
        Get
            ' Always reads vbManual; the setter accepts only this value.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

#End Region

#Region "Drag method"

    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        ' The action argument is ignored; every call raises the unsupported-member error.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

#End Region

#Region "DragDrop and DragOver events"

    'DragDrop isn't supported
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    <Browsable(False), Obsolete("DragDrop event isn't supported.")>
    Public Event DragDrop As VB6DragDropEventHandler

    'DragOver isn't supported
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    <Browsable(False), Obsolete("DragOver event isn't supported.")>
    Public Event DragOver As VB6DragOverEventHandler


#End Region

#End Region

#End Region

End Class
