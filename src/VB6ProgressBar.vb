' Wraps the Windows Forms ProgressBar so it offers the member set of the MSComctlLib progress bar:
' positions and sizes in VB6 units, Single-typed Min, Max and Value, VB6 enumerations for docking
' and scrolling, and VB6-style events. Most members translate between the two models in both
' directions and hand unit conversion, container handling, tooltips, help and event raising to
' VB6Utils and VB6EventDispatcher. Unsupported settable properties return a fixed value and call
' VB6Errors.UnsupportedMember only when code assigns anything else, so assigning the default still
' succeeds. MousePointer and MouseIcon share state, because each setter rebuilds the cursor from
' both fields. The overridden mouse and drag methods run the base handler first and then raise the
' VB6 event.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' MouseDown is the event the designer opens by default. The VB6Object attribute names the COM
''' identities this class stands for, marks Value as the default member and lists Negotiate as a
''' member to ignore.
''' </summary>
<DefaultEvent("MouseDown")> _
<VB6Object("MSComctlLib.ProgressBar", DefaultMember:="Value", AlternateName:="MSComctlLib.ProgCtrl.2", IgnoreMembers:="Negotiate")> _
Public Class VB6ProgressBar : Inherits ProgressBar : Implements IVB6Control

#Region "Implements IVB6Component"

    ''' <summary>
    ''' Shadows the inherited Name so that the same storage also satisfies the IVB6Component
    ''' contract.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' No index is stored on the control; VB6Utils works it out from the control each time
            ' the property is read.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            ' The setter moves the control to another container through VB6Utils instead of
            ' keeping a field, so the getter always reports where the control really is.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region 'Implements IVB6Component

#Region "About the control"

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Negotiate)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception")> _
    Public Property Negotiate() As Boolean
        Get
            ' The getter is fixed at False, and assigning False is a silent no-op. Only True
            ' reaches UnsupportedMember.
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then VB6Errors.UnsupportedMember(Me, "The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Min() As Single
        Get
            ' The base Minimum is an Integer, so the getter widens it to Single and the setter
            ' rounds through CInt. CInt rounds halves to even: 2.5 becomes 2 and 3.5 becomes 4.
            Return MyBase.Minimum
        End Get
        Set(ByVal value As Single)
            MyBase.Minimum = CInt(value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Max() As Single
        Get
            Return MyBase.Maximum
        End Get
        Set(ByVal value As Single)
            ' Rounds the same way as Min. A fractional Max such as 99.6 is stored as 100, so
            ' reading it back returns 100, not 99.6.
            MyBase.Maximum = CInt(value)
        End Set
    End Property

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Orientation)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")> _
    Public Property Orientation() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' An Integer used as an If condition is True for any non-zero value. Assigning 0
            ' passes quietly, and any other value, negative ones included, calls
            ' UnsupportedMember.
            If value Then VB6Errors.UnsupportedMember(Me, "The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Scrolling() As MSComctlLib.ScrollingConstants
        Get
            ' Only Blocks maps to the standard setting. Continuous and Marquee both fall into Case
            ' Else and read back as smooth.
            Select Case MyBase.Style
                Case ProgressBarStyle.Blocks : Return MSComctlLib.ScrollingConstants.ccScrollingStandard
                Case Else : Return MSComctlLib.ScrollingConstants.ccScrollingSmooth
            End Select
        End Get
        Set(ByVal value As MSComctlLib.ScrollingConstants)
            Select Case value
                Case MSComctlLib.ScrollingConstants.ccScrollingStandard
                    MyBase.Style = ProgressBarStyle.Blocks
                Case MSComctlLib.ScrollingConstants.ccScrollingSmooth
                    MyBase.Style = ProgressBarStyle.Continuous
                ' Values outside the two known constants leave Style unchanged and report an
                ' invalid property value.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As Single
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As Single)
            ' Rounds with CInt like Min and Max. The base ProgressBar setter throws
            ' ArgumentOutOfRangeException when the rounded value lies outside Minimum..Maximum, so
            ' set the range before the value.
            MyBase.Value = CInt(value)
        End Set
    End Property

    Public Shadows Property Align() As VBRUN.AlignConstants
        Get
            ' DockStyle.Fill has no VB6 alignment, so it reads back as vbAlignNone along with
            ' DockStyle.None.
            Select Case MyBase.Dock
                Case DockStyle.Top : Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom : Return vbRUN.AlignConstants.vbAlignBottom
                Case DockStyle.Left : Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right : Return VBRUN.AlignConstants.vbAlignRight
                Case Else : Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone : MyBase.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop : MyBase.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom : MyBase.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft : MyBase.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight : MyBase.Dock = DockStyle.Right
                ' An unknown constant leaves Dock unchanged and reports an invalid property value.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")> _
    Public Property Appearance() As MSComctlLib.AppearanceConstants
        Get
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set(ByVal value As MSComctlLib.AppearanceConstants)
            ' The getter is fixed at cc3D, and every other value is rejected. That covers any
            ' value, not only the zero named in the message.
            If value <> MSComctlLib.AppearanceConstants.cc3D Then VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)> _
    <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property BorderStyle() As Integer
        Get
            ' Returns the numeric value of the WinForms FixedSingle member, which is 1, matching
            ' the only value the setter accepts.
            Return CInt(System.Windows.Forms.BorderStyle.FixedSingle)
        End Get
        Set(ByVal value As Integer)
            If value <> 1 Then VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
        End Set
    End Property

#End Region 'About the control

#Region "Appearance and position"

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' The first flag is False for positions (Left, Top) and True for sizes (Width,
            ' Height). VB6Utils uses it to convert between pixels and the container's VB6 scale.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            ' Top and Height pass one extra False argument to VB6Utils, while the X-axis
            ' conversions have no such argument.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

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
    ''' Single.MinValue marks an omitted argument, so passing Single.MinValue on purpose also keeps
    ''' the current value. Only left is required.
    ''' </summary>
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' The current Top, Width and Height are read through the shadowed properties, which return
        ' VB6 units. This keeps them in the same units as the supplied arguments before everything
        ' is converted below.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' Converting all four values and applying them with one SetBounds call moves and resizes
        ' the control in a single step. Setting the properties one at a time would cause a
        ' separate layout change for each.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = VBRUN.ZOrderConstants.vbBringToFront)
        ' Any position other than vbBringToFront, not only vbSendToBack, sends the control to the
        ' back.
        If position = VBRUN.ZOrderConstants.vbBringToFront Then MyBase.BringToFront() Else MyBase.SendToBack()
    End Sub

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the native window if it does not exist yet, so this getter
            ' can force handle creation.
            Return Me.Handle.ToInt32()
        End Get
    End Property

#End Region 'Appearance and position

#Region "Appearance"

#Region "Mouse"

    <Browsable(False)> _
    <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSComctlLib.MousePointerConstants
        Get
            ' Returns the stored constant, not anything read back from Cursor.
            Return m_MousePointer
        End Get
        Set(ByVal value As MSComctlLib.MousePointerConstants)
            ' The new pointer is combined with the current icon. The field is updated only after
            ' SetMouseCursor returns, so if that call throws, the old pointer stays stored.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    ''' <summary>
    ''' Starts at ccDefault, matching the zero DefaultValue above, so the designer does not
    ''' serialize an untouched pointer.
    ''' </summary>
    Private m_MousePointer As MSComctlLib.MousePointerConstants = VB6Library.MSComctlLib.MousePointerConstants.ccDefault

    <Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    <DefaultValue(GetType(System.Drawing.Bitmap), Nothing)> _
    Public Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            ' Mirror of the MousePointer setter: the new icon is combined with the stored pointer,
            ' so changing either property recomputes the cursor from both.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Bitmap

    Public Shadows Event Click As Events.VB6EventHandler
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' VB6EventDispatcher raises the VB6 event by name, so the string must match the Shadows
        ' event declared just above.
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Shadows Event DblClick As Events.VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' DispatchMouseEvent takes the WinForms arguments so it can supply button, shift and
        ' coordinate data to the VB6 MouseDown handlers.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region 'Mouse

#Region "ToolTip"

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String
        Get
            ' The tooltip text is kept through VB6Utils instead of in a field on this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#End Region 'ToolTip

#End Region 'Appearance

#Region "Validation"

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so code written against the VB6 Object property keeps
            ' working on this wrapper.
            Return Me
        End Get
    End Property

#End Region 'Validation

#Region "Help"

    <Category("Help")> _
    <Localizable(True)> _
    <DefaultValue(0)> _
    Public Property HelpContextID() As Integer
        Get
            ' Only stored here. ShowWhatsThis and OnHelpRequested pass it to VB6Utils along with
            ' the application help file.
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Category("Help")> _
    <Localizable(True)> _
    <DefaultValue(0)> _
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
        ' Uses the help file from App6 plus both help IDs and the window handle, so the handle is
        ' created if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Library.VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp returns False. When it returns
        ' True, the request is treated as handled here.
        If Not VB6Utils.ShowHelp(Me, VB6Library.VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region 'Help

#Region "OLE Drag-Drop"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    <Category("Behavior")> _
    <Localizable(True)> _
    <DefaultValue(GetType(VBRun.OLEDropConstants), "0")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop is on for every mode except vbOLEDropNone. Without it, WinForms never
            ' calls the drag overrides below and the VB6 OLE drag events never fire.
            MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = vbRUN.OLEDropConstants.vbOLEDropNone

    Public Sub OLEDrag()
        ' Starts an OLE drag with this control as the source; VB6Utils does the work.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ' DragEnter, DragOver and DragLeave all go to one dispatcher, and only the state constant
        ' tells the VB6 handler which one happened.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' WinForms gives DragLeave only plain EventArgs, so placeholder drag arguments with no
        ' data, zero key state and coordinates, and all effects are built. This lets the shared
        ' dispatcher report vbLeave.
        Dim ddea As System.Windows.Forms.DragEventArgs = New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, ddea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ' A drop goes to a separate dispatcher from the drag-over states.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region 'OLE Drag-Drop

#Region "Unsupported standard drag-drop properties and methods"

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DragIcon() As Image
        Get
            ' The getter is fixed at Nothing; assigning Nothing passes and any image calls
            ' UnsupportedMember.
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DragMode() As VBRUN.DragModeConstants
        Get
            ' The getter is fixed at vbManual; only other modes reach UnsupportedMember.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        ' Unlike the properties, this method calls UnsupportedMember unconditionally, whatever
        ' action is passed.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("DragDrop event isn't supported.")> _
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    <Browsable(False)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Obsolete("DragOver event isn't supported.")> _
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    <Browsable(False)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region 'Unsupported standard drag-drop properties and methods

End Class
