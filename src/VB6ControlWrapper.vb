' Gives a hosted Windows Forms control a VB6-style programming surface: most shadowed properties,
' methods and events here forward to InnerControl. Coordinates are converted through VB6Utils, and
' inner events are relayed under their VB6 names through VB6EventDispatcher or VB6Utils. This
' class never assigns InnerControl itself, yet EndInit reads its Location, so it must be set
' before EndInit. Until then m_ObjectIsInitializing stays True, so cursor and tooltip values are
' only stored and Enabled and Visible assignments are dropped. EndInit turns the wrapper into a
' hidden 2 by 2 placeholder and then reapplies the stored values to InnerControl.
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

Public MustInherit Class VB6ControlWrapper
    Inherits System.Windows.Forms.Control
    Implements IVB6Control, ISupportInitialize

    ''' <summary>
    ''' WithEvents makes the Handles clauses below attach to whatever control is assigned here, and
    ''' detach from the previous one when it is reassigned.
    ''' </summary>
    Protected WithEvents InnerControl As System.Windows.Forms.Control
    ''' <summary>
    ''' Starts True, so setters that run before EndInit only record values or do nothing. EndInit is
    ''' the only place it becomes False, and BeginInit never sets it back.
    ''' </summary>
    Private m_ObjectIsInitializing As Boolean = True
    ''' <summary>
    ''' Stored both before and after initialization, so the getter always returns the last assigned
    ''' value rather than reading the cursor back from InnerControl.
    ''' </summary>
    Private m_MousePointer As Integer
    Private m_MouseIcon As System.Drawing.Bitmap
    ''' <summary>
    ''' Holds the tooltip only until EndInit. After that the ToolTipText property reads and writes
    ''' InnerControl and no longer updates this field.
    ''' </summary>
    Private m_ToolTipText As String = ""

    Public Sub New()
    End Sub

    Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit

        ' Cleared first so the self-assignments below take their after-initialization path and
        ' reach InnerControl.
        m_ObjectIsInitializing = False
        ' MyBase.Visible is used because the shadowed Visible forwards to InnerControl. The
        ' wrapper itself is hidden, shrunk to 2 by 2 pixels, placed at the inner control's
        ' location and undocked, so docking no longer resizes it.
        MyBase.Visible = False
        Me.Size = New System.Drawing.Size(2, 2)
        Me.Location = InnerControl.Location
        MyBase.Dock = DockStyle.None

        ' Reset some extended properties which should be set in the 
        ' InnerControl but are completely related to the VB6 Control
        Me.MousePointer = Me.MousePointer
        ' Each self-assignment replays the value stored during initialization. MousePointer and
        ' MouseIcon each call SetMouseCursor with both stored values, and ToolTipText, given
        ' m_ToolTipText, now goes to SetTooltip.
        Me.MouseIcon = Me.MouseIcon
        Me.ToolTipText = m_ToolTipText

    End Sub

    ''' <summary>
    ''' Accessible to derived classes and the assembly. It is True from construction until EndInit
    ''' runs.
    ''' </summary>
    Protected Friend Function ObjectIsInitializing() As Boolean
        Return m_ObjectIsInitializing
    End Function

    ''' <summary>
    ''' Unlike most properties here, Name belongs to the wrapper itself, not to InnerControl.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Index As Int16 Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Both the wrapper and InnerControl are moved, so the hidden placeholder stays in the
            ' same container as the control it stands for.
            VB6Utils.ChangeContainer(Me, value)
            VB6Utils.ChangeContainer(InnerControl, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            ' Looks up the form from the wrapper, not from InnerControl. CType yields Nothing when
            ' there is no form and throws InvalidCastException when the form is not a VB6Form.
            If InnerControl IsNot Nothing Then Return CType(FindForm(), VB6Form)
            Return Nothing
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property BackColor As System.Drawing.Color
        Get
            Return InnerControl.BackColor
        End Get
        Set(value As System.Drawing.Color)
            InnerControl.BackColor = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property ForeColor As System.Drawing.Color
        Get
            Return InnerControl.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            InnerControl.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Getters convert InnerControl's pixels into container units, and setters convert back.
    ''' Position and size conversions differ by the Boolean flag: False for Left and Top, True for
    ''' Width and Height.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, InnerControl.Left, False)
        End Get
        Set(value As Single)
            InnerControl.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Top As Single
        Get
            ' The Y conversions take a second flag, which is False everywhere in this class.
            Return VB6Utils.FromPixelY(Me, InnerControl.Top, False, False)
        End Get
        Set(value As Single)
            InnerControl.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, InnerControl.Width, True)
        End Get
        Set(value As Single)
            InnerControl.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, InnerControl.Height, True, False)
        End Get
        Set(value As Single)
            InnerControl.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Changes the position and/or the size of the control.
    ''' </summary>
    ''' <param name="left">Specifies a horizontal coordinate, in container units, for the left edge of the control.</param>
    ''' <param name="top">Specifies a vertical coordinate, in container units, for the top edge of the control.</param>
    ''' <param name="width">Specifies a value, in container units, indicating the width of the control.</param>
    ''' <param name="height">Specifies a value, in container units, indicating the height of the control.</param>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument. For example, Move(120) reads the current Top,
        ' Width and Height in container units, then converts all four back to pixels. A caller
        ' passing Single.MinValue explicitly also gets the current value.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' SetBounds applies position and size in one call instead of four separate property
        ' assignments.
        InnerControl.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))

    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        ' Only 0 brings the control to the front; any other value, such as 1 or -1, sends it to
        ' the back.
        If position = 0 Then
            InnerControl.BringToFront()
        Else
            InnerControl.SendToBack()
        End If
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property CausesValidation As Boolean
        Get
            Return InnerControl.CausesValidation
        End Get
        Set(value As Boolean)
            InnerControl.CausesValidation = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Enabled As Boolean
        Get
            ' Returns False instead of failing when no inner control has been assigned.
            If InnerControl Is Nothing Then Return False
            Return InnerControl.Enabled
        End Get
        Set(value As Boolean)
            ' During initialization the value is discarded, not stored. InnerControl keeps
            ' whatever it was given, and EndInit does not replay it.
            If ObjectIsInitializing() = True Then Exit Property
            InnerControl.Enabled = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Visible As Boolean
        Get
            If InnerControl Is Nothing Then Return False
            Return InnerControl.Visible
        End Get
        Set(value As Boolean)
            ' Same rule as Enabled: a value assigned before EndInit is dropped.
            If ObjectIsInitializing() = True Then Exit Property
            InnerControl.Visible = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Font As System.Drawing.Font
        Get
            Return InnerControl.Font
        End Get
        Set(value As System.Drawing.Font)
            InnerControl.Font = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property TabIndex As Integer
        Get
            Return InnerControl.TabIndex
        End Get
        Set(value As Integer)
            InnerControl.TabIndex = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property TabStop As Boolean
        Get
            Return InnerControl.TabStop
        End Get
        Set(value As Boolean)
            InnerControl.TabStop = value
        End Set
    End Property

    <DefaultValue(0)>
    <Browsable(False)>
    Public Property MousePointer As Integer
        Get
            Return m_MousePointer
        End Get
        Set(value As Integer)
            ' The value is kept even during initialization so EndInit can reapply it. Afterwards
            ' it is passed with the current icon and InnerControl.Cursor to SetMouseCursor.
            m_MousePointer = value
            If ObjectIsInitializing() = True Then Exit Property
            VB6Utils.SetMouseCursor(value, m_MouseIcon, InnerControl.Cursor)
        End Set
    End Property

    <DefaultValue(GetType(System.Drawing.Bitmap), Nothing)>
    <Browsable(False)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon As System.Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(value As System.Drawing.Bitmap)
            ' Mirrors MousePointer: stored first, then applied together with the stored pointer
            ' value once initialization is over.
            m_MouseIcon = value
            If ObjectIsInitializing() = True Then Exit Property
            VB6Utils.SetMouseCursor(m_MousePointer, value, InnerControl.Cursor)
        End Set
    End Property

    Public Shadows Event Click As VB6EventHandler
    ''' <summary>
    ''' Each Handles InnerControl handler below re-raises the inner event under its VB6 name,
    ''' passing the wrapper (Me) rather than the inner control.
    ''' </summary>
    Private Sub Object_Click(sender As System.Object, e As System.EventArgs) Handles InnerControl.Click
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' The Windows Forms DoubleClick event is relayed under the VB6 name DblClick.
    ''' </summary>
    Private Sub Object_DoubleClick(sender As System.Object, e As System.EventArgs) Handles InnerControl.DoubleClick
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler
    Private Sub Object_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseDown
        ' Mouse events go through VB6Utils.DispatchMouseEvent along with the original
        ' MouseEventArgs, rather than through the plain dispatcher.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Private Sub Object_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseUp
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Private Sub Object_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseMove
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' Exposes the inner control's window handle as an Integer. Reading Handle creates the
            ' window if it does not exist yet.
            Return InnerControl.Handle.ToInt32
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ToolTipText As String
        Get
            ' Before EndInit the text lives only in m_ToolTipText; afterwards both directions go
            ' through GetTooltip and SetTooltip on InnerControl.
            If ObjectIsInitializing() = True Then Return m_ToolTipText
            Return VB6Utils.GetTooltip(InnerControl)
        End Get
        Set(value As String)
            If ObjectIsInitializing() = True Then
                m_ToolTipText = value
            Else
                VB6Utils.SetTooltip(InnerControl, value)
            End If
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler
    Private Sub Object_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles InnerControl.KeyDown
        ' Only KeyCode is handed on, and KeyCode carries no modifier bits, so Shift, Ctrl and Alt
        ' state from KeyEventArgs is not forwarded here.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler
    Private Sub Object_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles InnerControl.KeyUp
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Private Sub Object_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles InnerControl.KeyPress
        ' The whole KeyPressEventArgs is passed on, unlike KeyDown and KeyUp, which pass only the
        ' key code.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Sub SetFocus()
        InnerControl.Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Private Sub Object_GotFocus(sender As System.Object, e As System.EventArgs) Handles InnerControl.GotFocus
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler
    Private Sub Object_LostFocus(sender As System.Object, e As System.EventArgs) Handles InnerControl.LostFocus
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Public Event Validate As VB6CancelEventHandler
    Private Sub Object_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles InnerControl.Validating
        ' The CancelEventArgs object itself is handed on, which gives DispatchValidate a way to
        ' cancel the inner control's validation.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Plain stored values with no side effects; within this class they are read only by
    ''' ShowWhatsThis.
    ''' </summary>
    Private m_HelpContextID As Integer
    <Localizable(True)>
    <Category("Help")>
    <DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <Localizable(True)>
    <Category("Help")>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Passes the wrapper's own Handle, not InnerControl's, together with the application help
        ' file and both help IDs.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property DragIcon As System.Drawing.Image
        Get
            ' Reads always yield Nothing. Assigning Nothing is accepted silently, and any other
            ' image goes to UnsupportedMember.
            Return Nothing
        End Get
        Set(value As System.Drawing.Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property DragMode As VBRUN.DragModeConstants
        Get
            ' Reads always yield vbManual. Assigning vbManual is accepted, and any other value
            ' goes to UnsupportedMember.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Sub Drag(Optional action As Object = Nothing)
        ' Calls UnsupportedMember whatever the action argument is, including when it is omitted.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' Nothing in this class raises DragDrop or DragOver; they only shadow the base events with VB6
    ''' handler types.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    <Browsable(False)>
    <Obsolete("DragDrop event isn't supported.")>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    <Browsable(False)>
    <Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
