' Wraps a horizontal and a vertical WinForms scroll bar in one control that behaves like the VB6
' FlatScrollBar. Range, position and step sizes are written to both bars so they stay in step, and
' Orientation decides which bar is visible and whose events count. A Min greater than Max is
' stored swapped, and a flag makes Value read and write mirrored positions. Scroll and Change
' reach VB6 code through VB6EventDispatcher, while the remaining members convert VB6 units via
' VB6Utils or reject unsupported settings through VB6Errors.
#Region "Imports Statements"

Imports System.ComponentModel
Imports stdole

Imports DorteTia.VB6Library.Events

#End Region

<DefaultEvent("Change"), VB6Object("MSComCtl2.FlatScrollBar", DefaultMember:="Value", IgnoreMembers:="Appearance|BorderStyle|Negotiate|Orientation|Orig.+")> _
Partial Public Class VB6FlatScrollBar: Implements IVB6Control

#Region "Properties"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Call Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.VScrollBar.Dock = DockStyle.Fill
        ' Both bars fill the control, so whichever one is visible covers its whole surface.
        Me.HScrollBar.Dock = DockStyle.Fill

        ' With IgnoreLargeChange at its default True, this only stores 1 in the field and leaves
        ' the bars alone.
        Me.LargeChange = 1
        ' Goes through SetMinMax with the current Min, so both bars get Maximum 32767 and the
        ' current Value is clamped into the new range.
        Me.Max = 32767
        ' The Orientation setter hides both bars and then shows the horizontal one.
        Me.Orientation = MSComCtl2.OrientationConstants.cc2OrientationHorizontal

    End Sub

    <Obsolete("The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception."), VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Appearance), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As MSComCtl2.FlatScrollBarAppearanceConstants
        Get
            Return MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D
        End Get
        Set(ByVal Value As MSComCtl2.FlatScrollBarAppearanceConstants)
            ' Assigning the one supported value is accepted silently, so code that sets the
            ' default still runs.
            If Value <> MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D Then VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception.")
        End Set
    End Property

    <Obsolete("The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception."), VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Arrows), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Arrows() As MSComCtl2.ArrowsConstants
        Get
            Return MSComCtl2.ArrowsConstants.cc2Both
        End Get
        Set(ByVal Value As MSComCtl2.ArrowsConstants)
            If Value <> MSComCtl2.ArrowsConstants.cc2Both Then VB6Errors.UnsupportedMember(Me, "The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Holds the value VB6 code sees even while the bars use a step of 1.
    ''' </summary>
    Private m_LargeChange As Short = 1
    <Category("Behavior"), DefaultValue(1S)> _
    Public Property LargeChange() As Short
        Get
            Return Me.m_LargeChange
        End Get
        Set(ByVal Value As Short)
            Me.m_LargeChange = Value
            ' A WinForms scroll bar lets the user reach only Maximum - LargeChange + 1; with Max
            ' 100 and LargeChange 10 the thumb would stop at 91. Leaving the bars at 1 keeps the
            ' full range reachable.
            If Not Me.IgnoreLargeChange Then
                Me.HScrollBar.LargeChange = Value
                Me.VScrollBar.LargeChange = Value
            End If
        End Set
    End Property

    <Category("Behavior"), DefaultValue(1S)> _
    Public Property SmallChange() As Short
        Get
            ' Read from the horizontal bar only, which is enough because the setter writes the
            ' same value to both.
            Return CShort(Me.HScrollBar.SmallChange)
        End Get
        Set(ByVal Value As Short)
            Me.HScrollBar.SmallChange = Value
            Me.VScrollBar.SmallChange = Value
        End Set
    End Property

    Private m_IgnoreLargeChange As Boolean = True
    <Category("Behavior"), DefaultValue(True)> _
    Public Property IgnoreLargeChange() As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(ByVal Value As Boolean)
            ' Only a real change touches the bars. Switching to True forces them to 1, and
            ' switching to False applies the stored value, so after LargeChange = 10 both bars get
            ' 10.
            If m_IgnoreLargeChange <> Value Then
                m_IgnoreLargeChange = Value
                Me.HScrollBar.LargeChange = IIF(Of Integer)(Value, 1, m_LargeChange)
                Me.VScrollBar.LargeChange = IIF(Of Integer)(Value, 1, m_LargeChange)
            End If
        End Set
    End Property

    <Category("Behavior"), DefaultValue(0S)> _
   Public Property Min() As Short
        Get
            ' When the range is inverted, the VB6 Min is kept as the bars' Maximum; after Min = 10
            ' and Max = 0 the bars hold 0..10 and this returns 10.
            Return CShort(IIF(Of Integer)(Not MinMaxInverted, Me.HScrollBar.Minimum, Me.HScrollBar.Maximum))
        End Get
        Set(ByVal Value As Short)
            ' Passes the current Max through its getter, so the other bound keeps its VB6 meaning
            ' even if the range was inverted.
            SetMinMax(Value, Max)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(32767S)> _
    Public Property Max() As Short
        Get
            Return CShort(IIF(Of Integer)(Not MinMaxInverted, Me.HScrollBar.Maximum, Me.HScrollBar.Minimum))
        End Get
        Set(ByVal Value As Short)
            SetMinMax(Min, Value)
        End Set
    End Property

    ''' <summary>
    ''' True when the last SetMinMax call received max &lt; min; Min, Max and Value consult it to
    ''' map between VB6 values and bar positions.
    ''' </summary>
    Private MinMaxInverted As Boolean = False
    ''' <summary>
    ''' Rebuilds the shared range from VB6 bounds. For min 10 and max 0 the flag is set, both bars
    ''' get Minimum 0 and Maximum 10, and the old value is clamped and written back through the
    ''' Value setter under the new mapping.
    ''' </summary>
    Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
        ' Read before the flag changes, so it is the VB6 value under the old mapping.
        Dim value As Short = Me.Value
        MinMaxInverted = (max < min)
        If MinMaxInverted Then
            Dim tmp As Short = min
            min = max
            max = tmp
        End If
        Me.HScrollBar.Minimum = min
        Me.VScrollBar.Minimum = min
        Me.HScrollBar.Maximum = max
        Me.VScrollBar.Maximum = max
        ' Clamps against the sorted range; a Value of 50 becomes 20 when the range shrinks to
        ' 0..20. Without this, the Value setter below would receive an out-of-range position.
        If value < min Then
            value = min
        ElseIf value > max Then
            value = max
        End If
        Me.Value = value
    End Sub

    <Category("Behavior"), DefaultValue(0S)> _
    Public Property Value() As Short
        Get
            Dim pos As Integer = Me.GetScrollBar.Value
            ' An inverted range mirrors the bar position as Minimum + (Maximum - pos); with bars
            ' at 0..10, position 3 reads as 7. The horizontal bar's bounds serve both bars because
            ' SetMinMax gives them the same range.
            Return CShort(IIF(Of Integer)(Not MinMaxInverted, pos, Me.HScrollBar.Minimum + (Me.HScrollBar.Maximum - pos)))
        End Get
        Set(ByVal Value As Short)
            ' Applies the same mirror on write, so setting 7 on a 0..10 inverted range stores
            ' position 3 and the getter returns 7 again.
            If MinMaxInverted Then Value = CShort(Me.HScrollBar.Minimum + (Me.HScrollBar.Maximum - Value))
            ' Both bars get the position so switching Orientation keeps it. A value outside the
            ' bars' range makes the ScrollBar.Value setter throw ArgumentOutOfRangeException.
            Me.HScrollBar.Value = Value
            Me.VScrollBar.Value = Value
        End Set
    End Property

    Private m_Orientation As MSComCtl2.OrientationConstants = MSComCtl2.OrientationConstants.cc2OrientationHorizontal
    <Category("Appearance"), DefaultValue(GetType(MSComCtl2.OrientationConstants), "1")> _
    Public Property Orientation() As MSComCtl2.OrientationConstants
        Get
            Return Me.m_Orientation
        End Get
        Set(ByVal Value As MSComCtl2.OrientationConstants)
            ' Hides both bars, then shows the one GetScrollBar picks from the value just stored.
            Me.m_Orientation = Value
            Me.HScrollBar.Visible = False
            Me.VScrollBar.Visible = False
            Me.GetScrollBar.Visible = True
        End Set
    End Property

    Private WithEvents ScrollBar As System.Windows.Forms.ScrollBar

    ''' <summary>
    ''' Any value other than cc2OrientationHorizontal selects the vertical bar.
    ''' </summary>
    Private Function GetScrollBar() As ScrollBar
        If Me.Orientation = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
            Return Me.HScrollBar
        Else
            Return Me.VScrollBar
        End If
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overloads Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
            ' The tooltip is also set on both inner bars, because they cover the control's whole
            ' surface.
            Me.ToolTip1.SetToolTip(Me.HScrollBar, Value)
            Me.ToolTip1.SetToolTip(Me.VScrollBar, Value)
        End Set
    End Property

#End Region

#Region "Scroll Event"


    Public Event Scroll As VB6EventHandler

    Private Sub ScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar.Scroll, HScrollBar.Scroll
        ' Events from the hidden bar are ignored; the hidden bar receives the same values but must
        ' not raise a second event.
        If sender IsNot Me.GetScrollBar() Then Exit Sub
        ' Skips notifications that do not move the thumb, such as an end-of-scroll event at the
        ' current position.
        If Me.GetScrollBar.Value = e.NewValue Then Exit Sub
        ' The ScrollBar applies NewValue only after its Scroll event returns, so writing it here
        ' lets a Scroll handler already read the new Value. This also fires ValueChanged on the
        ' visible bar, so Change is raised before Scroll.
        Me.HScrollBar.Value = e.NewValue
        Me.VScrollBar.Value = e.NewValue
        VB6EventDispatcher.Raise(Me, "Scroll")
    End Sub

#End Region

#Region "Change Event"

    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' Fires for every position change of the visible bar, including changes made by the Value, Min
    ''' and Max setters, not only user scrolling.
    ''' </summary>
    Private Sub ScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar.ValueChanged, HScrollBar.ValueChanged
        If sender IsNot Me.GetScrollBar() Then Exit Sub
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#End Region

#Region "MouseCursor"

    Dim m_MousePointer As MSComCtl2.MousePointerConstants = MSComCtl2.MousePointerConstants.cc2Default
    <Browsable(False), DefaultValue(GetType(MSComCtl2.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MSComCtl2.MousePointerConstants)
            ' The cursor is built from the new pointer and the stored icon, and the field is
            ' written only afterwards; MouseIcon does the same in reverse, so each setter combines
            ' its new value with the other's current one.
            Call VB6Utils.SetMouseCursor(Value, m_MouseIcon, Me.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Dim m_MouseIcon As Bitmap
    <Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), DefaultValue(GetType(Bitmap), Nothing)> _
    Public Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Bitmap)
            Call VB6Utils.SetMouseCursor(m_MousePointer, Value, Me.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

#End Region

#Region "VB6 Like Properties and Methods"

#Region "Properties"

    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#Region "Position"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Left() As Single
        Get
            ' The last Boolean is False for positions and True for sizes; the Y conversions take
            ' an extra False as well.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, which is taken from the current Top, Width or
    ''' Height in VB6 units. All four values are then converted and applied in one SetBounds call,
    ''' so a real coordinate equal to Single.MinValue cannot be passed.
    ''' </summary>
    Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Position 0 brings the control to the front; any other value sends it to the back.
    ''' </summary>
    Sub ZOrder(Optional ByVal position As System.Int32 = 0)
        If position = 0 Then
            Call MyBase.BringToFront()
        Else
            Call MyBase.SendToBack()
        End If
    End Sub

#End Region

#Region "Handle"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the window handle if it does not exist yet.
            Return Me.Handle.ToInt32
        End Get
    End Property

#End Region

#Region "Object"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.Object), Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Help and What's This Ids"

    ''' <summary>
    ''' The help ids are only stored here; ShowWhatsThis and OnHelpRequested pass them to VB6Utils
    ''' with the application's help file.
    ''' </summary>
    Dim m_HelpContextID As Integer = 0
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    Dim m_WhatsThisHelpID As Integer = 0
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            ' da VB6Utils.ShowHelp true zurückgibt wurde unsere hilfe erfolgreich angezeigt. 
        Else
            ' die Wurzelmethode aufrufen, die das event an das parental weiterleitet.
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "DragIcon, DragMode, Drag and Drop Events"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.DragIcon), Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Property DragIcon() As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Drawing.Image)
            ' Nothing is accepted, so clearing the icon never fails.
            If Value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.DragMode), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    Public Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            If Value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag), Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        ' Fails on every call, whatever action is passed.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragDrop), Obsolete("DragDrop event isn't supported.")> _
    Public Event DragDrop As VB6DragDropEventHandler
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragOver), Obsolete("DragOver event isn't supported.")> _
    Public Event DragOver As VB6DragOverEventHandler

#End Region

#End Region

End Class
