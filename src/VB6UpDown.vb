' Implements a spin-button control with two overlapping split containers: one holds up and down
' picture boxes, the other left and right ones, and the Orientation setter shows only one of them.
' Pressing a picture box starts tmrIncrement, which steps Value through IncrementValue or
' DecrementValue for as long as the left button stays down over it. Min, Max and Increment are
' normalized by SetRealValues into the m_Real fields that the Value setter and the step routines
' use for range checks. When SyncBuddy is True, Value is read from and written to a property of a
' named buddy control, found by reflection in EnsurePropertiesAreSet. That method runs from
' EndInit and from the Alignment and buddy setters, and it does nothing in design mode or while
' the control has no form.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports DorteTia.VB6Library.Events
Imports VBRUN

<VB6Object("MSComCtl2.UpDown", DefaultMember:="Value", IgnoreMembers:="Appearance|BorderStyle|BuddyDispid|BuddyProperty|Negotiate|Orig.+")> _
<DefaultEvent("Change")> _
Partial Public Class VB6UpDown
    Implements IVB6Control, ISupportInitialize

    ''' <summary>
    ''' Buddy control resolved by name in EnsurePropertiesAreSet. It is reset to Nothing on every
    ''' call, and while it is Nothing, Value neither reads from nor writes to a buddy.
    ''' </summary>
    Private BuddyCtrl As Control
    ''' <summary>
    ''' Reflected property of BuddyCtrl that Value reads and writes when SyncBuddy is True. It stays
    ''' Nothing if neither the named property nor a default property could be resolved.
    ''' </summary>
    Private BuddyProp As PropertyInfo
    ''' <summary>
    ''' Auto-repeat intervals in milliseconds for tmrIncrement. The first tick comes 10 ms after the
    ''' press, the next 300 ms later, and every following tick 150 ms apart.
    ''' </summary>
    Const FIRSTDELAY As Integer = 10
    Const SECONDDELAY As Integer = 300
    Const THIRDDELAY As Integer = 150

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        splitHorizontal.Dock = DockStyle.Fill
        ' Both containers fill the whole control and overlap, so the Orientation setter only has
        ' to toggle their visibility.
        splitVertical.Dock = DockStyle.Fill

    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Runs once the designer has assigned all properties, so the buddy lookup sees the final
    ''' BuddyControl, BuddyProperty and Alignment values together.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        EnsurePropertiesAreSet()
    End Sub

    ''' <summary>
    ''' A control not yet placed on a form counts as initializing. This suppresses the buddy lookup
    ''' and the Value range check until the control is sited.
    ''' </summary>
    Protected Function ObjectIsInitializing() As Boolean
        Return FindForm() Is Nothing
    End Function

#Region " Exposed Members "

#Region " IVB6Component "

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index comes from VB6Utils and is never stored, so it always reflects the
            ' control's current position.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region

#Region " IVB6Control "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' Assigning a container moves the control through VB6Utils. EnsurePropertiesAreSet
            ' relies on this setter to reparent the control next to its buddy.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#End Region

#Region " Win32 members (ProgID=MSComCtl2.UpDown)"

    ' Alignment
    Private m_Alignment As MSComCtl2.AlignmentConstants = MSComCtl2.AlignmentConstants.cc2AlignmentRight
    <Category("Appearance"), Localizable(True), DefaultValue(GetType(MSComCtl2.AlignmentConstants), "1")> _
    Property Alignment() As MSComCtl2.AlignmentConstants
        Get
            Return m_Alignment
        End Get
        Set(ByVal value As MSComCtl2.AlignmentConstants)
            If m_Alignment <> value Then
                m_Alignment = value
                ' Changing the side re-runs the buddy layout so that the control moves to the
                ' other edge of the buddy.
                EnsurePropertiesAreSet()
            End If
        End Set
    End Property

    ' BuddyControl
    <DefaultValue(""), Category("Behavior")> _
    Property BuddyControl() As String
        Get
            Return m_BuddyControl
        End Get
        Set(ByVal value As String)
            ' In VB an unassigned string and "" compare as equal, so assigning "" to a never-set
            ' BuddyControl does not trigger a new lookup.
            If m_BuddyControl <> value Then
                m_BuddyControl = value
                EnsurePropertiesAreSet()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until assigned, and Nothing is the only value that
    ''' makes EnsurePropertiesAreSet skip the lookup.
    ''' </summary>
    Private m_BuddyControl As String

    ' BuddyProperty
    <DefaultValue(""), Category("Behavior")> _
    Property BuddyProperty() As String
        Get
            Return m_BuddyProperty
        End Get
        Set(ByVal value As String)
            If m_BuddyProperty <> value Then
                m_BuddyProperty = value
                EnsurePropertiesAreSet()
            End If
        End Set
    End Property
    Private m_BuddyProperty As String = ""

    Private Sub EnsurePropertiesAreSet()
        ' ensures all the property values are consistent
        If VB6Utils.IsDesignMode Or ObjectIsInitializing() Then Exit Sub

        ' reset BuddyCtrls
        BuddyCtrl = Nothing
        ' Clearing both references first means a failed lookup leaves the control unbuddied
        ' instead of keeping stale targets.
        BuddyProp = Nothing
        If BuddyControl Is Nothing Then Exit Sub

        ' Get a reference to the buddy control
        BuddyCtrl = Functions.GetControlByName(ParentForm, BuddyControl)
        ' Set ref to the BuddyProperty 
        ' (we assume that the default property if BuddyProperty isn't specified)
        Try
            If String.IsNullOrEmpty(BuddyProperty) Then
                ' With no explicit BuddyProperty, the buddy's default property is used. Any lookup
                ' exception is swallowed, which leaves BuddyProp as Nothing.
                BuddyProp = VB6Utils.GetDefaultPropertyInfo(BuddyCtrl)
            Else
                BuddyProp = BuddyCtrl.GetType().GetProperty(BuddyProperty)
            End If
        Catch ex As Exception
            ' handle the exception that would be raised if both
            ' BuddyProperty and the default property don't exist
        End Try

        ' Move this control to its appropriate container, 
        ' position and dimensions (partially implemented)
        Try
            ' Width is read through a Control-typed variable because Me.Width is shadowed to
            ' return converted units, while SetBounds and the buddy's edges are in pixels.
            Dim thisCtrl As Control = Me
            ' Adjust the position and dimensions
            Me.Container = BuddyCtrl.Parent
            If Me.Alignment = MSComCtl2.AlignmentConstants.cc2AlignmentRight Then
                ' Example: a buddy at Left 10 with Width 100 has Right 110. A 17-pixel-wide
                ' control is then placed at x 110 when right-aligned, or at x -7 when
                ' left-aligned, with the buddy's Top and Height in both cases. If BuddyCtrl is
                ' Nothing, reading its Parent throws, and the catch leaves the control where it
                ' was.
                Me.SetBounds(BuddyCtrl.Right, BuddyCtrl.Top, thisCtrl.Width, BuddyCtrl.Height)
            Else
                Me.SetBounds(BuddyCtrl.Left - thisCtrl.Width, BuddyCtrl.Top, thisCtrl.Width, BuddyCtrl.Height)
            End If
        Catch ex As Exception
            ' handle the exception that would be raised if BuddyCtrl is nothing
        End Try
    End Sub

    ' AutoBuddy
    <Obsolete("The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception."), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
     VB6Annotation(WarningID:=VB6WarningID.UpDown_AutoBuddy)> _
    Property AutoBuddy() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Assigning False is accepted silently, so code that only clears the flag keeps
            ' working.
            If value Then VB6Errors.UnsupportedMember(Me, "The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception.")
        End Set
    End Property

    ' SyncBuddy
    ' we do nothing except setting the value to ensure that default serialization works
    Private m_SyncBuddy As Boolean = False
    <DefaultValue(False), Category("Behavior")> _
    Property SyncBuddy() As Boolean
        Get
            Return m_SyncBuddy
        End Get
        Set(ByVal value As Boolean)
            m_SyncBuddy = value
        End Set
    End Property

    ' Wrap
    ' we do nothing except setting the value to ensure that default serialization works
    Private m_Wrap As Boolean = False
    <Localizable(True), Category("Behavior"), DefaultValue(False)> _
    Property Wrap() As Boolean
        Get
            Return m_Wrap
        End Get
        Set(ByVal value As Boolean)
            m_Wrap = value
        End Set
    End Property

#End Region

#Region " Dual implementation members (Win32 and .NET) "

    ' Min
    Private m_Min As Integer = 0
    ''' <summary>
    ''' The bounds in ascending order, kept by SetRealValues. They are what Value and the step
    ''' routines check against, whatever order Min and Max are in.
    ''' </summary>
    Private m_RealMin As Integer = 0
    <DefaultValue(0), Category("Behavior"), Localizable(True)> _
    Property Min() As Integer
        Get
            Return m_Min
        End Get
        Set(ByVal value As Integer)
            m_Min = value
            ' ensure that RealMin and RealMax are properly set
            SetRealValues()
        End Set
    End Property

    ' Max
    Private m_Max As Integer = FIRSTDELAY
    ''' <summary>
    ''' Max starts at 10, the same value as its DefaultValue attribute, so a fresh control ranges
    ''' from 0 to 10.
    ''' </summary>
    Private m_RealMax As Integer = FIRSTDELAY
    <DefaultValue(10), Category("Behavior"), Localizable(True)> _
    Property Max() As Integer
        Get
            Return m_Max
        End Get
        Set(ByVal value As Integer)
            m_Max = value
            ' ensure that RealMin and RealMax are properly set
            SetRealValues()
        End Set
    End Property

    ' Value
    Private m_Value As Integer = 0
    <DefaultValue(0), Category("Behavior"), Localizable(True)> _
    Property Value() As Integer
        Get
            ' With syncing active, every read pulls the buddy's current value. An empty string
            ' counts as 0, and a value that CInt cannot convert resets m_Value to 0.
            If Not VB6Utils.IsDesignMode AndAlso BuddyCtrl IsNot Nothing AndAlso BuddyProp IsNot Nothing AndAlso SyncBuddy Then
                ' if SyncBuddy is True, read the value from the buddy control
                Try
                    Dim newValue As Object = BuddyProp.GetValue(BuddyCtrl, Nothing)
                    ' empty strings are converted to zero
                    If "".Equals(newValue) Then newValue = "0"
                    m_Value = CInt(newValue)
                Catch ex As Exception
                    m_Value = 0
                End Try
            End If
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            ' The new value is stored before the checks, so during initialization it is kept
            ' unvalidated. Out-of-range values are reverted to the old value before the error is
            ' raised.
            Dim oldValue As Integer = m_Value
            m_Value = value
            If ObjectIsInitializing() Then Exit Property
            ' check the range
            If value < m_RealMin OrElse value > m_RealMax Then
                m_Value = oldValue
                VB6Errors.InvalidPropertyValue(Nothing)
                Exit Property
            End If
            ' exit now if IDE is in Design mode
            If VB6Utils.IsDesignMode Then Exit Property
            ' The value is converted to the buddy property's own type, for example to "7" for a
            ' Text property. Failures in the conversion or the assignment are ignored, so Change
            ' is still raised.
            If BuddyCtrl IsNot Nothing AndAlso BuddyProp IsNot Nothing AndAlso SyncBuddy Then
                Try
                    Dim newValue As Object = Convert.ChangeType(value, BuddyProp.PropertyType)
                    BuddyProp.SetValue(BuddyCtrl, newValue, Nothing)
                Catch
                End Try
            End If
            ' oldValue comes from the field and not from the getter, so Change fires only when the
            ' stored value actually differs.
            If oldValue <> value Then VB6EventDispatcher.Raise(Me, "Change")
        End Set
    End Property

    ' Increment
    Private m_Increment As Integer = 1
    ''' <summary>
    ''' Carries the direction of stepping: it is positive when Min is at most Max and negated when
    ''' Min is greater than Max.
    ''' </summary>
    Private m_RealIncrement As Integer = 1
    <DefaultValue(1), Category("Behavior"), Localizable(True)> _
    Property Increment() As Integer
        Get
            Return m_Increment
        End Get
        Set(ByVal value As Integer)
            ' Negative and zero increments are rejected; the direction comes only from the Min and
            ' Max order.
            If value <= 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            Else
                m_Increment = value
                ' ensure that RealMin and RealMax are properly set
                SetRealValues()
            End If
        End Set
    End Property

    ' Orientation
    Private m_Orientation As MSComCtl2.OrientationConstants = MSComCtl2.OrientationConstants.cc2OrientationVertical
    <DefaultValue(GetType(MSComCtl2.OrientationConstants), "0"), Category("Appearance"), Localizable(True)> _
    Property Orientation() As MSComCtl2.OrientationConstants
        Get
            Return m_Orientation
        End Get
        Set(ByVal value As MSComCtl2.OrientationConstants)
            ' Only the visibility of the two containers changes; Value and the buddy are
            ' untouched.
            m_Orientation = value
            ' we internally use two SplitContainers, show only the appopriate UpDown control
            If value = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
                splitHorizontal.Visible = True
                splitVertical.Visible = False
            Else
                splitHorizontal.Visible = False
                splitVertical.Visible = True
            End If
        End Set
    End Property

    ' whenever the Min, Max or Increment properties change, we recalculate
    ' suitable values for RealMin, RealMax and RealIncrement
    Private Sub SetRealValues()
        ' Example: Min 10, Max 0 and Increment 2 give m_RealIncrement -2, m_RealMin 0 and
        ' m_RealMax 10, so the up button moves the value toward 0.
        If Me.Min > Me.Max Then
            m_RealIncrement = -Me.Increment
            m_RealMin = Me.Max
            m_RealMax = Me.Min
        Else
            m_RealIncrement = Me.Increment
            m_RealMin = Me.Min
            m_RealMax = Me.Max
        End If
    End Sub

#Region " Unexposed (officially) members "

    ''' <summary>
    ''' With Wrap on, reaching Max jumps to Min. Otherwise the step is clamped to the real bounds or
    ''' snapped to a multiple of Increment. Example with Min 0, Max 10 and Increment 3: 9 becomes 12
    ''' and is clamped to 10, while 4 becomes 7, which snaps down to 6. With Min 10 and Max 0, 8
    ''' becomes 5, which snaps up to 6.
    ''' </summary>
    Private Sub IncrementValue()
        ' increment value
        If Me.Wrap AndAlso Me.Value = Me.Max Then
            ' handle the wrap case
            Me.Value = Me.Min
        Else
            ' increment value and ensure Value is inside of ranges
            Dim newValue As Integer = Me.Value + m_RealIncrement
            If m_RealIncrement > 0 AndAlso newValue > m_RealMax Then
                newValue = m_RealMax
            ElseIf m_RealIncrement < 0 AndAlso newValue < m_RealMin Then
                newValue = m_RealMin
            ElseIf newValue Mod Me.Increment <> 0 Then
                ' realign if not multiple of increment
                Dim delta As Integer = newValue Mod Me.Increment
                newValue = Functions.IIF((m_RealIncrement > 0), newValue - delta, newValue + Me.Increment - delta)
            End If
            Me.Value = newValue
        End If
    End Sub

    ''' <summary>
    ''' Mirrors IncrementValue in the opposite direction. Example with Min 0, Max 10 and Increment
    ''' 3: 1 becomes -2 and is clamped to 0, and 5 becomes 2, which snaps up to 3. With Wrap on,
    ''' reaching Min jumps to Max.
    ''' </summary>
    Private Sub DecrementValue()
        ' decrement value
        If Me.Wrap AndAlso Me.Value = Me.Min Then
            Me.Value = Me.Max
        Else
            ' decrement value and ensure Value is inside of ranges
            Dim newValue As Integer = Me.Value - m_RealIncrement
            If m_RealIncrement > 0 AndAlso newValue < m_RealMin Then
                newValue = m_RealMin
            ElseIf m_RealIncrement < 0 AndAlso newValue > m_RealMax Then
                newValue = m_RealMax
            ElseIf newValue Mod Me.Increment <> 0 Then
                ' realign if not multiple of increment
                Dim delta As Integer = newValue Mod Me.Increment
                newValue = Functions.IIF((m_RealIncrement > 0), newValue + Me.Increment - delta, newValue - delta)
            End If
            Me.Value = newValue
        End If
    End Sub

#End Region

#End Region

#Region " Tooltips "

    <Category("Misc"), DefaultValue(""), Localizable(True)> _
    Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            ' The tooltip is applied to every picture box as well, because they cover the
            ' control's surface and would otherwise show nothing on hover.
            VB6Utils.SetTooltip(Me, Value)
            VB6Utils.SetTooltip(picDown, Value)
            VB6Utils.SetTooltip(picUp, Value)
            VB6Utils.SetTooltip(picLeft, Value)
            VB6Utils.SetTooltip(picRight, Value)
        End Set
    End Property

#End Region

#Region " Events "

    ' Change
    ' LostFocus
    ' Event Click
    ' Event ContextMenu
    ' Event DoubleClick
    ' KeyDown, KeyPress, KeyUp
    ' Event MouseEnter
    ' Event MouseLeave
    ' Event Paint
    ' Validate (transformed into Validating)
    ' Validating support (HelpRequest, HelpRequested)

    Event Change As VB6EventHandler

#Region " Win32 events (ProgID=MSComCtl2.UpDown) "

    Event UpClick As VB6EventHandler

    ''' <summary>
    ''' Clicks only raise the VB6 events; the value changes come from the timer started in
    ''' MouseDown.
    ''' </summary>
    Private Sub picUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picUp.Click, picRight.Click
        VB6EventDispatcher.Raise(Me, "UpClick")
    End Sub

    Event DownClick As VB6EventHandler

    Private Sub picDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picDown.Click, picLeft.Click
        VB6EventDispatcher.Raise(Me, "DownClick")
    End Sub

    Shadows Event MouseDown As VB6MouseEventHandler

    Dim m_PictureDown As PictureBox = Nothing
    Private Sub picUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseDown, picDown.MouseDown, picLeft.MouseDown, picRight.MouseDown
        ' Remembers which picture box is pressed and sinks its border. Up and right set
        ' incrementing, and down and left set decrementing. The timer then starts at the short
        ' first delay.
        m_PictureDown = CType(sender, PictureBox)
        Me.m_PictureDown.BorderStyle = BorderStyle.Fixed3D
        Me.m_IsIncrementing = (sender Is picUp OrElse sender Is picRight)
        tmrIncrement.Interval = 10
        tmrIncrement.Enabled = True
        DispatchMouseEvent(sender, e, "MouseDown")
    End Sub

    Shadows Event MouseMove As VB6MouseEventHandler

    Private Sub picUp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseMove, picDown.MouseMove, picLeft.MouseMove, picRight.MouseMove
        DispatchMouseEvent(sender, e, "MouseMove")
    End Sub

    Shadows Event MouseUp As VB6MouseEventHandler

    Private Sub picUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseUp, picDown.MouseUp, picLeft.MouseUp, picRight.MouseUp
        DispatchMouseEvent(sender, e, "MouseUp")
    End Sub

    Sub DispatchMouseEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, ByVal eventName As String)
        ' The WinForms button flags Left, Right and Middle (&H100000, &H200000, &H400000) divide
        ' down to VB6's 1, 2 and 4. The Shift, Control and Alt key flags likewise become 1, 2 and
        ' 4.
        Dim button As Short = CShort(CInt(e.Button) \ &H100000)
        Dim shift As Short = CShort(CInt(Control.ModifierKeys) \ &H10000)
        Dim thisCtrl As Control = CType(sender, Control)
        ' Adds the offset of the picture box's parent panel to the mouse position before
        ' converting it, so the coordinates are relative to this control and not to the panel.
        Dim x As Single = VB6Utils.FromPixelX(Me, e.X + thisCtrl.Parent.Left, False)
        Dim y As Single = VB6Utils.FromPixelY(Me, e.Y + thisCtrl.Parent.Top, False, False)
        VB6Utils.DispatchEvent(Me, eventName, button, shift, x, y)
    End Sub

    Dim m_IsIncrementing As Boolean = False
    Private Sub tmrIncrement_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrIncrement.Tick
        ' While the button is held, each tick steps the value only if the cursor is still inside
        ' the pressed picture box. Dragging off flattens the border and pauses stepping without
        ' stopping the timer.
        If APIWrappers.GetMouseLeftKeyState() Then
            Dim relPosition As Point
            ' GetMouseLeftKeyState returns True if left button is down
            ' Need to make sure mouse is still over correct button
            relPosition = m_PictureDown.PointToClient(Cursor.Position)
            If relPosition.X < 0 OrElse relPosition.X > m_PictureDown.Width OrElse relPosition.Y < 0 OrElse relPosition.Y > m_PictureDown.Height Then
                ' mouse is not over the button
                If m_PictureDown.BorderStyle <> BorderStyle.FixedSingle Then
                    m_PictureDown.BorderStyle = BorderStyle.FixedSingle
                End If
            Else
                If m_PictureDown.BorderStyle <> BorderStyle.Fixed3D Then
                    m_PictureDown.BorderStyle = BorderStyle.Fixed3D
                End If
                If m_IsIncrementing Then
                    IncrementValue()
                Else
                    decrementValue()
                End If
            End If

            ' adjust the delay time
            If tmrIncrement.Interval = FIRSTDELAY Then
                tmrIncrement.Interval = SECONDDELAY
            ElseIf tmrIncrement.Interval = SECONDDELAY Then
                tmrIncrement.Interval = THIRDDELAY
            End If
        Else
            ' Releasing the button anywhere stops the repeat and restores the pressed picture
            ' box's flat border.
            tmrIncrement.Enabled = False
            m_PictureDown.BorderStyle = BorderStyle.FixedSingle
            m_PictureDown = Nothing
        End If
    End Sub


#End Region

#End Region

#Region " Geometry "

    ' Automation geometry

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' The shadowed geometry properties convert between pixels and VB6Utils units. The
            ' boolean argument distinguishes sizes from positions.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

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
    ''' Single.MinValue marks an omitted argument, which is replaced by the current value read
    ''' through the shadowed properties. All four values are then converted to pixels together for
    ''' one SetBounds call.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' 0 means bring to front; any other value sends to back
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

#End Region

#Region " Focus "

    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    ' GotFocus
    Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' The VB6 event is raised after the base call, so handlers attached to the standard .NET
        ' event run first.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ' LostFocus
    Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

#Region " Handles "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property hWnd() As Integer
        Get
            Return MyBase.Handle.ToInt32
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."), _
     VB6Annotation(WarningID:=VB6WarningID.Object)> _
    ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, because there is no separate wrapped object.
            Return CType(Me, Object)
        End Get
    End Property

#End Region

#Region " Validate (transformed into Validating) "

    Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The VB6 Validate dispatch receives the same CancelEventArgs, so a handler there can
        ' cancel focus leaving the control.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region " Validating support "

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Sub ShowWhatsThis()
        ' Uses the application-wide help file with this control's two help IDs.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' don't call the base method if we process the event or .NET will pop up a messagebox
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

#End Region

#Region " OLE drag & drop "

    Event OLEStartDrag As VB6OLEStartDragEventHandler

    Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Event OLEDragOver As VB6OLEDragOverEventHandler

    Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Event OLEDragDrop As VB6OLEDragDropEventHandler

    Event OLESetData As VB6OLESetDataEventHandler

    <DefaultValue(GetType(OLEDropConstants), "0"), Category("Behavior"), Localizable(True)> _
    Property OLEDropMode() As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            m_OLEDropMode = Value
            ' Any drop mode other than vbOLEDropNone enables AllowDrop, so the drag overrides
            ' below receive events.
            Me.AllowDrop = (Value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

    Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        ' process the original event
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        ' process the original event
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        ' process the original event
        MyBase.OnDragLeave(e)
        ' DragLeave provides no drag data, so a DragEventArgs with no data, zero keys and zero
        ' coordinates is built to reuse the same DragOver dispatch with vbLeave.
        Dim dea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, dea, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' process the original event
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region " Manual drag & drop "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."), _
     VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    Property DragIcon() As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), _
     VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    Property DragMode() As DragModeConstants
        Get
            Return DragModeConstants.vbManual
        End Get
        Set(ByVal value As DragModeConstants)
            ' Only vbManual is accepted, and it matches what the getter always returns.
            If value <> DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."), _
     VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("DragDrop event isn't supported."), _
     VB6Annotation(WarningID:=VB6WarningID.DragDrop), _
     Browsable(False)> _
    Shadows Event DragDrop As VB6DragDropEventHandler

    <Obsolete("DragOver event isn't supported."), _
     VB6Annotation(WarningID:=VB6WarningID.DragOver), _
     Browsable(False)> _
    Shadows Event DragOver As VB6DragOverEventHandler

#End Region

End Class
