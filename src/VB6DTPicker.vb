' Makes the WinForms DateTimePicker behave like the VB6 MSComCtl2 date picker, so code written for
' that control can still use it. The date-part properties (Day, Month, Year, Week, Hour, Minute,
' Second) read from the base control's Value and set a date by building a new one with the other
' parts taken from the current Value. Format maps between the VB6 and WinForms enumerations.
' Position and size convert between pixels and VB6 units through VB6Utils. Each native event
' override calls the base first and then forwards to VB6EventDispatcher or VB6Utils, and the bound
' data source is notified when focus leaves the control.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library.Events

''' <summary>
''' A class cannot have an event and a property with the same name, so the VB6 Format event is
''' mapped to FormatEvent6 here. Value is named as the default member, which matches the Value
''' property that accepts and returns Object.
''' </summary>
<VB6Object("MSComCtl2.DTPicker", DefaultMember:="Value", TranslateEvents:="Format=FormatEvent6", _
    IgnoreMembers:="Appearance|BorderStyle|CurrentDate|Negotiate")> _
    <DefaultEvent("CallbackKeyDown")> _
Public Class VB6DTPicker
    Inherits DateTimePicker
    Implements IVB6Control, IVB6BoundControl

    ''' <summary>
    ''' Short date is set explicitly at construction so the Format the VB6 side sees starts as
    ''' dtpShortDate, whatever the base control's own initial format is.
    ''' </summary>
    Public Sub New()
        Format = MSComCtl2.FormatConstant.dtpShortDate
    End Sub

    ' special properties
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CalendarBackColor() As System.Drawing.Color
        Get
            ' Only renames the base calendar month background under its VB6 name, and likewise for
            ' CheckBox and UpDown below; they are hidden from the designer because the base
            ' properties already hold the state.
            Return MyBase.CalendarMonthBackground
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.CalendarMonthBackground = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property CheckBox() As Boolean
        Get
            Return MyBase.ShowCheckBox
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ShowCheckBox = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property UpDown() As Boolean
        Get
            Return MyBase.ShowUpDown
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ShowUpDown = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Day() As Short
        Get
            ' Each part getter narrows the base Date component to Short, which is the VB6 Integer
            ' type; every component fits because a day, month, year or time part is far below
            ' 32767.
            Return CShort(MyBase.Value.Day)
        End Get
        Set(ByVal Value As Short)
            ' The new day is checked against the current month and year before the date is built,
            ' so VB6Errors reports it instead of the Date constructor. For example, in February
            ' 2024 DaysInMonth returns 29, so Day = 30 goes to InvalidPropertyValue, while Day =
            ' 29 gives 29 Feb 2024 with the same time.
            Dim dt As Date
            With MyBase.Value
                Dim Month As Integer = .Month, Year As Integer = .Year
                If Value <= 0 OrElse Value _
                        > DateTime.DaysInMonth(Year, Month) Then VB6Errors.InvalidPropertyValue(Nothing)
                ' Building from year to second keeps the clock time but sets milliseconds to zero,
                ' because this Date constructor has no millisecond argument. The other part
                ' setters below do the same.
                dt = New Date(Year, Month, Value, .Hour, MyBase.Value.Minute, MyBase.Value.Second)
            End With
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Month() As Short
        Get
            Return CShort(MyBase.Value.Month)
        End Get
        Set(ByVal Value As Short)
            ' The month is not checked here, so the Date constructor rejects an invalid result
            ' with an ArgumentOutOfRangeException. For example, setting Month = 2 while the day is
            ' 31 gives 31 February, which the constructor refuses.
            Dim dt As Date
            With MyBase.Value
                dt = New Date(.Year, Value, MyBase.Value.Day, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
            End With
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Year() As Short
        Get
            Return CShort(MyBase.Value.Year)
        End Get
        Set(ByVal Value As Short)
            ' Day and month are kept from the current value. Changing the year of 29 February to a
            ' non-leap year therefore makes the Date constructor throw, because that day does not
            ' exist in that year.
            Dim dt As New Date(Value, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Week() As Short
        Get
            ' The week is counted in plain blocks of seven days from 1 January, not by calendar
            ' weeks. DayOfYear 1 to 7 gives week 1. DayOfYear 8 gives 8/7 ≈ 1.14, which rounds up
            ' to week 2. DayOfYear 366 gives 366/7 ≈ 52.3, which rounds up to 53.
            Return CShort(Math.Ceiling(MyBase.Value.DayOfYear / 7))
        End Get
        Set(ByVal Value As Short)
            ' 53 is the highest result the getter can return, so that is the upper limit allowed
            ' here.
            If Value <= 0 OrElse Value > 53 Then VB6Errors.InvalidPropertyValue(Nothing)
            ' Only the year, month and day of the date from GetDateFromWeekNumber are used. The
            ' next line adds the control's current hour, minute and second to that date.
            Dim d As Date = Functions.GetDateFromWeekNumber(Value)

            Dim dt As New Date(d.Year, d.Month, d.Day, MyBase.Value.Hour, MyBase.Value.Minute, MyBase.Value.Second)
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DayOfWeek() As Short
        Get
            ' .NET numbers days from Sunday = 0 to Saturday = 6. Adding 1 gives VB6 numbering, so
            ' Sunday = 1 and Saturday = 7.
            Return CShort(MyBase.Value.DayOfWeek + 1)
        End Get
    End Property

    <Category("Behavior"), DefaultValue(1)> _
    <VB6BinaryProperty(VB6BinaryFormat.RequiresDump, -1, -1)> _
    Public Shadows Property Format() As MSComCtl2.FormatConstant
        Get
            ' Any base format that is not one of the three named ones is reported as dtpCustom, so
            ' the getter always returns one of the four VB6 constants.
            Select Case MyBase.Format
                Case Windows.Forms.DateTimePickerFormat.Custom
                    Return MSComCtl2.FormatConstant.dtpCustom
                Case Windows.Forms.DateTimePickerFormat.Long
                    Return MSComCtl2.FormatConstant.dtpLongDate
                Case Windows.Forms.DateTimePickerFormat.Short
                    Return MSComCtl2.FormatConstant.dtpShortDate
                Case Windows.Forms.DateTimePickerFormat.Time
                    Return MSComCtl2.FormatConstant.dtpTime
                Case Else
                    Return MSComCtl2.FormatConstant.dtpCustom
            End Select
        End Get
        Set(ByVal Value As MSComCtl2.FormatConstant)
            ' A value that is not one of the four handled constants matches no Case, so the base
            ' Format stays as it was and no error is raised.
            Select Case Value
                Case MSComCtl2.FormatConstant.dtpCustom
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Custom
                Case MSComCtl2.FormatConstant.dtpLongDate
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Long
                Case MSComCtl2.FormatConstant.dtpShortDate
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Short
                Case MSComCtl2.FormatConstant.dtpTime
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Time
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Hour() As Short
        Get
            Return CShort(MyBase.Value.Hour)
        End Get
        Set(ByVal Value As Short)
            ' Hour, Minute and Second each rebuild the whole date from the current value and
            ' replace only their own part. Out-of-range input, such as Hour = 24 or Minute = 60,
            ' is left to the Date constructor to reject.
            Dim dt As New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                Value, MyBase.Value.Minute, MyBase.Value.Second)
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Minute() As Short
        Get
            Return CShort(MyBase.Value.Minute)
        End Get
        Set(ByVal Value As Short)
            Dim dt As New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, Value, MyBase.Value.Second)
            MyBase.Value = dt
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Second() As Short
        Get
            Return CShort(MyBase.Value.Second)
        End Get
        Set(ByVal Value As Short)
            Dim dt As New Date(MyBase.Value.Year, MyBase.Value.Month, MyBase.Value.Day, _
                MyBase.Value.Hour, MyBase.Value.Minute, Value)
            MyBase.Value = dt
        End Set
    End Property

    <Category("Misc")> _
    Public Shadows Property Value() As Object
        Get
            ' When the check box is shown and unchecked, the control has no date in VB6 terms, so
            ' Nothing is returned instead of the stale base date. In every other case the boxed
            ' Date is returned.
            If CheckBox AndAlso Not Checked Then Return Nothing
            Return MyBase.Value
        End Get
        Set(ByVal Value As Object)
            ' Input is converted with CDate6 so that strings, numbers and Date values can all be
            ' assigned the way VB6 allowed, before the typed base Value is set.
            MyBase.Value = VB6Methods.CDate6(Value)
        End Set
    End Property

    Public Event DropDown As VB6EventHandler
    ''' <summary>
    ''' Every event override in this class calls the base method first, so standard .NET handlers
    ''' run before the VB6-style event that is raised by name through VB6EventDispatcher.
    ''' </summary>
    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

    Private m_MousePointer As MSComCtl2.MousePointerConstants = MSComCtl2.MousePointerConstants.cc2Default
    <Browsable(False), DefaultValue(GetType(MSComCtl2.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSComCtl2.MousePointerConstants)
            ' The cursor is updated before the field is stored. The current icon is passed along
            ' so a custom pointer can use it. MouseIcon below does the reverse, passing the stored
            ' pointer, so the cursor is always built from both values.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Drawing.Bitmap
    <Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Bitmap), Nothing)> _
    Public Property MouseIcon() As Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Drawing.Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Event Click As VB6EventHandler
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
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Mouse events go through VB6Utils rather than being raised directly, because the VB6
        ' handlers expect button, shift and coordinate arguments taken from the MouseEventArgs.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' CallbackKeyDown is declared only so VB6 code that handles it still compiles. The Obsolete
    ''' and annotation attributes flag it, and the same applies to FormatEvent6 and FormatSize.
    ''' </summary>
    <Obsolete("The CallbackKeyDown event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_CallbackKeyDown)> _
    Public Event CallbackKeyDown As VB6CallbackKeyDownEventHandler

    <Obsolete("The FormatCallback event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_Format)> _
    Public Event FormatEvent6 As VB6DTPickerFormatEventHandler

    <Obsolete("The FormatSize event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DTPicker_FormatSize)> _
    Public Event FormatSize As VB6FormatSizeEventHandler

    Public Event Change As VB6EventHandler
    ''' <summary>
    ''' ValueChanged from the base control is raised as the VB6 Change event, so it fires for
    ''' changes made in the user interface as well as changes made in code, including through the
    ''' part setters above.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        MyBase.OnValueChanged(e)
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    Public Event CloseUp As VB6EventHandler
    Protected Overrides Sub OnCloseUp(ByVal e As EventArgs)
        MyBase.OnCloseUp(e)
        VB6EventDispatcher.Raise(Me, "CloseUp")
    End Sub

    ' IVB6Control
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText() As String
        Get
            ' The tooltip text is not stored in this control; it is read and written through
            ' VB6Utils.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Name is redeclared only so it can implement IVB6Component.Name, and it passes straight
    ''' through to the base property.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' Index, Container and Parent are worked out by VB6Utils from the control's current
            ' state rather than stored in fields.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' IVB6BoundControl
    <Browsable(False), Obsolete("The DataBindings property isn't supported and always returns Nothing."), _
        VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always returns Nothing, as the Obsolete text states, so callers must check for
            ' Nothing before using DataBindings.
            Return Nothing ' not supported
        End Get
    End Property

    ''' <summary>
    ''' DataChanged is only a flag that outside code sets and reads; nothing in this class changes
    ''' it.
    ''' </summary>
    Private m_DataChanged As Boolean = False
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    Private m_DataField As String = ""
    <Category("Data"), DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            ' Null input is normalized by FixNullString before it is stored, and
            ' VB6Utils.SetDataField is called after the field is set so it sees the new name.
            m_DataField = Functions.FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    Private m_DataFormat As VB6StdDataFormat
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The format object is created the first time it is read, so the getter never returns
            ' Nothing unless Nothing was assigned to it, and then only until the next read.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat
            End If
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    Private m_DataMember As String = ""
    <Category("Data"), DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = Functions.FixNullString(value)
            ' DataMember and DataSource both call SetRealDataSource with the real data source
            ' field and the current DataSource and DataMember pair. Changing either one updates
            ' the link using the other's current value.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing
    <Category("Data"), DefaultValue(GetType(Object), Nothing), _
    TypeConverter(GetType(DataSourceConverter)), _
    Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataFormatValues As String = ""
    <Browsable(False), DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' The stored text is whatever SetDataFormatValues returns for the input, not
            ' necessarily the input itself.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    ' internal property
    Private m_RealDataSource As IVB6DataSource = Nothing
    ''' <summary>
    ''' Private and reached only through IVB6BoundControl, so the helpers that resolve the binding
    ''' can store the resolved source here without exposing it as a public property.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' When the check box is hidden, Nothing is sent to the data source. When it is shown,
            ' Value itself returns Nothing while it is unchecked, so a date is sent only when the
            ' box is shown and checked.
            If CheckBox Then
                Return Value
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            ' Nothing from the data source hides the check box. Any other value shows the check
            ' box and sets the displayed text from the value converted to Date.
            If Value Is Nothing Then
                CheckBox = False
            Else
                CheckBox = True
                Me.Text = VB6Utils.ValueToBoundProperty(Of Date)(Value).ToString
            End If
        End Set
    End Property

    ' notify data source about a change
    Private Sub BoundPropertyChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' The data source is updated only when focus leaves the control, not on every change.
        ' Nothing is sent until a real data source has been resolved.
        If Not RealDataSource Is Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

    ' graphic members which must be correctly scaled
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' The False flag marks Left and Top as positions and True marks Width and Height as
            ' sizes when VB6Utils converts between pixels and the container's VB6 units.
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

    Public Shadows Sub Move( _
        ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an argument that was left out. Each missing value is filled from
        ' the current VB6-unit property, and then all four are converted to pixels, so the control
        ' changes bounds in one SetBounds call. For example, Move(120) keeps the current top,
        ' width and height and moves only the left edge.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Zero brings the control to the front and any other value sends it to the back, as VB6
        ' ZOrder did.
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

    ' keyboard events
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Only the key code is forwarded, and the VB6 handler receives it through
        ' VB6Utils.DispatchKeyEvent.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Sub SetFocus()
        Focus()
    End Sub

    ' focus events
    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd() As Integer
        Get
            ' Gives the native window handle as the 32-bit Integer that VB6 code expects for hWnd.
            Return Me.Handle.ToInt32
        End Get
    End Property

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Object), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so VB6 code that goes through .Object still reaches the
            ' same members.
            Return Me
        End Get
    End Property

    ' validation
    Public Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The CancelEventArgs is passed to the VB6 Validate dispatch after the base has run, so a
        ' VB6 handler can still cancel and keep focus in the control.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ' help support
    Private m_HelpContextID As Integer
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    Public Sub ShowWhatsThis()
        ' Both IDs and the application help file are passed to VB6Utils, which decides which topic
        ' to show.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' Base help handling runs only when VB6Utils.ShowHelp returns False, so a VB6 help topic
        ' that is shown replaces the standard WinForms help request.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ' OLE DragDrop
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any drop mode other than vbOLEDropNone turns on AllowDrop, so the drag events below
            ' fire only after a VB6 drop mode has been set.
            AllowDrop = Not (value = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter, over and leave are all sent as the single VB6 OLEDragOver event, told apart by
        ' the state constant passed as the last argument.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' The base leave event carries no drag data, so a placeholder DragEventArgs with no data
        ' object, zero coordinates and all effects is built to fit the shared OLEDragOver
        ' dispatcher.
        Dim args As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ' drag and drop
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragIcon), _
        Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DragIcon() As System.Drawing.Image
        Get
            ' Always reports no drag icon. Assigning Nothing is accepted silently, and any other
            ' image is passed to VB6Errors.UnsupportedMember.
            Return Nothing ' we don't support that
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. " & _
                    "Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.DragMode), _
        Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get
            ' Always reports vbManual. Assigning vbManual is accepted, and any other mode is
            ' passed to VB6Errors.UnsupportedMember.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. " & _
                    "Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."), _
        VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        ' we don't support the DragDrop model
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' The classic VB6 DragDrop and DragOver events hide the base events of the same names. They
    ''' are kept only so existing handlers compile, separate from the OLE drag events above.
    ''' </summary>
    <Obsolete("DragDrop event isn't supported."), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler
    <Obsolete("DragOver event isn't supported."), Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
