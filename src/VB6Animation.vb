' Wraps the native SysAnimate32 animation window in a WinForms UserControl that presents a
' VB6-style MSComCtl2.Animation member set. Center, BackStyle and AutoPlay become window style
' bits only when the handle is built, so their setters rebuild the window, while Open, Play, Stop
' and Close send commands to the current handle through APIWrappers. Left, Top, Width, Height and
' Move convert between the caller's units and pixels through shared helpers. Mouse, focus,
' validation and OLE drag-drop overrides run the base handler first and then relay to VB6-named
' events through shared dispatch helpers.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.Internal
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.MSComCtl2

<DefaultEvent("Click"),
    VB6Object("MSComCtl2.Animation", IgnoreMembers:="Appearance|BorderStyle|FullWidth|FullHeight|Negotiate|Orig.+")>
Partial Public Class VB6Animation
    Inherits UserControl
    Implements IVB6Control

    ''' <summary>
    ''' Backing fields for the three appearance properties, which CreateParams reads whenever a
    ''' window handle is created.
    ''' </summary>
    Private m_AutoPlay As Boolean = False
    ''' <summary>
    ''' Starts as transparent, so a fresh control gets the transparent style bit on its first
    ''' handle.
    ''' </summary>
    Private m_BackStyle As BackStyleConstants = BackStyleConstants.cc2BackstyleTransparent
    Private m_Center As Boolean = False
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.cc2Default
    Private m_MouseIcon As Bitmap
    Public Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event Validate As VB6CancelEventHandler
    Public Event GotFocus As VB6EventHandler
    Public Event LostFocus As VB6EventHandler
    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Non-selectable, so WinForms does not pick this control as a focus target when clicking
        ' or tabbing; ResizeRedraw repaints the whole client area after every size change.
        SetStyle(ControlStyles.Selectable, False)
        SetStyle(ControlStyles.ResizeRedraw, True)
        ' Transparency is not done with a WinForms transparent BackColor; CreateParams adds a
        ' native style bit when BackStyle is transparent.
        SetStyle(ControlStyles.SupportsTransparentBackColor, False)

        ' ensure the class was registered
        APIWrappers.LoadCommonControlsLib()
    End Sub

    ''' <summary>
    ''' WinForms reads this when the handle is first created and again on every RecreateHandle, so
    ''' it is the only place the appearance properties reach the native window.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' Starting from the base parameters keeps the UserControl's bounds, parent and
            ' standard styles; only the window class is swapped for the native animation class
            ' that the constructor's LoadCommonControlsLib call registers.
            Dim p As System.Windows.Forms.CreateParams = MyBase.CreateParams
            p.ClassName = "SysAnimate32"

            ' set its appearance
            If Center Then p.Style = p.Style Or 1
            ' Example: Center True, BackStyle transparent, AutoPlay False gives style bits 1 Or 2
            ' Or 8, so the low four bits are 11.
            If BackStyle = BackStyleConstants.cc2BackstyleTransparent Then p.Style = p.Style Or 2
            If AutoPlay Then p.Style = p.Style Or 4

            ' This bit is set on every handle, whatever the property values.
            p.Style = p.Style Or 8
            Return p
        End Get
    End Property

    <Category("Appearance"), Localizable(True)>
    <DefaultValue(False)> _
    Public Property AutoPlay() As Boolean
        Get
            Return m_AutoPlay
        End Get
        Set(ByVal value As Boolean)
            ' Comparing first means assigning the current value does not destroy and rebuild the
            ' native window.
            If m_AutoPlay <> value Then
                m_AutoPlay = value
                ' recreate the control
                RecreateHandle()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True)>
    <DefaultValue(GetType(BackStyleConstants), "0")> _
    Public Property BackStyle() As BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As BackStyleConstants)
            ' Same pattern as AutoPlay: only a real change triggers RecreateHandle, and the new
            ' style comes from CreateParams.
            If m_BackStyle <> value Then
                m_BackStyle = value
                ' recreate the control
                RecreateHandle()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True)>
    <DefaultValue(False)> _
    Public Property Center() As Boolean
        Get
            Return m_Center
        End Get
        Set(ByVal value As Boolean)
            ' A change rebuilds the window so the style bit 1 is added or dropped.
            If m_Center <> value Then
                m_Center = value
                ' recreate the control
                RecreateHandle()
            End If
        End Set
    End Property

    Public Sub Open(ByVal fileName As String)
        ' save the current size
        Dim height As Integer = MyClass.Size.Height
        ' Width and height are saved in pixels through Size, not through the shadowed Width and
        ' Height, which work in converted units.
        Dim width As Integer = MyClass.Size.Width

        ' VB6 adjusts the size of the control to that of the animation
        APIWrappers.LoadAnimation(New HandleRef(Me, Handle), fileName)
        ' Putting back the saved pixel size keeps the control's dimensions as they were before the
        ' load, whatever size loading the clip set.
        MyClass.Size = New Size(width, height)
    End Sub

    ''' <summary>
    ''' The Short defaults -1, 0 and -1 are passed to StartPlay unchanged; a value is never checked
    ''' against the clip's frame count here.
    ''' </summary>
    Public Sub Play(Optional ByVal repeatCount As Short = -1, Optional ByVal startFrame As Short = 0, Optional ByVal endFrame As Short = -1)
        ' Reading Handle creates the native window if it does not exist yet, so these commands can
        ' run before the control is shown.
        APIWrappers.StartPlay(New HandleRef(Me, Handle), repeatCount, startFrame, endFrame)
    End Sub

    Public Sub Close()
        APIWrappers.UnloadAnimation(New HandleRef(Me, Handle))
        ' Forces a repaint so the area the unloaded clip covered is drawn again.
        Invalidate() ' just to clean the display
    End Sub

    Public Sub [Stop]()
        APIWrappers.StopPlay(New HandleRef(Me, Handle))
    End Sub

    <DefaultValue(GetType(MousePointerConstants), "0"), Browsable(False)> _
    Public Property MousePointer() As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            ' The cursor comes from the new pointer paired with the stored icon, so changing
            ' either property recomputes the cursor from both.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Bitmap), vbNullString)> _
    Public Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            ' Uses the stored pointer with the incoming icon before saving it, mirroring the
            ' MousePointer setter.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base handler runs first so WinForms MouseClick subscribers see the click before the
        ' VB6 Click event is raised by name.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The MouseEventArgs is handed on so the helper can build the VB6 mouse event arguments
        ' from it.
        DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText() As String
        Get
            ' The text is kept by the shared tooltip helper, not in a field here, and is hidden
            ' from designer serialization.
            Return GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            SetTooltip(Me, value)
        End Set
    End Property

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs goes to the dispatcher, so a Validate handler's cancel reaches
        ' WinForms validation.
        DispatchValidate(Me, e)
    End Sub

    Public Sub SetFocus()
        Focus() ' forward to inherited method
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Shadows the base Name only to implement IVB6Component.Name; reads and writes go straight to
    ''' the base property.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index is worked out by the shared helper on each read, not stored in this
            ' control.
            Return GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single
        Get
            ' The boolean argument is False for the position properties and True for Width and
            ' Height in every conversion call in this class.
            Return FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            ' Vertical conversions take one more flag, passed as False in every call here.
            Return FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single
        Get
            Return FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single
        Get
            Return FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument; it is replaced by the current value in
        ' converted units. Example: Move(120) keeps Top, Width and Height and changes only Left.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values are converted back to pixels and applied in one SetBounds call, so the
        ' control moves and resizes in a single step.
        SetBounds(ToPixelX(Me, left, False), ToPixelY(Me, top, False, False), ToPixelX(Me, width, True), ToPixelY(Me, height, True, False))
    End Sub

    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front; any other value, including negatives, sends it
        ' to the back.
        If position = 0 Then ' vbBringToFront
            BringToFront()
        Else ' vbSendToBack
            SendToBack()
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the native window if needed, so this never returns the value
            ' of a handle that is not yet created.
            Return Handle.ToInt32
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    <VB6Annotation(WarningID:=VB6WarningID.[Object])> _
        Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, as the Obsolete message states.
            Return Me
        End Get
    End Property

    <Category("Help"), Localizable(True)>
    <DefaultValue(0)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    <Category("Help"), Localizable(True)>
    <DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Passes the application help file and both help IDs to the shared helper together with
        ' the native handle.
        ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handler, and so the WinForms HelpRequested event, runs only when ShowHelp
        ' returns False.
        If Not ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True), Category("Behavior")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop follows the mode: vbOLEDropNone turns it off, and any other value turns on
            ' WinForms drop events, which the overrides below relay.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter and over both go to the same helper, told apart only by the DragOverConstants
        ' value passed with them.
        DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)

        ' DragLeave supplies no drag data, so an empty DragEventArgs is built (no data, zero key
        ' state and coordinates, all effects) to let the helper raise OLEDragOver with vbLeave.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ' The base runs first so WinForms DragDrop subscribers see the drop before the VB6
        ' OLEDragDrop event.
        DispatchOLEDragDropEvent(Me, e)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    Public Shadows Property DragIcon() As Image
        Get                ' never managed, always return Nothing
            ' The getter never holds an icon, so Nothing is the only value it reports.
            Return Nothing
        End Get
        Set(ByVal value As Image)
            ' silently ignore the Nothing assignment
            If value IsNot Nothing Then
                UnsupportedMember(Me, "The DragIcon property isn't supported. " & _
                                 "Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get                ' never managed, always return vbManual
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' silently ignore the vbManual assignment
            If value <> VBRUN.DragModeConstants.vbManual Then
                ' Any value other than vbManual goes to UnsupportedMember; vbManual is accepted
                ' and not stored.
                UnsupportedMember(Me, "The DragMode property isn't supported. " & _
                                 "Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        ' Every call goes to UnsupportedMember whatever the action argument is.
        UnsupportedMember(Me, "The Drag method isn't supported. " & _
                              "Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' These shadow the WinForms DragDrop and DragOver events with VB6 signatures; the WinForms
    ''' drag overrides in this class raise OLEDragDrop and OLEDragOver instead.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False), Obsolete("DragDrop event isn't supported.")>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.DragOver), Browsable(False), Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
