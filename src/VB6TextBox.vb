' Wraps the Windows Forms TextBox so that programs written against the older VB TextBox surface
' keep working. It does this by translating that surface's constants, units and events onto the
' base control. Appearance and BorderStyle live in two fields that SetBorderStyle combines into
' one base border style. Positions pass through the VB6Utils pixel converters, and base overrides
' re-raise events by name through VB6EventDispatcher or the VB6Utils dispatch helpers. Text
' changes set DataChanged, and the bound value is pushed to the resolved data source when focus
' leaves. Automatic OLE drag and drop moves or copies the selected text, while the Drag and Link
' members return neutral values and report other input through VB6Errors.UnsupportedMember.
Imports VBRUN
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

''' <summary>
''' The attribute arguments make Text the default member, list IMEMode and LinkTopic as ignored, and
''' pair Locked with ReadOnly and PasswordChar with the Char-typed PasswordChar_ below, matching the
''' wrapper properties this class defines.
''' </summary>
<VB6Object("VB.TextBox", DefaultMember:="Text", IgnoreMembers:="IMEMode|LinkTopic", TranslateProperties:="Locked=ReadOnly,PasswordChar=PasswordChar_")>
<DefaultEvent("Change")>
Public Class VB6TextBox
    Inherits TextBox
    Implements IVB6Control
    Implements IVB6BoundControl

#Region "Private Variables"
    ''' <summary>
    ''' Neither field alone decides the visible border: SetBorderStyle reads both, so each setter
    ''' stores its field and then recomputes MyBase.BorderStyle.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants
    Private m_BorderStyle As VB6BorderStyleConstants
#End Region

    ''' <summary>
    ''' No SetBorderStyle call is made here because the base TextBox already starts with Fixed3D,
    ''' which is what SetBorderStyle would produce for ThreeD with FixedSingle.
    ''' </summary>
    Public Sub New()
        m_Appearance = VB6AppearanceConstants.ThreeD
        m_BorderStyle = VB6BorderStyleConstants.FixedSingle

        ' Fields declared in later regions are initialised here so that every property starts at
        ' the value its DefaultValue attribute states.
        m_MousePointer = MousePointerConstants.vbDefault
        m_DataChanged = False
        m_DataField = ""
        m_DataMember = ""
        m_DataSource = Nothing
        m_DataFormatValues = ""
        m_RealDataSource = Nothing

        ' The OLE modes are written to their fields directly, bypassing the OLEDropMode setter, so
        ' AllowDrop keeps the base default of False until OLEDropMode is assigned.
        m_OLEDragMode = OLEDragConstants.vbOLEDragManual
        m_OLEDropMode = OLEDropConstants.vbOLEDropNone
    End Sub

#Region "Appearance"
    ''' <summary>
    ''' TextAlign has only three values, so the getter's Else branch is reached only for Center. The
    ''' setter sends any constant outside the three known ones to VB6Errors.InvalidPropertyValue.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Alignment As AlignmentConstants
        Get
            Select Case TextAlign
                Case HorizontalAlignment.Left
                    Return AlignmentConstants.vbLeftJustify
                Case HorizontalAlignment.Right
                    Return AlignmentConstants.vbRightJustify
                Case Else
                    Return AlignmentConstants.vbCenter
            End Select
        End Get
        Set(value As AlignmentConstants)
            Select Case value
                Case AlignmentConstants.vbLeftJustify
                    TextAlign = HorizontalAlignment.Left
                Case AlignmentConstants.vbRightJustify
                    TextAlign = HorizontalAlignment.Right
                Case AlignmentConstants.vbCenter
                    TextAlign = HorizontalAlignment.Center
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The setter first checks that the value is Flat or ThreeD. It then recomputes the base border
    ''' only when the value actually changes, so assigning the current value touches nothing.
    ''' </summary>
    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(VB6AppearanceConstants), "1")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> value Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base BorderStyle with a two-value constant set; the base property is still
    ''' written, but only through SetBorderStyle.
    ''' </summary>
    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(VB6BorderStyleConstants), "1")>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives None whenever BorderStyle is None, whatever Appearance is; otherwise Flat gives
    ''' FixedSingle and ThreeD gives Fixed3D. For example, FixedSingle with Flat yields a
    ''' single-line border.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            If Appearance = VB6AppearanceConstants.Flat Then
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub

    ''' <summary>
    ''' Locked is a plain alias of ReadOnly, keeping no state of its own.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Locked As Boolean
        Get
            Return Me.ReadOnly
        End Get
        Set(value As Boolean)
            Me.ReadOnly = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property SelLength As Integer
        Get
            Return SelectionLength
        End Get
        Set(value As Integer)
            SelectionLength = value
        End Set
    End Property

    ''' <summary>
    ''' SelStart and SelLength map straight onto SelectionStart and SelectionLength, measured in
    ''' characters from zero.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property SelStart As Integer
        Get
            Return SelectionStart
        End Get
        Set(value As Integer)
            ' The setter moves the caret, scrolls it into view and then collapses the selection to
            ' zero length. For example, with characters 2 to 5 selected, assigning 10 leaves the
            ' caret at 10 with nothing selected.
            SelectionStart = value
            ScrollToCaret()
            SelectionLength = 0
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property SelText As String
        Get
            Return SelectedText
        End Get
        Set(value As String)
            ' Assigning SelectedText replaces the current selection, or inserts at the caret when
            ' nothing is selected.
            SelectedText = Functions.FixNullString(value)
        End Set
    End Property

    ''' <summary>
    ''' Overridden because the base TextBox enforces MaxLength only on typed input, not on code that
    ''' assigns Text.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            ' With MaxLength 5, "abcdefgh" is stored as "abcde"; a MaxLength of 0 skips truncation
            ' entirely.
            If MaxLength > 0 AndAlso value.Length > MaxLength Then
                value = value.Remove(MaxLength)
            End If
            MyBase.Text = value
        End Set
    End Property

    <DefaultValue(GetType(ScrollBarConstants), "0")>
    <Category("Appearance")>
    <Localizable(True)>
    Public Shadows Property ScrollBars As ScrollBarConstants
        Get
            ' Both is the only ScrollBars value left after None, Horizontal and Vertical, so the
            ' getter returns vbBoth for it.
            Select Case MyBase.ScrollBars
                Case System.Windows.Forms.ScrollBars.None
                    Return ScrollBarConstants.vbSBNone
                Case System.Windows.Forms.ScrollBars.Horizontal
                    Return ScrollBarConstants.vbHorizontal
                Case System.Windows.Forms.ScrollBars.Vertical
                    Return ScrollBarConstants.vbVertical
                Case Else
                    Return ScrollBarConstants.vbBoth
            End Select
        End Get
        Set(value As ScrollBarConstants)
            Select Case value
                Case ScrollBarConstants.vbSBNone
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.None
                Case ScrollBarConstants.vbHorizontal
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
                Case ScrollBarConstants.vbVertical
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
                Case ScrollBarConstants.vbBoth
                    MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Both
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' Word wrap is on with no bars or a vertical bar alone; with a horizontal bar, or both bars,
            ' lines stay unwrapped so horizontal scrolling has something to scroll.
            WordWrap = (MyBase.ScrollBars = System.Windows.Forms.ScrollBars.None OrElse MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical)
        End Set
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' Change follows every change to the base text, whether typed, pasted or assigned through
    ''' Text, SelText or BoundValue.
    ''' </summary>
    Public Event Change As VB6EventHandler

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        ' Base handlers run first; DataChanged is set before Change is raised, so a Change handler
        ' already sees the control as modified.
        MyBase.OnTextChanged(e)
        DataChanged = True
        VB6EventDispatcher.Raise(Me, NameOf(Change))
    End Sub
#End Region

#Region "Behavior"
    ''' <summary>
    ''' String-typed view of the mask character: the null character, which turns masking off, is
    ''' reported as an empty string.
    ''' </summary>
    <Browsable(False)>
    Public Shadows Property PasswordChar As String
        Get
            If Asc(MyBase.PasswordChar) = 0 Then
                Return ""
            Else
                Return MyBase.PasswordChar
            End If
        End Get
        Set(value As String)
            value = Functions.FixNullString(value)
            ' Only the first character is used, so "*ab" masks with '*'. An empty string stores
            ' the null character and shows plain text.
            If value.Length > 0 Then
                MyBase.PasswordChar = value.Chars(0)
            Else
                MyBase.PasswordChar = ControlChars.NullChar
            End If
        End Set
    End Property

    ''' <summary>
    ''' Char-typed twin of PasswordChar, used for designer serialization with a null-character
    ''' default and hidden from the editor's member lists.
    ''' </summary>
    <DefaultValue(ControlChars.NullChar)>
    <Category("Behavior")>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property PasswordChar_ As Char
        Get
            Return MyBase.PasswordChar
        End Get
        Set(value As Char)
            MyBase.PasswordChar = value
        End Set
    End Property

#End Region

#Region "Properties"
    ''' <summary>
    ''' Exposes the base Name through the component interface; reading and writing go straight to
    ''' the base property.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Computed by VB6Utils.GetControlIndex on every read rather than stored, so the value
            ' follows the control's current membership.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
#End Region

#Region "Events"
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' The base Validating handlers run first, and the same CancelEventArgs object is then handed
    ''' to VB6Utils.DispatchValidate.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Position"
    ''' <summary>
    ''' Left, Top, Width and Height convert between pixels and the caller's units through VB6Utils.
    ''' Each getter passes the same flags as its setter, so a value read back matches the value
    ''' assigned, allowing for rounding.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument. Because of that, passing Single.MinValue
    ''' explicitly also means "keep the current value".
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' Omitted values are read through the shadowed properties, so they come back in the same
        ' units as left before being turned into pixels again.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' A single SetBounds call applies position and size together rather than four separate
        ' property writes.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Position 0 brings the control to the front, and any other value, such as 1 or -1, sends it
    ''' to the back.
    ''' </summary>
    Public Sub ZOrder(Optional position As Integer = 0)
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub
#End Region

#Region "Font"
    ''' <summary>
    ''' Font objects cannot be changed in place, so FontName and FontSize build a new Font that
    ''' keeps the other two attributes. The font is rebuilt only when the value differs from the
    ''' current one.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            If value <> FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Bold, Italic, Strikethru and Underline getters read the current Font directly, while
    ''' each setter hands its one style flag and on/off value to VB6Utils.SetVB6FontStyle.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property
#End Region

#Region "Mouse"
    ''' <summary>
    ''' MousePointer and MouseIcon together decide the cursor. Each setter passes its new value
    ''' together with the other field's current value to SetMouseCursor, and stores its own value
    ''' afterwards.
    ''' </summary>
    Private m_MousePointer As MousePointerConstants

    <Browsable(False)>
    <DefaultValue(GetType(MousePointerConstants), "0")>
    Public Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Bitmap

    <Browsable(False)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Bitmap), Nothing)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Event Click As VB6EventHandler

    ''' <summary>
    ''' This fires only for mouse clicks, because OnMouseClick is not raised for keyboard
    ''' activation.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    Public Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' KeyDown and KeyUp forward KeyCode converted to Integer; KeyCode carries the key without the
    ''' modifier bits.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), CInt(e.KeyCode))
    End Sub

    Public Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), CInt(e.KeyCode))
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' KeyPress passes the whole KeyPressEventArgs, unlike KeyDown and KeyUp which pass only a
        ' key code.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    Public Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' MouseDown, MouseUp and MouseMove all let base handlers run first and then forward the
    ''' original MouseEventArgs with the event name.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Public Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Public Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub
#End Region

#Region "ToolTip"
    ''' <summary>
    ''' No field backs the tooltip; both directions are delegated to VB6Utils.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property
#End Region

#Region "Focus"
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' Reading Handle forces creation of the window handle if the control has none yet.
            Return Me.Handle.ToInt32
        End Get
    End Property

    Public Sub SetFocus()
        ' The Boolean result of Focus is discarded, so a failed focus attempt goes unreported.
        Me.Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler

    ''' <summary>
    ''' GotFocus and LostFocus are raised after the base focus handlers have run.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Only RightToLeft.Yes reads as True, so an inherited setting reads as False.
            ' Assigning False writes No, replacing Inherit.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(value As Boolean)
            MyBase.RightToLeft = Functions.IIF(Of System.Windows.Forms.RightToLeft)(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property
#End Region

#Region "Data"
    ''' <summary>
    ''' The data fields hold the binding description; m_RealDataSource is the resolved source that
    ''' receives updates on Leave.
    ''' </summary>
    Private m_DataChanged As Boolean
    Private m_DataField As String
    Private m_DataFormat As VB6StdDataFormat
    Private m_DataMember As String
    Private m_DataSource As Object
    Private m_DataFormatValues As String
    Private m_RealDataSource As IVB6DataSource

    ''' <summary>
    ''' OnTextChanged sets DataChanged to True. Within this class only the constructor clears it, so
    ''' any reset to False comes through this setter.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(value As String)
            ' After the field is stored, VB6Utils.SetDataField is called with the whole control so
            ' that it works from the new value.
            m_DataField = Functions.FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The format object is created on first read, so the getter never returns Nothing,
            ' even right after Nothing has been assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
            Return m_DataFormat
        End Get
        Set(value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(value As String)
            ' DataMember and DataSource each recompute the resolved source from both current
            ' values, so they can be assigned in either order.
            m_DataMember = Functions.FixNullString(value)
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    ''' <summary>
    ''' The Editor and TypeConverter attributes supply the designer's picker and conversion for this
    ''' Object-typed property.
    ''' </summary>
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <TypeConverter(GetType(DataSourceConverter))>
    <Category("Data")>
    <DefaultValue(GetType(Object), Nothing)>
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue("")>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(value As String)
            ' The stored value is whatever VB6Utils.SetDataFormatValues returns, not necessarily
            ' the string passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Implemented privately, so the resolved source is reachable only through the IVB6BoundControl
    ''' interface.
    ''' </summary>
    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Text
        End Get
        Set(value As Object)
            ' The value goes through the Text setter, so MaxLength truncation applies. Loading a
            ' different value from the source also raises Change and sets DataChanged.
            Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    ''' <summary>
    ''' The value is written back when focus leaves the control, not on each keystroke. Nothing is
    ''' sent while no source has been resolved.
    ''' </summary>
    Private Sub BoundPropertyChanged(sender As Object, e As EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub
#End Region

#Region "HelpContextID"
    Private m_HelpContextID As Integer

    <DefaultValue(0)>
    <Localizable(True)>
    <Category("Help")>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property
#End Region

#Region "WhatsThisHelpID"
    Private m_WhatsThisHelpID As Integer

    <Localizable(True)>
    <DefaultValue(0)>
    <Category("Help")>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' The help file comes from VB6Methods.App6, and both help IDs are passed to
        ' VB6Utils.ShowWhatsThisHelp.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base HelpRequested handling runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "VB6 Drag & Drop"
    ''' <summary>
    ''' DragIcon always reads as Nothing. Assigning Nothing is accepted silently; any other image is
    ''' reported through VB6Errors.UnsupportedMember.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DragIcon As Image
        Get
            Return Nothing
        End Get
        Set(value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' DragMode always reads as vbManual, and only vbManual is accepted without a report.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    Public Property DragMode As DragModeConstants
        Get
            Return DragModeConstants.vbManual
        End Get
        Set(value As DragModeConstants)
            If value <> DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Sub Drag(Optional action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' DragDrop and DragOver shadow the base events of the same names, and no code in this class
    ''' raises either of them.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    <Obsolete("DragDrop event isn't supported.")>
    <Browsable(False)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    <Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler
#End Region

#Region "OLE Drag & Drop"
    ''' <summary>
    ''' Only plain text is offered, and only when something is selected. An empty selection leaves
    ''' the DataObject with no formats, which makes Control_MouseMove abandon the drag.
    ''' </summary>
    Private Sub AutomaticDragStart(data As System.Windows.Forms.DataObject)
        If SelectedText.Length > 0 Then
            data.SetData(DataFormats.Text, SelectedText)
        End If
    End Sub

    Private Sub AutomaticDragEnd(effect As DragDropEffects)
        ' On a Move the source selection is deleted after the drop. It still marks the dragged
        ' text because AllowDrop was off, so the text cannot be dropped back into this control.
        If effect = DragDropEffects.Move Then
            SelectedText = ""
        End If
    End Sub

    Private Sub AutomaticDragOver(e As DragEventArgs, state As DragOverConstants)
        If VB6Utils.IsDesignMode Then Return
        ' The effect is set only for text data whose source allows Copy or Move; otherwise
        ' e.Effect is left untouched. For example, a source allowing only Copy gets Copy, and Copy
        ' plus Move without CTRL gets Move.
        If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.Text, True) AndAlso (e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Move)) <> 0 Then
            ' Bit 8 of KeyState is the CTRL key: holding it copies when the source allows copying,
            ' as does a source not allowing Move; otherwise the text is moved.
            If ((e.KeyState And 8) <> 0 AndAlso (e.AllowedEffect And DragDropEffects.Copy) <> 0) OrElse (e.AllowedEffect And DragDropEffects.Move) = 0 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub AutomaticDragDrop(e As DragEventArgs)
        If VB6Utils.IsDesignMode Then Return
        If e.Data.GetDataPresent(DataFormats.Text, True) Then
            ' Dropped text replaces the current selection or goes in at the caret; the mouse
            ' position of the drop is not used.
            SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
        End If
    End Sub

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' OLEDragMode is only stored here; Control_MouseMove reads it to decide whether to start an
    ''' automatic drag.
    ''' </summary>
    Private m_OLEDragMode As OLEDragConstants
    <Localizable(True)>
    <DefaultValue(GetType(OLEDragConstants), "0")>
    <Category("Behavior")>
    Public Property OLEDragMode As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property

    Private m_OLEDropMode As OLEDropConstants
    <DefaultValue(GetType(OLEDropConstants), "0")>
    <Category("Behavior")>
    <Localizable(True)>
    Public Property OLEDropMode As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than none turns AllowDrop on, so manual and automatic modes both
            ' receive drag events.
            AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ''' <summary>
    ''' Handles the base MouseMove event, separately from the OnMouseMove override that raises the
    ''' wrapper's MouseMove event.
    ''' </summary>
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If OLEDragMode = OLEDragConstants.vbOLEDragAutomatic Then
            ' A drag starts only once the pointer leaves the client area with a button held. For
            ' example, a point at (-3, 10) while the left button is down starts one, while
            ' movement inside the box keeps normal text selection.
            If Not ClientRectangle.Contains(e.Location) AndAlso e.Button <> MouseButtons.None Then
                Dim Data As New System.Windows.Forms.DataObject()

                AutomaticDragStart(Data)

                If Data.GetFormats.Length = 0 Then Return

                Dim wasAllowed As Boolean = AllowDrop
                ' Drops on this control are switched off for the duration, and DoDragDrop blocks
                ' until the drop ends. The previous AllowDrop value is then restored before the
                ' Move result is applied.
                AllowDrop = False

                Dim Result As DragDropEffects = DoDragDrop(Data, DragDropEffects.Copy Or DragDropEffects.Move)

                AllowDrop = wasAllowed

                AutomaticDragEnd(Result)
            End If
        End If
    End Sub

    Public Sub OLEDrag()
        ' Starting a drag manually is delegated entirely to VB6Utils.StartOLEDragDrop.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        ' In design mode the method returns before the base call, so the base DragEnter event is
        ' not raised either.
        If VB6Utils.IsDesignMode Then Return
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        If VB6Utils.IsDesignMode Then Return
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        If VB6Utils.IsDesignMode Then Return
        MyBase.OnDragLeave(e)
        ' Leave has no DragEventArgs of its own, so one is built with no data, zero key state and
        ' coordinates, and All effects. In automatic mode this makes AutomaticDragOver do nothing,
        ' because it requires non-Nothing data.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' Automatic mode sets the effect itself; manual mode hands the event and its state to
    ''' VB6Utils.DispatchOLEDragOverEvent.
    ''' </summary>
    Private Sub ProcessDragOver(e As DragEventArgs, state As DragOverConstants)
        If VB6Utils.IsDesignMode Then Return
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        ' In automatic mode the base method is not called, so the base DragDrop event is raised
        ' only in manual mode. The design-mode check is made inside AutomaticDragDrop.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub
#End Region

#Region "LinkItem"
    ''' <summary>
    ''' The Link properties read as empty or zero. Assigning an empty string or zero passes
    ''' silently, and anything else goes to VB6Errors.UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.LinkItem)>
    <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LinkItem As String
        Get
            Return ""
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.LinkTimeout)>
    <Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LinkTimeout As Short
        Get
            Return 0
        End Get
        Set(value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.LinkExecute)>
    <Obsolete("The LinkExecute method isn't supported. Invoking this method throws an exception.")>
    Public Sub LinkExecute(command As String)
        VB6Errors.UnsupportedMember(Me, "The LinkExecute method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.LinkPoke)>
    <Obsolete("The LinkPoke method isn't supported. Invoking this method throws an exception.")>
    Public Sub LinkPoke()
        VB6Errors.UnsupportedMember(Me, "The LinkPoke method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.LinkRequest)>
    <Obsolete("The LinkRequest method isn't supported. Invoking this method throws an exception.")>
    Public Sub LinkRequest()
        VB6Errors.UnsupportedMember(Me, "The LinkRequest method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.LinkSend)>
    <Obsolete("The LinkSend method isn't supported. Invoking this method throws an exception.")>
    Public Sub LinkSend()
        VB6Errors.UnsupportedMember(Me, "The LinkSend method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.LinkMode)>
    <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LinkMode As Short
        Get
            Return 0
        End Get
        Set(value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)>
    <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LinkTopic As String
        Get
            Return ""
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
        End Set
    End Property

    ''' <summary>
    ''' LinkClose, LinkError, LinkNotify and LinkOpen are declared but never raised anywhere in this
    ''' class.
    ''' </summary>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkClose)>
    <Obsolete("The LinkClose event isn't supported.")>
    Public Event LinkClose As VB6EventHandler

    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.LinkError)>
    <Obsolete("The LinkError event isn't supported.")>
    Public Event LinkError As VB6ByrefShortEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)>
    <Obsolete("The LinkNotify event isn't supported.")>
    <Browsable(False)>
    Public Event LinkNotify As VB6EventHandler

    <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)>
    <Obsolete("The LinkOpen event isn't supported.")>
    <Browsable(False)>
    Public Event LinkOpen As VB6ByrefShortEventHandler
#End Region

End Class
