' Emulates a windowless frame control on top of a WinForms GroupBox so that legacy-style code can
' drive it. Appearance and BorderStyle are kept in two fields that SetBorderStyle combines into
' the GroupBox FlatStyle. Mouse, click and OLE drag notifications first run the base GroupBox
' handler and then are forwarded under legacy event names through VB6EventDispatcher or VB6Utils.
' Position and size properties convert between legacy units and pixels through VB6Utils. The
' unsupported drag members route any non-default use to VB6Errors.UnsupportedMember.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.Events
Imports System.Windows.Forms
Imports MSWLess
Imports VBRUN

''' <summary>
''' DefaultMember names Caption, which maps onto the GroupBox Text, and DefaultEvent makes Click the
''' designer's default event.
''' </summary>
<VB6Object("MSWLess.WLFrame", DefaultMember:="Caption"), DefaultEvent("Click")>
Public Class VB6WLFrame : Inherits GroupBox : Implements IVB6Control

    ''' <summary>
    ''' The defaults are a 3D look with a single border, which SetBorderStyle maps to
    ''' FlatStyle.Standard. SetBorderStyle is not called at construction, so the GroupBox keeps its
    ''' own FlatStyle, which is also Standard, until one of these properties changes.
    ''' </summary>
    Private m_Appearance As AppearanceConstants = AppearanceConstants.wl3D
    Private m_BorderStyle As BorderStyleConstants = BorderStyleConstants.wlFixedSingle

    ''' <summary>
    ''' Shadows the Control.Name property so that it can implement IVB6Component.Name, and passes
    ''' reads and writes straight through to the base name.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' The index is not stored on this control; VB6Utils computes it on every read, and the
            ' attributes keep it out of the property grid and designer serialization.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Reparenting is left entirely to VB6Utils.ChangeContainer, and the getter likewise
            ' asks VB6Utils instead of returning Control.Parent.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(AppearanceConstants), "1")>
    Public Property Appearance As AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As AppearanceConstants)
            ' Only wl3D and wlFlat are accepted; any other value is reported to
            ' VB6Errors.InvalidPropertyValue before the comparison below.
            If value <> AppearanceConstants.wl3D AndAlso value <> AppearanceConstants.wlFlat Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' Assigning the current value again skips the FlatStyle update.
            If m_Appearance <> value Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(BorderStyleConstants), "1")>
    Public Property BorderStyle As BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(value As BorderStyleConstants)
            ' Only wlFixedSingle and wlNone pass the check; anything else is reported as an
            ' invalid property value.
            If value <> BorderStyleConstants.wlFixedSingle AndAlso
               value <> BorderStyleConstants.wlNone Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ' Method to change the border style according to current settings
    Private Sub SetBorderStyle()
        ' The frame is drawn flat whenever it has no border or a flat appearance.
        ' FlatStyle.Standard is used only for a 3D appearance with a single border, so changing
        ' either property must call this method to keep both settings in effect.
        If (m_BorderStyle = BorderStyleConstants.wlNone) OrElse (m_Appearance = AppearanceConstants.wlFlat) Then
            FlatStyle = FlatStyle.Flat
        Else
            FlatStyle = FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Shadows Control.Click with the legacy handler signature; OnMouseClick raises it by name
    ''' through the dispatcher.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overloads Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        ' The base MouseClick handlers run first, then the legacy Click event is raised by its
        ' string name.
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
        ' NameOf(MouseDown) yields the string "MouseDown", the name of the shadowed event that
        ' VB6Utils raises with the converted mouse data.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    ''' <summary>
    ''' These two fields together decide the cursor. Each setter passes its new value together with
    ''' the other field's stored value to SetMouseCursor, so the pointer and icon stay consistent
    ''' whichever is set first.
    ''' </summary>
    Dim m_MousePointer As MousePointerConstants = MousePointerConstants.wlDefault
    Dim m_MouseIcon As Bitmap

    <DefaultValue(GetType(MousePointerConstants), "0"), Browsable(False)>
    Public Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set
            ' The cursor is applied before the field is stored, so the new value has to be passed
            ' in explicitly rather than read back from m_MousePointer.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Bitmap), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

    <DefaultValue(GetType(OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
    Public Property OLEDropMode As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop; setting vbOLEDropNone turns it
            ' off again, so the drag handlers below stop receiving drops.
            AllowDrop = Not (value = OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' start the automatic OLE drag-and-drop operation
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies only EventArgs, so a DragEventArgs is built with no data, zero key
        ' state and coordinates, and all effects allowed. This lets the same dispatch routine
        ' report the vbLeave state.
        VB6Utils.DispatchOLEDragOverEvent(Me, New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All), DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragIcon), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    Public Shadows Property DragIcon As Image
        Get
            ' Always reads as Nothing. Assigning Nothing is accepted silently, and any image goes
            ' to UnsupportedMember.
            Return Nothing
        End Get
        Set
            If Value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragMode), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Shadows Property DragMode As DragModeConstants
        Get
            ' Always reads as vbManual, and only an assignment of vbManual passes without an error
            ' report.
            Return DragModeConstants.vbManual
        End Get
        Set
            If Value <> DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag), Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Shadows Sub Drag(Optional action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False), Obsolete("DragDrop event isn't supported.")>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.DragOver), Browsable(False), Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' For the X and Y conversions, the boolean is False for positions, as here, and True
            ' for sizes, as in Width and Height. The Y calls pass an additional False in every
            ' case.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width() = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height() = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an argument as omitted. For example, Move(120) keeps the current Top,
    ''' Width and Height. Those are read back in legacy units through the shadowed properties, and
    ''' all four values are converted to pixels and applied in a single SetBounds call.
    ''' </summary>
    Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)

        ' An explicit Single.MinValue argument is indistinguishable from an omitted one and also
        ' keeps the current value.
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

    ' move the control in the Z order, 0 = move to front; 1 = move to back
    Public Overloads Sub ZOrder(Optional position As Integer = 0)

        ' Every non-zero value, such as 2 or -1, sends the control to the back.
        If position = 0 Then
            BringToFront()
        Else
            SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' Caption is the declared default member and reads and writes MyBase.Text directly, with no
    ''' conversion.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Caption As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property
End Class
