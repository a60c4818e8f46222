' Wraps a Windows Forms Label in a VB6-style label API. Properties measured in container units are
' converted to and from pixels through VB6Utils. Backing fields hold the VB6 values of BackColor,
' BackStyle, Visible, BorderStyle and Appearance, and the private helpers SetBorderStyle,
' SetBackgroundColor and SetControlVisibility recompute the base control's state from them
' whenever one changes. Event overrides run the base handler first and then raise the VB6 event by
' name through VB6EventDispatcher or VB6Utils. Text changes feed data binding by setting
' DataChanged. The drag and Link members return fixed values and pass any non-default input to
' VB6Errors.UnsupportedMember.
Imports DorteTia.VB6Library.Events
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Click is the event the Windows Forms designer selects by default for this control.
''' </summary>
<System.ComponentModel.DefaultEvent("Click")> _
<VB6Object("VB.Label", IgnoreMembers:="LinkTopic", DefaultMember:="Caption")> _
Public Class VB6Label
    Inherits Label
    Implements IVB6Control, IVB6BoundControl, IVB6TransparentControl

    ''' <summary>
    ''' Only stored and returned through IsBackgroundControl; nothing else in this class reads it.
    ''' </summary>
    Private m_IsBackgroundControl As Boolean = False

    ''' <summary>
    ''' AutoSize is turned off so that sizes set through Width, Height or Move are kept rather than
    ''' recomputed from the text. The base BackColor is assigned directly because the shadowing
    ''' BackColor setter is not run for the initial value of m_BackColor, and both must start equal.
    ''' </summary>
    Public Sub New()
        Me.AutoSize = False
        MyBase.BackColor = SystemColors.ButtonFace
    End Sub

#Region "SimplePropertyWrappers"

    ''' <summary>
    ''' Shadows the base Name only to satisfy IVB6Component; both get and set forward to the base
    ''' property unchanged.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

#End Region

#Region "System.Windows.Forms.Control"

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index is computed by VB6Utils from this control on each read; no value is stored
            ' here.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            ' Reads and writes both go through VB6Utils, so the object returned may differ from
            ' the base Control.Parent.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            ' Shadows Control.Parent with an Object-typed, read-only value taken from VB6Utils;
            ' code needing the Windows Forms parent must use MyBase.Parent.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <System.ComponentModel.Category("Behavior")> _
    <System.ComponentModel.Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it.")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property IsBackgroundControl() As Boolean Implements IVB6TransparentControl.IsBackgroundControl
        Get
            ' Only stored here; transparency decisions in this class come from IsTransparent, not
            ' from this flag.
            Return m_IsBackgroundControl
        End Get
        Set(ByVal value As Boolean)
            m_IsBackgroundControl = value
        End Set
    End Property

    ''' <summary>
    ''' Reachable only through IVB6TransparentControl because it is Private. It returns True only
    ''' when all three hold: the VB6 Visible value is True, Caption is Nothing or empty, and
    ''' BackStyle is Transparent. A visible, captionless, Transparent label gives True; giving it
    ''' the caption "A" makes it False.
    ''' </summary>
    Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
        If Not Visible OrElse Not String.IsNullOrEmpty(Caption) OrElse BackStyle <> VB6BackStyleConstants.Transparent Then
            Return False
        End If
        Return True
    End Function

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Alignment() As VBRUN.AlignmentConstants
        Get
            ' Collapses the nine-way ContentAlignment into three horizontal values and ignores the
            ' vertical row. BottomRight reads as vbRightJustify, and every center column such as
            ' MiddleCenter falls to Case Else and reads as vbCenter.
            Select Case MyBase.TextAlign
                Case ContentAlignment.MiddleLeft, ContentAlignment.TopLeft, ContentAlignment.BottomLeft
                    Return VBRUN.AlignmentConstants.vbLeftJustify
                Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
                    Return VBRUN.AlignmentConstants.vbRightJustify
                Case Else
                    Return VBRUN.AlignmentConstants.vbCenter
            End Select
        End Get
        Set(ByVal value As VBRUN.AlignmentConstants)
            ' Always writes the Top row. A label whose TextAlign is MiddleLeft reads
            ' vbLeftJustify, but assigning vbLeftJustify back moves its text to TopLeft.
            Select Case value
                Case VBRUN.AlignmentConstants.vbLeftJustify
                    MyBase.TextAlign = ContentAlignment.TopLeft
                Case VBRUN.AlignmentConstants.vbRightJustify
                    MyBase.TextAlign = ContentAlignment.TopRight
                Case VBRUN.AlignmentConstants.vbCenter
                    MyBase.TextAlign = ContentAlignment.TopCenter
                Case Else
                    ' Any value outside the three constants reaches
                    ' VB6Errors.InvalidPropertyValue, and TextAlign is not assigned in this
                    ' branch.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    <System.ComponentModel.DefaultValue(GetType(VB6AppearanceConstants), "1")> _
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted as Appearance values.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' Assigning the current value skips SetBorderStyle, so repeated assignments cost
            ' nothing.
            If value <> m_Appearance Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.None
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(GetType(VB6BorderStyleConstants), "0")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted as BorderStyle values.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If value <> m_BorderStyle Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Merges two VB6 properties into the single base BorderStyle. None wins whatever Appearance
    ''' is; FixedSingle with Flat gives FixedSingle, and FixedSingle with ThreeD gives Fixed3D. Both
    ''' setters call it, so the order in which Appearance and BorderStyle are assigned does not
    ''' change the result. The defaults None and ThreeD yield base None, which is why the
    ''' constructor does not call it.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    ''' <summary>
    ''' Keeps the colour the caller chose even while a Transparent label shows its parent's colour,
    ''' so switching back to Opaque restores it.
    ''' </summary>
    Private m_BackColor As Color = SystemColors.ButtonFace
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Localizable(True)> _
    Public Shadows Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            ' The field is updated before SetBackgroundColor runs because that method reads
            ' m_BackColor.
            m_BackColor = value
            SetBackgroundColor()
        End Set
    End Property

    ''' <summary>
    ''' Follows the designer's ShouldSerialize naming convention: BackColor is written to generated
    ''' code only when it differs from ButtonFace, the value set in the constructor.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Overloads Function ShouldSerializeBackColor() As Boolean
        Return (Not Me.m_BackColor.Equals(SystemColors.ButtonFace))
    End Function

    ''' <summary>
    ''' Holds the requested VB6 visibility. The base Visible can be False while this is True, for
    ''' example for a transparent captionless label or under a hidden parent.
    ''' </summary>
    Private m_Visible As Boolean = True
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            SetControlVisibility()
        End Set
    End Property

    Private m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque
    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.DefaultValue(GetType(VB6BackStyleConstants), "1")> _
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.All)> _
    Public Property BackStyle() As VB6BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As VB6BackStyleConstants)
            ' SetBackgroundColor must run before SetControlVisibility, because the latter may
            ' overwrite the base BackColor with Color.Transparent for a shown transparent label.
            m_BackStyle = value
            SetBackgroundColor()
            SetControlVisibility()
        End Set
    End Property

    ''' <summary>
    ''' An Opaque label, or any label without a Windows Forms parent, paints its own colour;
    ''' otherwise the parent's BackColor is copied at the moment of the call. The copy does not
    ''' follow later changes to the parent's colour, and a label made Transparent before it has a
    ''' parent keeps its own colour until BackStyle or BackColor is assigned again.
    ''' </summary>
    Private Sub SetBackgroundColor()
        If BackStyle = VB6BackStyleConstants.Opaque OrElse MyBase.Parent Is Nothing Then
            MyBase.BackColor = m_BackColor
        Else
            MyBase.BackColor = MyBase.Parent.BackColor
        End If
    End Sub

    Private Sub SetControlVisibility()
        ' In design mode the method returns before touching the base control, so the designer
        ' keeps showing every label.
        If VB6Utils.IsDesignMode Then Return
        ' IsTransparent already returns False when Visible is False, so this amounts to "Visible
        ' and not (captionless and Transparent)". For Visible True, Caption "" and BackStyle
        ' Transparent, isShown is False and the base label is hidden; with Caption "Hi" it is
        ' True.
        Dim isShown As Boolean = (Me.Visible AndAlso Not IsTransparent())
        ' A shown transparent label gets Color.Transparent, replacing the parent colour that
        ' SetBackgroundColor copied, so its caption is drawn over whatever lies behind it.
        If isShown AndAlso BackStyle = VB6BackStyleConstants.Transparent Then MyBase.BackColor = Drawing.Color.Transparent
        ' The base getter reads False while the parent is hidden, so the value is always
        ' assigned. When the base visibility changes, the container's TransparentControls is
        ' reset to Nothing, because the set of hidden transparent labels has changed.
        Dim changed = MyBase.Visible <> isShown
        MyBase.Visible = isShown
        If changed Then
            Dim parentContainer As IVB6ControlContainer = TryCast(Me.Container, IVB6ControlContainer)
            ' TryCast yields Nothing when the container does not implement IVB6ControlContainer,
            ' and in that case nothing is reset.
            If parentContainer IsNot Nothing Then parentContainer.TransparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The getter always returns True. The setter silently accepts True and passes only False to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Label_WordWrap)> _
    Public Overloads Property WordWrap() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, "The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception.")
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Caption() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' The value goes through VB6Utils.SetCaption before reaching the base Text. When the
            ' text changes, OnTextChanged re-evaluates visibility, so clearing the caption of a
            ' Transparent label hides it at once.
            MyBase.Text = VB6Utils.SetCaption(value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            ' Both Inherit and No read as False, so a label that inherits right-to-left from its
            ' parent still reports False until True is assigned.
            Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = Functions.IIF(Of Windows.Forms.RightToLeft)(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' Left and Top pass False as the third argument and Width and Height pass True; Move
            ' uses the same flags, so values read here and passed to Move convert the same way.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            ' The extra False argument to FromPixelY and ToPixelY is passed identically by Top,
            ' Height and Move.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so passing it explicitly behaves as omitting it.
    ''' Omitted values are read back through the shadowed properties in container units and
    ''' converted again. All four values go to a single SetBounds call rather than four separate
    ''' property assignments.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        Me.SetBounds( _
            VB6Utils.ToPixelX(Me, left, False), _
            VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), _
            VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Zero brings the label to the front; every other value, negatives included, sends it to the
    ''' back.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            ' A Font cannot be modified, so the setter builds a new one that keeps the current
            ' size and style and replaces only the name. An unchanged name skips the allocation.
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            If value <> FontName Then MyBase.Font = New Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            ' Same pattern as FontName: a new Font with the old name and style, built only when
            ' the size differs.
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> FontSize Then MyBase.Font = New Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontBold() As Boolean
        Get
            ' The style getters read the current Font; the setters pass a single FontStyle flag
            ' and its new state to VB6Utils.SetVB6FontStyle.
            Return Me.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' m_MousePointer and m_MouseIcon are always passed to VB6Utils.SetMouseCursor together. Each
    ''' setter passes its new value alongside the stored value of the other property, and stores its
    ''' own value only after that call returns.
    ''' </summary>
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <System.ComponentModel.DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return CType(m_MousePointer, VBRUN.MousePointerConstants)
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Bitmap
    ''' <summary>
    ''' Nothing is the designer default, so an unset icon is not serialized.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <System.ComponentModel.DefaultValue(GetType(Bitmap), Nothing)> _
    Public Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

#End Region

#Region "System.ComponentModel.Component"

    ''' <summary>
    ''' Change is raised by name through VB6EventDispatcher, not with RaiseEvent.
    ''' </summary>
    Public Event Change As VB6EventHandler
    ''' <summary>
    ''' The base handler runs first so TextChanged subscribers see the new text. Visibility is then
    ''' recomputed, because an empty caption can make a transparent label disappear, and DataChanged
    ''' is set before Change is raised. Every text change sets DataChanged, including ones made
    ''' through BoundValue.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        SetControlVisibility()
        DataChanged = True
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#End Region

#Region "System.Windows.Forms.Control"

    Public Event Click As VB6EventHandler
    ''' <summary>
    ''' Click is raised from MouseClick after the base handler has run.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Event MouseDown As VB6MouseEventHandler
    ''' <summary>
    ''' The mouse overrides hand the base MouseEventArgs and the VB6 event name to
    ''' VB6Utils.DispatchMouseEvent, which raises the VB6-signature event.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            ' No tooltip text is stored in this class; both accessors delegate to VB6Utils.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property


#End Region

#Region "Data Binding"

    ''' <summary>
    ''' Set to True by OnTextChanged and cleared only when something assigns False through
    ''' DataChanged.
    ''' </summary>
    Private m_DataChanged As Boolean = False

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    Private m_DataField As String = ""
    <System.ComponentModel.Category("Data")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            ' The field is assigned before VB6Utils.SetDataField is called with the control, so
            ' that call sees the new value; Functions.FixNullString is applied to the input first.
            m_DataField = Functions.FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    Private m_DataFormat As VB6StdDataFormat
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter never returns Nothing. Assigning Nothing makes the
            ' next read create a fresh default VB6StdDataFormat.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    Private m_DataMember As String = ""
    <System.ComponentModel.Category("Data")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = Functions.FixNullString(value)
            ' DataMember and DataSource both call SetRealDataSource with the current source and
            ' member plus the field m_RealDataSource, so either assignment order re-resolves the
            ' binding.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing
    <System.ComponentModel.Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Data")> _
    <System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    <System.ComponentModel.TypeConverter(GetType(DataSourceConverter))> _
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
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' The stored string is whatever VB6Utils.SetDataFormatValues returns, not necessarily
            ' the raw input.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    Private m_RealDataSource As IVB6DataSource = Nothing
    ''' <summary>
    ''' Private, so it is reachable only through IVB6BoundControl.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the base Text as an Object. The setter converts the value with
    ''' ValueToBoundProperty(Of String) and writes Text directly, bypassing SetCaption; the write
    ''' still runs OnTextChanged, setting DataChanged and raising Change.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

#End Region

#Region "Context Sensitive Help"

    ''' <summary>
    ''' Both help IDs are only stored; they are read when ShowWhatsThis or OnHelpRequested passes
    ''' them to VB6Utils together with App6.HelpFile.
    ''' </summary>
    Private m_HelpContextID As Integer
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Reading Me.Handle creates the window handle if it does not exist yet.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The base handler, and so any HelpRequested subscribers, runs only when VB6Utils.ShowHelp
    ''' returns False.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "OLE Drag & Drop"

    ''' <summary>
    ''' None of the OLE events is raised with RaiseEvent in this class; the drag overrides below
    ''' hand their arguments to VB6Utils.
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <System.ComponentModel.Category("Behavior")> _
    Public Shadows Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' Any mode other than vbOLEDropNone turns on AllowDrop, and the OnDrag overrides below
            ' only fire while it is on.
            m_OLEDropMode = value
            MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        ' Delegates the whole drag operation, with this label as the source, to
        ' VB6Utils.StartOLEDragDrop.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    ''' <summary>
    ''' Enter and Over go to the same dispatcher and differ only in the state constant passed.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' The base DragLeave supplies plain EventArgs, so a DragEventArgs is built with no data,
        ' zero key state and coordinates, and All for both allowed and current effects, giving the
        ' dispatcher the same argument type with the state vbLeave.
        Dim dragEventArguments As System.Windows.Forms.DragEventArgs = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, dragEventArguments, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' The drop goes to DispatchOLEDragDropEvent after the base handler has run.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "Statements Not Supported by .NET"

    ''' <summary>
    ''' Always reads Nothing; only assigning Nothing passes without a call to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Shadows Property DragIcon() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Always reads vbManual; any other value is passed to VB6Errors.UnsupportedMember.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    Public Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Every call reaches VB6Errors.UnsupportedMember whatever action is given.
    ''' </summary>
    <System.Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
     <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' These events are declared but never raised anywhere in this class, so attached handlers are
    ''' never invoked.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
     <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
     <System.Obsolete("DragDrop event isn't supported.")> _
     Public Event DragDrop As VB6DragDropEventHandler

    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    <Obsolete("DragOver event isn't supported.")> _
    Public Event DragOver As VB6DragOverEventHandler

    ''' <summary>
    ''' Nothing and the empty string both count as empty and are accepted without a call to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkItem)> _
    Public Property LinkItem() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' Always reads 0; only 0 is accepted.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkTimeout)> _
    Public Property LinkTimeout() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' The command argument is ignored and every call reaches VB6Errors.UnsupportedMember.
    ''' </summary>
    <Obsolete("The LinkExecute method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkExecute)> _
    Public Sub LinkExecute(ByVal command As String)
        VB6Errors.UnsupportedMember(Me, "The LinkExecute method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("The LinkPoke method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkPoke)> _
    Public Sub LinkPoke()
        VB6Errors.UnsupportedMember(Me, "The LinkPoke method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("The LinkRequest method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkRequest)> _
    Public Sub LinkRequest()
        VB6Errors.UnsupportedMember(Me, "The LinkRequest method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("The LinkSend method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkSend)> _
    Public Sub LinkSend()
        VB6Errors.UnsupportedMember(Me, "The LinkSend method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' Same rule as LinkTimeout: reads 0, and any non-zero value goes to
    ''' VB6Errors.UnsupportedMember.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkMode)> _
    Public Property LinkMode() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' Same rule as LinkItem: reads the empty string and accepts only Nothing or empty.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)> _
    Public Shadows Property LinkTopic() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' The Link events, like DragDrop and DragOver, are declared but never raised in this class.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkClose)> _
    <Obsolete("The LinkClose event isn't supported.")> _
    Public Event LinkClose As VB6EventHandler

    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    <Obsolete("The LinkError event isn't supported.")> _
    Public Event LinkError As VB6ByrefShortEventHandler

    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)> _
    <Obsolete("The LinkNotify event isn't supported.")> _
    Public Event LinkNotify As VB6EventHandler

    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)> _
    <Obsolete("The LinkOpen event isn't supported.")> _
    Public Event LinkOpen As VB6ByrefShortEventHandler

#End Region

End Class
