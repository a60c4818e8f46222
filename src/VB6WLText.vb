Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library.Events

''' <summary>
''' Represents the Microsoft WLess Custom Controls 1.0 Text control.
''' </summary>
<VB6Object("MSWLess.WLText", DefaultMember:="Text", _
           IgnoreMembers:="IMEMode", _
           TranslateProperties:="Locked=ReadOnly,PasswordChar=PasswordChar_")> _
<DefaultEvent("Change")> _
Public Class VB6WLText
    Inherits TextBox
    Implements IVB6Control
    Implements IVB6BoundControl

    '-----------------------------------------------------------------------------
    ' private variables
    '-----------------------------------------------------------------------------

    Private m_Appearance As MSWLess.AppearanceConstants = MSWLess.AppearanceConstants.wl3D
    Private m_BorderStyle As MSWLess.BorderStyleConstants = MSWLess.BorderStyleConstants.wlFixedSingle
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault
    Private m_MouseIcon As Bitmap

    ''' <summary>
    ''' Set by any text change, and cleared only by assignment.
    ''' </summary>
    Private m_DataChanged As Boolean = False
    Private m_DataField As String = ""
    Private m_DataFormat As VB6StdDataFormat
    Private m_DataMember As String = ""
    Private m_DataSource As Object = Nothing
    Private m_DataFormatValues As String = ""
    ''' <summary>
    ''' Resolved from DataSource and DataMember, and used for writes on Leave.
    ''' </summary>
    Private m_RealDataSource As IVB6DataSource = Nothing

    '-----------------------------------------------------------------------------
    ' IVB6Control interface
    '-----------------------------------------------------------------------------

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' Computed on every read from the control's current position among its siblings, not
            ' stored.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            ' Moving to a new container is delegated, so Parent and Container reflect the change
            ' afterwards.
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    '-----------------------------------------------------------------------------
    ' VB6 properties
    '-----------------------------------------------------------------------------

    ''' <summary>
    ''' Gets or sets the alignment of a text or picture in a control.
    ''' </summary>
    ''' <remarks>
    ''' This property is mapped to the
    ''' <see cref="TextBoxBase.TextAlign">TextAlign</see> property of the underlying TextBox control.
    ''' <ul>
    ''' <li>0 - wlLeftJustify</li>
    ''' <li>1 - wlRightJustify (constant value added by this class)</li>
    ''' <li>2 - wlCenter (constant value added by this class)</li>
    ''' </ul>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Alignment() As MSWLess.AlignmentTextConstants
        Get
            ' The base alignment is mapped back to the legacy constants.
            Select Case MyBase.TextAlign
                Case HorizontalAlignment.Left : Return MSWLess.AlignmentTextConstants.wlLeftJustify
                Case HorizontalAlignment.Right : Return MSWLess.AlignmentTextConstants.wlRightJustify
                Case HorizontalAlignment.Center : Return MSWLess.AlignmentTextConstants.wlCenter
            End Select
        End Get
        Set(ByVal Value As MSWLess.AlignmentTextConstants)
            Select Case Value
                Case MSWLess.AlignmentTextConstants.wlLeftJustify : MyBase.TextAlign = HorizontalAlignment.Left
                Case MSWLess.AlignmentTextConstants.wlRightJustify : MyBase.TextAlign = HorizontalAlignment.Right
                Case MSWLess.AlignmentTextConstants.wlCenter : MyBase.TextAlign = HorizontalAlignment.Center
                ' Any value outside the three constants is reported as an invalid property value.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines whether text in a control is displayed with or without a 3-D appearance.
    ''' </summary>
    <Localizable(True), Category("Appearance"), DefaultValue(GetType(MSWLess.AppearanceConstants), "1")> _
    Public Property Appearance() As MSWLess.AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal Value As MSWLess.AppearanceConstants)
            ' Only wl3D and wlFlat are valid. The border is recomputed only when the value
            ' actually changes.
            If Value <> MSWLess.AppearanceConstants.wl3D AndAlso Value <> MSWLess.AppearanceConstants.wlFlat Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> Value Then
                m_Appearance = Value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the border style for the control.
    ''' </summary>
    <Localizable(True), Category("Appearance"), DefaultValue(GetType(MSWLess.BorderStyleConstants), "1")> _
    Public Shadows Property BorderStyle() As MSWLess.BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As MSWLess.BorderStyleConstants)
            ' Only wlFixedSingle and wlNone are valid. The base border is updated only on a real
            ' change.
            If Value <> MSWLess.BorderStyleConstants.wlFixedSingle AndAlso _
                Value <> MSWLess.BorderStyleConstants.wlNone Then

                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            If m_BorderStyle <> Value Then
                m_BorderStyle = Value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recomputes the base border from both legacy properties, so the Appearance and BorderStyle
    ''' setters both call it. wlNone always gives no border. Otherwise Appearance
    ''' decides: wlFlat gives FixedSingle and wl3D gives Fixed3D.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = MSWLess.BorderStyleConstants.wlNone Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            If Appearance = MSWLess.AppearanceConstants.wlFlat Then
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns or sets a value that determines the shape of the mouse pointer when it's over a particular part of an object at run time.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="Control.Cursor">Cursor</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False), DefaultValue(GetType(MSWLess.MousePointerConstants), "0")> _
    Public Shadows Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MSWLess.MousePointerConstants)
            ' The cursor depends on both the pointer and the icon. The helper gets the new pointer
            ' plus the current icon before the field is updated.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets a custom mouse icon.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="Control.Cursor">Cursor</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False), DefaultValue(GetType(Bitmap), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Shadows Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Bitmap)
            ' Same rule as MousePointer: the new icon is combined with the current pointer before
            ' it is stored.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether a control automatically provides scroll bars and wraps text.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ScrollBars() As MSWLess.ScrollBarsConstants
        Get
            Select Case MyBase.ScrollBars
                Case System.Windows.Forms.ScrollBars.Both : Return MSWLess.ScrollBarsConstants.wlBoth
                Case System.Windows.Forms.ScrollBars.Horizontal : Return MSWLess.ScrollBarsConstants.wlHorizontal
                Case System.Windows.Forms.ScrollBars.None : Return MSWLess.ScrollBarsConstants.wlNoScrollBars
                Case System.Windows.Forms.ScrollBars.Vertical : Return MSWLess.ScrollBarsConstants.wlVertical
            End Select
        End Get
        Set(ByVal Value As MSWLess.ScrollBarsConstants)
            Select Case Value
                Case MSWLess.ScrollBarsConstants.wlBoth : MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Both
                Case MSWLess.ScrollBarsConstants.wlHorizontal : MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
                Case MSWLess.ScrollBarsConstants.wlNoScrollBars : MyBase.ScrollBars = System.Windows.Forms.ScrollBars.None
                Case MSWLess.ScrollBarsConstants.wlVertical : MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
                ' Any value outside the four constants is reported as an invalid property value.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select

            ' WordWrap is turned on with no scroll bars or a vertical one. With wlHorizontal or
            ' wlBoth it must be off, or a horizontal bar would have nothing to scroll. For example,
            ' wlBoth gives WordWrap False and wlVertical gives True.
            MyBase.WordWrap = MyBase.ScrollBars = System.Windows.Forms.ScrollBars.None OrElse MyBase.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the control.
    ''' </summary>
    ''' <remarks>This replacement control doesn't support a separate object.</remarks>
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Object), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so code using .Object reaches the same members.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' This property isn't supported and always returns nothing.
    ''' </summary>
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    Public Overloads ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always Nothing. Callers must not dereference it.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines whether a bound control has sent changes to its data source.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that binds a control to a specific field when used with a Data control.
    ''' </summary>
    <Category("Data"), DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return (m_DataField)
        End Get
        Set(ByVal Value As String)
            ' Assigning a field re-triggers the binding setup.
            m_DataField = Functions.FixNullString(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    ''' <summary>
    ''' This property is used by unbound controls in conjunction with the DataChanged, DataField, and DataSource properties.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing was
            ' assigned.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat
            End If
            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies which data member to bind to when the DataSource property refers to a DataSet object (an ADO recordset or RDO result set).
    ''' </summary>
    <Category("Data"), DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return (m_DataMember)
        End Get
        Set(ByVal Value As String)
            m_DataMember = Functions.FixNullString(Value)
            ' The real data source is re-resolved from the current DataSource and DataMember
            ' whenever either of them changes.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a value that specifies the object to be used as a source of data.
    ''' </summary>
    <Category("Data"), DefaultValue(GetType(Object), Nothing)> _
    <TypeConverter(GetType(DataSourceConverter))> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Shadows Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As Object)
            m_DataSource = Value
            ' Stored before resolving, because SetRealDataSource reads DataSource back through the
            ' property.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue("")> _
    Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            ' The stored value is whatever SetDataFormatValues returns, which need not equal the
            ' value assigned.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    '-----------------------------------------------------------------------------
    ' IVB6BoundControl interface
    '-----------------------------------------------------------------------------

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Reads and writes go through the shadowed Text, so bound values get the same null
            ' handling and MaxLength truncation as code assignments.
            Return Text
        End Get
        Set(ByVal Value As Object)
            Text = VB6Utils.ValueToBoundProperty(Of String)(Value)
        End Set
    End Property

    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' The data source is written when focus leaves, not on each keystroke. Nothing happens
        ' while no real data source is resolved.
        RealDataSource?.UpdateDataSource(Me)
    End Sub


    '-----------------------------------------------------------------------------
    ' distinct VbWLText properties
    '-----------------------------------------------------------------------------

    ''' <summary>
    ''' Determines whether or not changes can be made to the contents of the text control.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="TextBoxBase.ReadOnly">ReadOnly</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Locked() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the number of characters selected.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            MyBase.SelectionLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns the starting point of the text selected; if no text is selected, it indicates the insertion point.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="TextBoxBase.SelectionStart">SelectionStart</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            ' Setting the start scrolls the caret into view and clears the selection length. Set
            ' SelStart before SelLength, because the reverse order loses the length.
            MyBase.SelectionStart = Value
            MyBase.ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the string containing the currently selected text.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="TextBoxBase.SelectedText">SelectedText</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelText() As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(value As String)
            ' Nothing is normalized before replacing the selection.
            MyBase.SelectedText = Functions.FixNullString(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the text contained in the text control.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="TextBoxBase.Text">Text</see> property of the underlying TextBox control.
    ''' </remarks>
    Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Nothing is normalized before the length check and assignment.
            Value = Functions.FixNullString(Value)
            ' TextBox.MaxLength only limits typing, not text assigned from code, so the legacy
            ' limit is enforced here. For example, MaxLength 5 and "abcdefg" store "abcde". A
            ' MaxLength of 0 means no limit and nothing is cut.
            If MyBase.MaxLength > 0 AndAlso Value.Length > MyBase.MaxLength Then
                Value = Value.Remove(MyBase.MaxLength)
            End If
            MyBase.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Occurs when the contents of a control have changed.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler

    Protected Overrides Sub OnTextChanged(e As System.EventArgs)
        MyBase.OnTextChanged(e)
        ' Every text change marks the control as changed, including assignments from code and
        ' through BoundValue. Code that loads a value from the data source must reset DataChanged
        ' itself if needed.
        DataChanged = True
        ' Raised after the base handler, so TextChanged subscribers on the base control run before
        ' Change.
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Gets or sets a value that controls whether the text control displays characters as the password character or the actual characters.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="TextBox.PasswordChar">PasswordChar</see> property of the underlying TextBox control.
    ''' </remarks>
    <Browsable(False)> _
    Public Overloads Property PasswordChar() As String
        Get
            ' Asc of NullChar is 0, which counts as False here. So "no password character" reads
            ' as an empty string, and any other character is returned as a one-character string.
            If Asc(MyBase.PasswordChar) Then
                Return MyBase.PasswordChar
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            ' Nothing is normalized before the length check.
            Value = Functions.FixNullString(Value)
            ' Only the first character is used. For example, "#x" sets '#'. An empty string clears
            ' masking by setting NullChar.
            If Value.Length > 0 Then
                MyBase.PasswordChar = Value(0)
            Else
                MyBase.PasswordChar = ControlChars.NullChar
            End If
        End Set
    End Property

    ''' <summary>
    ''' The non-VB6-compatible PasswordChar property.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Category("Behavior"), DefaultValue(ControlChars.NullChar)> _
    Public Property PasswordChar_() As Char
        Get
            Return MyBase.PasswordChar
        End Get
        Set(ByVal Value As Char)
            MyBase.PasswordChar = Value
        End Set
    End Property

    ''' <summary>
    ''' Occurs when a control loses the input focus and is about to become invalid.
    ''' </summary>
    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        ' The base Validating runs first, then the legacy Validate event gets the same args, so
        ' either can cancel.
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    '-----------------------------------------------------------------------------
    ' VB6 methods
    '-----------------------------------------------------------------------------

    ''' <summary>
    ''' Returns or sets the horizontal (x-axis) coordinate of the upper-left corner of a control relative to its container.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' The third argument is False for positions and True for sizes, the same as in Width
            ' and Height.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the vertical (y-axis) coordinate of a control relative to its container.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a control's width.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            ' Legacy units are converted to pixels before sizing.
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets a control's height.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            ' Legacy units are converted to pixels before sizing.
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves a control.
    ''' </summary>
    ''' <remarks>TextUnit values only.</remarks>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
                    Optional ByVal width As Single = Single.MinValue, _
                    Optional ByVal height As Single = Single.MinValue)

        '---- use current Top or Height if necessary
        If top = Single.MinValue Then top = Me.Top
        ' Single.MinValue marks an omitted argument and is replaced by the current size in legacy
        ' units. An explicit Single.MinValue is treated the same way. Left is always required.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        '---- call Forms method
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Places a specified object at the front or back of the z-order within its graphical level.
    ''' </summary>
    ''' <param name="position">0 (ZOrderConstants.BringToFront) or 1 (ZOrderConstants.SendToBack)</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front. Any other value, such as 1 or 2, sends it to the
        ' back.
        If position = 0 Then
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Occurs when a user presses and then releases a mouse button over an object.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Occurs when a user presses and releases a mouse button and then presses and releases it again over an object.
    ''' </summary>
    Public Shadows Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses a mouse button.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Button and position are converted by the shared dispatcher for the legacy handler.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a mouse button.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Occurs when the user moves the mouse.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>
    ''' Gets or sets the ToolTip text associated with this control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Occurs when the user presses a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Dispatched after the base handler has processed the key.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases an ANSI key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The legacy KeyPress handler receives the same args after the base handler runs.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Moves the focus to the control and selects the contents of the text control.
    ''' </summary>
    ''' <remarks>
    ''' This command maps to the <see cref="Control.Focus">Focus</see> method of the underlying TextBox control.
    ''' </remarks>
    Public Shadows Sub SetFocus()
        ' Unlike a plain Focus, the whole text is selected after focusing.
        MyBase.Focus()
        MyBase.SelectAll()
    End Sub

    ''' <summary>
    ''' Occurs when an object receives the focus, either by user action or -by code.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Occurs when an object loses the focus, either by user action or -by code.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' Gets or sets the reading order and alignment for this control.
    ''' </summary>
    ''' <remarks>
    ''' This property maps to the <see cref="Control.RightToLeft">RightToLeft</see> property of the underlying control.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            ' Inherit reads as False, because only an explicit Yes counts as right-to-left.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal Value As Boolean)
            ' Writing always sets Yes or No explicitly, so Inherit is lost once the property is
            ' assigned.
            MyBase.RightToLeft = Functions.IIF(Value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property


    '-----------------------------------------------------------------------------
    ' VB6 "What's This" Help Feature
    '-----------------------------------------------------------------------------

    Private m_HelpContextID As Integer          ' holds the current HelpContextID
    Private m_WhatsThisHelpID As Integer        ' holds the WhatsThisHelpID

    ''' <summary>
    ''' Returns or sets a value used to identify a topic in a Help file.
    ''' </summary>
    <Localizable(True), DefaultValue(0), Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the unique numerical identifier mapped to the ToolTip in the Help file.
    ''' </summary>
    <Localizable(True), DefaultValue(0), Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    ''' <summary>
    ''' Activates the "What's This" help for this control.
    ''' </summary>
    Public Sub ShowWhatsThis()
        ' The help file is taken from the application settings, and the native handle positions
        ' the popup.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    '---- catch Help Requests
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handler, and with it any HelpRequested subscribers, runs only when ShowHelp
        ' reports that it showed nothing.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub


    '-----------------------------------------------------------------------------
    ' OLE drag drop
    '-----------------------------------------------------------------------------

    '---- automatic drag start ----
    Private Sub AutomaticDragStart(ByVal data As DataObject)
        If Me.SelectedText.Length > 0 Then
            ' Only plain text is offered, and only the selected part of it.
            data.SetData(DataFormats.Text, Me.SelectedText)
        End If
    End Sub

    '---- automatic drag end ----
    Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
        ' After a Move the dragged text is removed from this control. Copy and None leave the text
        ' unchanged.
        If effect = DragDropEffects.Move Then
            Me.SelectedText = ""
        End If
    End Sub

    '---- automatic drag over ----
    Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Drag feedback is skipped in the designer.
        If VB6Utils.IsDesignMode Then Return

        '---- check for text
        If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.Text, True) AndAlso (e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Move)) <> 0 Then
            ' KeyState bit 8 is the Ctrl key. Ctrl with Copy allowed, or a source not allowing
            ' Move, gives Copy, and every other case gives Move. For example, a plain drag from a
            ' source allowing Copy and Move is a Move.
            If ((e.KeyState And 8) <> 0 AndAlso (e.AllowedEffect And DragDropEffects.Copy) <> 0) OrElse (e.AllowedEffect And DragDropEffects.Move) = 0 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    '---- automatic drag drop ----
    Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
        ' Drops are ignored in the designer, so design-time text is not changed by drag and drop.
        If VB6Utils.IsDesignMode Then Return
        If e.Data.GetDataPresent(DataFormats.Text, True) Then
            ' Replaces the current selection, or inserts at the caret when nothing is selected.
            Me.SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
        End If
    End Sub

    ''' <summary>
    ''' Occurs on the source of a drag when a component's OLEDrag method is executed or the automatic drag system is used.
    ''' </summary>
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Occurs on the source component of an OLE drag-and-drop operation after the target has performed the drop or user has cancelled.
    ''' </summary>
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Occurs when a component is the target of an OLE drag operation.
    ''' </summary>
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Occurs on the source component of an OLE drag operation when the control must determine whether to display a special mouse pointer over a potential target.
    ''' </summary>
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Occurs only when two components are involved in an OLE drag-and-drop operation and the OLEDropMode property is set to 1 - Manual.
    ''' </summary>
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Occurs on the Source component of an OLE drag/drop operation when the system retrieves differed drag-and-drop information.
    ''' </summary>
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Manual by default, so automatic dragging is opt-in.
    ''' </summary>
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    ''' <summary>
    ''' Returns or sets a value that determines whether this control can act as an OLE drag-and-drop source.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As VBRUN.OLEDragConstants)
            m_OLEDragMode = Value
        End Set
    End Property

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ''' <summary>
    ''' Returns or sets a value that determines whether this control can act as an OLE drag-and-drop target.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            m_OLEDropMode = Value
            ' Any drop mode other than vbOLEDropNone lets the control accept drops.
            MyBase.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    '---- handles MouseMove events since we need to do own OLE dragging ----
    '---- to avoid drag problem with mouse down and textbox ----
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Manual drag mode does nothing here, and dragging is started through OLEDrag instead.
        If Me.OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
            ' The drag starts only once the pointer leaves the client area with a button held.
            ' Mouse drags inside the box still select text normally.
            If (Not Me.ClientRectangle.Contains(e.Location)) AndAlso e.Button <> MouseButtons.None Then
                '---- start dragging ----
                '---- create data object ----
                Dim data As New DataObject
                AutomaticDragStart(data)

                '---- check if any data ----
                If data.GetFormats.Length = 0 Then Return

                '---- perform dragging --
                Dim effect As DragDropEffects
                ' AllowDrop is switched off for the duration of DoDragDrop so the control cannot
                ' accept its own drag as a drop. DoDragDrop blocks until the drag ends, and the
                ' saved value is restored afterwards.
                Dim allowDrop As Boolean = MyBase.AllowDrop
                MyBase.AllowDrop = False
                effect = MyBase.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                MyBase.AllowDrop = allowDrop

                '---- handle result ----
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Begins the OLE drag-and-drop operation on the source component.
    ''' </summary>
    Public Sub OLEDrag()
        ' The drag is run by the shared helper, which raises the legacy start and complete events.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no drag data, so a DragEventArgs is built with no data object, zero
        ' key state and position, and all effects allowed. This lets the leave go through the same
        ' routing as enter and over.
        Dim ea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(ea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    '---- process drag over ----
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Automatic drop mode handles text itself. Every other mode forwards to the legacy
        ' OLEDragOver event along with the enter/over/leave state.
        If Me.OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        ' In automatic mode the base OnDragDrop is not called, so DragDrop handlers on the
        ' underlying TextBox do not run. Manual mode raises the base event first, then the legacy
        ' OLEDragDrop event.
        If Me.OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub


    '-----------------------------------------------------------------------------
    ' not supported
    '-----------------------------------------------------------------------------

    ''' <summary>
    ''' This property isn't supported by the current implementation.
    ''' </summary>
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragIcon), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Shadows Property DragIcon() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            ' Nothing is accepted without error, so converted code that assigns the default still
            ' runs.
            If Not Value Is Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property isn't supported by the current implementation.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' vbManual is the only value accepted without error, matching what the getter reports.
            If Value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This method isn't supported by the current implementation.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' This event isn't supported.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False)> _
    <Obsolete("DragDrop event isn't supported.")> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ''' <summary>
    ''' This event isn't supported.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver), Browsable(False)> _
    <Obsolete("DragOver event isn't supported.")> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
