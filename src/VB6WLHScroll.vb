Imports VB = Microsoft.VisualBasic
Imports VB6 = DorteTia.VB6Library
Imports VBRUN = DorteTia.VB6Library.VBRUN
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' --------------------------------------------------------------------------------
''' <summary>
''' Instances of this class mimick the MSWLess.WLHScroll object.
''' </summary>
''' --------------------------------------------------------------------------------
<DefaultEvent("Change")> _
<VB6Object("MSWLEss.WLHScroll", DefaultMember:="Value")> _
Public Class VB6WLHScroll : Inherits HScrollBar : Implements IVB6Control

#Region "Control fields"

    ' True when Min is greater than Max
    Private MinMaxInverted As Boolean = False
    ' The LargeChange value; it's passed to the underlying .NET HScrollBar only when IgnoreLargeChange is False
    Private m_LargeChange As Short = 1
    ''' <summary>
    ''' When True the base scroll bar is not given LargeChange. The .NET bar only lets the user
    ''' reach Maximum - LargeChange + 1, so a large step there would shorten the reachable
    ''' range.
    ''' </summary>
    Private m_IgnoreLargeChange As Boolean = True
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault
    Private m_MouseIcon As System.Drawing.Bitmap
    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

#End Region

#Region "Control's initialization and terminations"

    Public Sub New()
        ' With IgnoreLargeChange True by default, the base step is 1, so Maximum stays reachable
        ' and a click on the track moves the box.
        MyBase.LargeChange = 1
        ' This goes through SetMinMax, so the inversion flag is computed and Value is clamped.
        ' With Min still 0 the range becomes 0 to 32767, the largest Max a Short can hold.
        Max = 32767
    End Sub

#End Region

#Region "Interface IVB6Component"

    ''' <summary>
    ''' Returns or sets the name of the control.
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
    ''' Returns the index of the control in a control array.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets the container of the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Identifies the parent of an object.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns a reference to the control itself.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."), VB6Annotation(WarningID:=VB6WarningID.[Object]), Browsable(False)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' The control itself stands in for the legacy extender object.
            Return Me
        End Get
    End Property

#End Region

#Region "Common control properties"

    ''' <summary>
    ''' Determines the distance between an object's internal left edge and the left edge of its container.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Determines the distance between the top of the object and the top of its container.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the width of the control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the height of the control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the type of mouse pointer displayed when over part of an object.
    ''' </summary>
    <DefaultValue(GetType(MSWLess.MousePointerConstants), "0"), Browsable(False)> _
    Public Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the stored icon before the field
            ' is updated. MouseIcon does the same with the stored pointer, so the cursor
            ' reflects both settings.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the custom mouse icon.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(System.Drawing.Bitmap), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As System.Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the text displayed when the mouse hovers over the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the help context ID of the control.
    ''' </summary>
    <DefaultValue(0), Localizable(True), Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the What's This help ID of the control.
    ''' </summary>
    <DefaultValue(0), Category("Help"), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

#End Region

#Region "Common control methods"

    ''' <summary>
    ''' Moves and resizes the control.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument. The current value is read in legacy
        ' units, so all four arguments are converted the same way below. Passing
        ' Single.MinValue explicitly gives the same result as omitting it.
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If
        ' A single SetBounds call moves and resizes at once, instead of four separate property
        ' assignments.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Places the control at the front or back of the z-order.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front; every other value sends it to the back.
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Moves the focus to the control.
    ''' </summary>
    Public Sub SetFocus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Displays the What's This help topic for the control.
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The DragDrop event isn't supported.
    ''' </summary>
    ''' <remarks>
    ''' In VB6 this event happens when the user drag an object over the control and releases 
    ''' the mouse button. This implementation doesn't support
    ''' Drag-and-Drop, therefore this event isn't raised anymore.
    ''' Instead, consider using the MouseUp event.
    ''' </remarks>
    <Obsolete("DragDrop event isn't supported."), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ''' <summary>
    ''' Returns or sets the icon to be displayed as the pointer in a drag-and-drop operation.
    ''' </summary>
    ''' <remarks>
    ''' In VB6 this property specifies the DragIcon picture for the drag-and-drop operation.
    ''' This implementation doesn't support
    ''' Drag-and-Drop, therefore this property isn't supported anymore.
    ''' It always returns Nothing, and an exception is thrown if set to a non-nothing value.
    ''' </remarks>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon), Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DragIcon() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Nothing is accepted silently, so legacy code that clears the icon keeps running.
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DragMode property isn't supported.
    ''' </summary>
    ''' <remarks>
    ''' In VB6 this property specifies whether the control's default drag-and-drop behavior is automatic or manual.
    ''' This implementation doesn't support
    ''' Drag-and-Drop, therefore this property isn't supported anymore.
    ''' It always returns vbManual, and an exception is thrown if set to any other value.
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.DragMode), Browsable(False)> _
    Public Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' vbManual, the only supported mode, is accepted silently.
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Drag method isn't supported.
    ''' </summary>
    ''' <remarks>
    ''' In VB6 this method begins, ends, or cancels a drag operation of any control except the Timer control.
    ''' This implementation doesn't support
    ''' Drag-and-Drop, therefore this method isn't supported anymore.
    ''' It always throws an exception when invoked.
    ''' </remarks>
    <VB6Annotation(WarningID:=VB6WarningID.Drag), Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

#End Region

#Region "Control's custom properties"

    ''' <summary>
    ''' Contains the minimum value for the scroll bar.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property Min() As Short
        Get
            ' When inverted the stored bounds are swapped, so Min is the base Maximum.
            ' Example: Min = 100 with Max = 0 stores Minimum 0 and Maximum 100, and Min reads
            ' back as 100.
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Minimum, Maximum))
        End Get
        Set(ByVal Value As Short)
            ' Passing the current Max lets Min be set past it. The pair then becomes inverted
            ' instead of being rejected.
            SetMinMax(Value, Max)
        End Set
    End Property

    ''' <summary>
    ''' Specifies the maximum value for the scroll bar.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property Max() As Short
        Get
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Maximum, Minimum))
        End Get
        Set(ByVal Value As Short)
            ' Same as Min: a Max below Min inverts the range rather than failing.
            SetMinMax(Min, Value)
        End Set
    End Property

    ''' <summary>
    ''' Applies a pair of bounds given in either order and keeps the logical Value. The old
    ''' Value is read before MinMaxInverted changes, so it is still in the caller's old units.
    ''' It is then clamped into the sorted range and written back through the Value setter,
    ''' which mirrors it for the new orientation. Example: Min 0, Max 100, Value 30, then Min =
    ''' 200. The stored range becomes 100 to 200, Value is clamped to 100, the base value is set
    ''' to 200, and Value reads back as 100.
    ''' </summary>
    Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
        ' save the old value
        Dim value As Short = Me.Value
        ' handle the MinMaxInverted
        MinMaxInverted = (max < min)
        ' The base scroll bar needs Minimum not above Maximum. An inverted pair is therefore
        ' stored swapped, and only this flag remembers the caller's order. Equal bounds count
        ' as not inverted.
        If MinMaxInverted Then
            Dim tempVariable As Short = min
            min = max
            max = tempVariable
        End If

        ' now assign the min/max values
        Minimum = min
        Maximum = max

        ' the new range could have invalidated the old value
        If value < min Then
            ' min and max are the swapped, sorted bounds here, so the same clamp serves both
            ' orientations.
            value = min
        ElseIf value > max Then
            value = max
        End If

        ' now assign the value again
        Me.Value = value
    End Sub

    ''' <summary>
    ''' Determines the current position of the scroll box
    ''' </summary>
    <DefaultValue(0S), Category("Behavior")> _
    Public Shadows Property Value() As Short
        Get
            ' In an inverted range the base position is mirrored around the stored bounds, so
            ' the scroll box sits at the left end when Value equals Min. Example: Min 10, Max
            ' 0 stores 0 to 10, and a base value of 2 reads as 0 + (10 - 2) = 8.
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, MyBase.Value, Me.Minimum + (Me.Maximum - MyBase.Value)))
        End Get
        Set(ByVal Value As Short)
            ' An in-range value mirrors to an in-range base value, so the CShort cannot
            ' overflow. Values outside the range are not clamped here.
            If MinMaxInverted Then
                Value = CShort(Me.Minimum + (Me.Maximum - Value))
            End If
            MyBase.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the amount that the value of the <see cref="HScrollBar"/> changes when the 
    ''' box moves a large distance, such as when the user presses the Page Up or Page Down key, 
    ''' or clicks in the <see cref="HScrollBar"/> track.
    ''' </summary>
    ''' <remarks>
    ''' The value is passed to the underlying .NET scroll bar only when 
    ''' <see cref="IgnoreLargeChange"/> is False.
    ''' </remarks>
    <DefaultValue(1S), Category("Behavior")> _
    Public Shadows Property LargeChange() As Short
        Get
            Return m_LargeChange
        End Get
        Set(ByVal value As Short)
            ' remember the value
            m_LargeChange = value
            ' don't repeat next assignment if IgnoreLargeChange is TRUE
            If IgnoreLargeChange = False Then
                ' m_LargeChange is kept in both cases, so switching IgnoreLargeChange off
                ' later applies the latest value.
                MyBase.LargeChange = value
            End If
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property IgnoreLargeChange() As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(ByVal value As Boolean)
            If m_IgnoreLargeChange <> value Then
                m_IgnoreLargeChange = value
                ' Turning the flag on resets the base step to 1, keeping Maximum reachable,
                ' and turning it off hands over the stored LargeChange. Assigning the current
                ' value again does nothing.
                MyBase.LargeChange = Functions.IIF(Of Integer)(value, 1, m_LargeChange)
            End If
        End Set
    End Property

#End Region

#Region "Control's custom events"

    ''' <summary>
    ''' Occurs when a new value is stored in the Value property.
    ''' </summary>
    Public Event Change As VB6EventHandler

    ''' <exclude/>
    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        MyBase.OnValueChanged(e)
        ' MyBase runs first, so .NET ValueChanged handlers see every change. Change is skipped
        ' only for the assignment made inside OnScroll.
        If isScrolling Then Exit Sub

        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Occurs when the scroll box is repositioned.
    ''' </summary>
    Public Shadows Event Scroll As VB6EventHandler

    Private isScrolling As Boolean
    ''' <exclude/>
    Protected Overrides Sub OnScroll(ByVal e As ScrollEventArgs)
        MyBase.OnScroll(e)
        ' Dragging the thumb raises Scroll; the value that an arrow, the track or the thumb's
        ' release sets afterwards raises Change.
        If e.Type = ScrollEventType.ThumbTrack Then
            ' The flag must be set before Value is assigned, otherwise that assignment would raise
            ' Change as well as Scroll.
            isScrolling = True

            'for the .NET HScrollBar, the Scroll event is raised before updating the Value property
            MyBase.Value = e.NewValue

            ' Scroll is raised after the assignment, so its handlers already read the new Value.
            VB6EventDispatcher.Raise(Me, "Scroll")
            isScrolling = False
        ElseIf e.Type = ScrollEventType.ThumbPosition AndAlso MyBase.Value = e.NewValue Then
            ' Released where dragging left it, the value doesn't change again.
            VB6EventDispatcher.Raise(Me, "Change")
        End If

    End Sub

#End Region

#Region "Common control events"

    ''' <summary>
    ''' Returns a reference to the <see cref="VB6DataBindings"/> collection for a control, 
    ''' which can be bound to a data source.
    ''' </summary>
    ''' <remarks>
    ''' In the real VB implementation of this object, this property contains the <see cref="VB6DataBindings"/>
    ''' object, describing which properties can be bound to a data source.
    ''' In this implementation data-binding isn't supported, therefore
    ''' this property always returns Nothing.
    ''' </remarks>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings), Obsolete("The DataBindings property isn't supported and always returns Nothing."), Browsable(False)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Occurs when the user clicks the control.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ''' <exclude/>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Occurs when the user double-clicks the control.
    ''' </summary>
    Public Event DblClick As VB6EventHandler

    ''' <exclude/>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses a mouse button.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a mouse button.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Occurs when the user moves the mouse.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses a key.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a key.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases a key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Occurs when the control receives the focus.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    ''' <exclude/>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Occurs when the control loses the focus.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    ''' <exclude/>
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Occurs before the focus moves to another control.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

    ''' <exclude/>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed on, so the legacy handler sees any Cancel already
        ' set by .NET Validating handlers.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <exclude/>
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when ShowHelp
        ' returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "Common control wrapper properties"

#End Region

#Region "Common control wrapper methods"

#End Region

#Region "Common control wrapper events"

#End Region

#Region "Control wrapper properties without any counterpart in .NET"

#End Region

#Region "Control wrapper methods without any counterpart in .NET"

#End Region

#Region "Control wrapper events without any counterpart in .NET"

    ''' <summary>
    ''' The DragOver event isn't supported.
    ''' </summary>
    ''' <remarks>
    ''' In VB6 this event occurs when a drag-and-drop operation is in progress.
    ''' This implementation doesn't support
    ''' Drag-and-Drop, therefore this event isn't raised anymore.
    ''' Instead, consider using the MouseUp event.
    ''' </remarks>
    <Browsable(False), Obsolete("DragOver event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

End Class
