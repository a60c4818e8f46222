#Region "Imports"

Imports System
Imports System.ComponentModel

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Imports System.Drawing
Imports System.Drawing.Design

Imports System.Windows.Forms
Imports System.Security.Permissions

Imports DorteTia.VB6Library.Events

Imports Microsoft.StdFormat

#End Region ' Imports

#Region "VB6CheckBox Control"

' Summary:
'   Replacement for the VB6 CheckBox control.
<DefaultEvent("Click"), _
VB6Object("VB.CheckBox", DefaultMember:="Value")> _
Public Class VB6CheckBox
    Inherits CheckBox
    Implements IVB6Control
    Implements IVB6BoundControl

#Region "Constructor"

    ' Summary:
    '   Creates a new Instance of this control.
    Public Sub New()

        MyBase.New()

        ' set default backcolor
        MyBase.BackColor = SystemColors.ButtonFace
    End Sub 'New

#End Region ' Constructor

#Region "Name"

    ''' <summary>
    ''' Shadows the base member so it can implement the interface member, and reads and writes
    ''' the base Name unchanged.
    ''' </summary>
    Public Shadows Property Name() As System.String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As System.String)
            MyBase.Name = Value
        End Set
    End Property

#End Region ' Name

#Region "Index"

    ' Summary
    '   Returns the Index of the control within its control array or Nothing if the 
    '   control isn't in an array. 
    <BrowsableAttribute(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

#End Region ' Index

#Region "Container"

    ' Summary:
    '   Gets or Sets the Parent Container.
    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Container() As Object Implements IVB6Control.Container

        ' Description:
        '   Get the Container.
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get

        ' Description:
        '   Change the Container of the Control.
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

#End Region ' Container

#Region "Parent"

    ' Summary
    '   Returns the immediate parent object of a form or control.
    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region ' Parent

#Region "Caption"

    ''' <summary>
    ''' Hidden from the designer, since Text already carries the caption. The getter returns
    ''' Text as stored, so it gives what SetCaption returned, which need not equal the string
    ''' that was assigned.
    ''' </summary>
    <BrowsableAttribute(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Caption() As System.String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As System.String)
            MyBase.Text = VB6Utils.SetCaption(Value)
        End Set 'Set
    End Property

#End Region ' Caption

#Region "MaskColor"

    ' Backing field for the MaskColor property. Transparent by default.
    Private Shared Transparent_Color As Color = Color.FromArgb(CType(12632256, Integer))
    ''' <summary>
    ''' Starts at the shared default color. While MaskColor equals that default, SetMaskColor
    ''' masks nothing and ShouldSerializeMaskColor keeps it out of the designer code.
    ''' </summary>
    Private m_MaskColor As Color = Transparent_Color

    <Localizable(True), _
    Category("Appearance")> _
    Public Property MaskColor() As Color
        Get
            Return m_MaskColor
        End Get
        Set(ByVal Value As Color)

            m_MaskColor = Value

            ' apply new mask color
            SetMaskColor()
        End Set
    End Property

    ''' <summary>
    ''' Found by the designer through the ShouldSerialize plus property name convention, and
    ''' hidden from IntelliSense by EditorBrowsable.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeMaskColor() As Boolean

        ' serialize only if color is modified
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

#End Region ' MaskColor

#Region "UseMaskColor"

    ' Backing field for the UseMaskColor property. False by default.
    Private m_UseMaskColor As Boolean

    <Category("Appearance"), _
    Localizable(True), _
    DefaultValue(False)> _
    Public Property UseMaskColor() As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal Value As Boolean)

            m_UseMaskColor = Value

            ' apply new mask color
            SetMaskColor()
        End Set
    End Property

#End Region ' UseMaskColor

#Region "SetMaskColor()"

    ''' <summary>
    ''' Runs on every MaskColor or UseMaskColor assignment. It does nothing unless UseMaskColor
    ''' is True, MaskColor differs from the default and a BackgroundImage is set.
    ''' </summary>
    Private Sub SetMaskColor()

        ' set masked color only if required
        If UseMaskColor Then
            ' set mask color
            Dim bitmap As Bitmap
            If Not MaskColor.Equals(Transparent_Color) AndAlso MyBase.BackgroundImage IsNot Nothing Then
                ' Works on a new Bitmap built from the background image, so MakeTransparent
                ' never alters the image object the caller assigned. The masked copy then
                ' replaces BackgroundImage.
                Dim oldImage As Image = MyBase.BackgroundImage
                bitmap = New Bitmap(MyBase.BackgroundImage)
                bitmap.MakeTransparent(MaskColor)
                MyBase.BackgroundImage = bitmap
                If m_MaskedBitmap IsNot Nothing AndAlso oldImage Is m_MaskedBitmap Then m_MaskedBitmap.Dispose()
                m_MaskedBitmap = bitmap
            End If
        End If
    End Sub
    Private m_MaskedBitmap As Bitmap

#End Region ' SetMaskColor()

#Region "Width"

    ''' <summary>
    ''' Width, Top, Left and Height shadow the pixel properties with VB6 units. Only calls made
    ''' through a VB6CheckBox reference use these; code holding the control as a Control or
    ''' CheckBox still reads and writes pixels.
    ''' </summary>
    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Width() As Single
        Get
            ' The True argument marks a size. Left and Top pass False, and Move passes the
            ' same flags.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

#End Region ' Width

#Region "RightToLeft"

    ' Description
    '   Returns/sets the text display direction and control visual appearance on a bidirectional
    '   system. The setting isn't available at design time.
    <BrowsableAttribute(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property RightToLeft() As Boolean
        Get
            ' Any base value other than Yes, including Inherit, reads as False.
            Return (MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes)
        End Get
        Set(ByVal Value As Boolean)

            ' set RightToLeft property
            MyBase.RightToLeft = IIF(Value, _
                System.Windows.Forms.RightToLeft.Yes, _
                System.Windows.Forms.RightToLeft.No)
        End Set
    End Property

#End Region ' RightToLeft

#Region "Top"

    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

#End Region ' Top

#Region "Left"

    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

#End Region ' Left

#Region "Height"

    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

#End Region ' Height

#Region "Move()"

    ' Description
    '   Moves the control. All parameters except left are optional. If an optional parameter isn't 
    '   specified, it retains its present value.
    Public Sub Move(ByVal left As Single, _
        Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, _
        Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, so passing Single.MinValue explicitly
        ' also keeps the current value.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        ' The current values are read through the shadowed properties in VB6 units, so all
        ' four arguments go through the same conversion before the single SetBounds call
        ' applies them.
        If height = Single.MinValue Then height = Me.Height

        ' move the control to the new position
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), _
            VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), _
            VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

#End Region ' Move()

#Region "ZOrder()"

    ' Description
    '   Places a specified control at the front or back of the z-order within its graphical level. 
    '   If the control is a container control, its child controls aren' affected.
    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front. Any other value sends it to the back.
        If position = 0 Then
            BringToFront()
        Else
            SendToBack()
        End If
    End Sub

#End Region ' ZOrder()

#Region "FontSize"

    <BrowsableAttribute(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property FontSize() As System.Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As System.Single)
            ' Font objects can't be changed in place, so a new Font is built with the current
            ' name and style. The comparison skips rebuilding, and a FontChanged, when the
            ' size is already the same.
            If Value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

#End Region ' FontSize

#Region "FontName"

    <BrowsableAttribute(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Property FontName() As System.String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As System.String)
            ' As with FontSize, the font is only rebuilt when the name differs. Size and style
            ' are carried over from the current font.
            If Value <> FontName Then
                MyBase.Font = New System.Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

#End Region ' FontName

#Region "Font Style & Properties"

    <BrowsableAttribute(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Overloads Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal Value As System.Boolean)
            ' Each style flag is set or cleared on its own through VB6Utils. Reading a flag
            ' back comes straight from the current base Font.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <BrowsableAttribute(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Overloads Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal Value As System.Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <BrowsableAttribute(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Overloads Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal Value As System.Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <BrowsableAttribute(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Overloads Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal Value As System.Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

#End Region ' Font Style & Properties

#Region "MousePointer & MouseIcon"

    ' It does the conversion between MousePointer/Icon and Cursor property
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    ' Backing field for the MouseIcon property
    Private m_MouseIcon As System.Drawing.Bitmap

    ''' <summary>
    ''' The setter applies the cursor before storing the value, passing the stored MouseIcon
    ''' with it. The MouseIcon setter passes the stored MousePointer, so the two properties can
    ''' be assigned in either order.
    ''' </summary>
    <BrowsableAttribute(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)

            ' set the Cursor property accordingly
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)

            ' set the value so it can be queried later
            m_MousePointer = Value
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), _
    BrowsableAttribute(False), _
    DefaultValue(GetType(System.Drawing.Bitmap), Nothing)> _
    Public Property MouseIcon() As System.Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Bitmap)

            ' set the Cursor property accordingly
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)

            ' set the icon value so it can be queried later
            m_MouseIcon = Value
        End Set
    End Property

#End Region ' MousePointer & MouseIcon

#Region "Mouse Events"

    Public Shadows Event DblClick As VB6EventHandler

    ''' <summary>
    ''' The base handler runs first, then the VB6 DblClick event is raised by name through the
    ''' dispatcher.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        ' raise DblClick event
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' MouseDown, MouseUp and MouseMove shadow the base events with VB6 handler signatures. The
    ''' base events still fire through MyBase before the VB6 version is dispatched.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

#End Region ' Mouse Events

#Region "ToolTipText"

    <BrowsableAttribute(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

#End Region ' ToolTipText

#Region "hWnd"

    <BrowsableAttribute(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property hWnd() As Integer
        Get
            ' Reading Handle creates the window handle if it doesn't exist yet.
            Return MyBase.Handle.ToInt32
        End Get
    End Property

#End Region ' hWnd

#Region "Key Events"

    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' The base KeyDown and KeyUp run first, then the VB6 event is dispatched with the key code
    ''' as an Integer.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region ' Key Events

#Region "SetFocus()"

    ' Description
    '   Sets the focus to a control
    Public Overloads Sub SetFocus()
        MyBase.Focus()
    End Sub

#End Region ' SetFocus()

#Region "Focus Events"

    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' The base Validating event is raised first, then the same CancelEventArgs is handed on
    ''' for the VB6 Validate event.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region ' Focus Events

#Region "DataChanged"

    ' Backing field for the DataChanged property.
    Private m_DataChanged As Boolean = False

    ''' <summary>
    ''' OnCheckStateChanged sets this to True on every state change. Nothing in this class sets
    ''' it back to False.
    ''' </summary>
    <BrowsableAttribute(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property

#End Region ' DataChanged

#Region "DataField"

    ' Backing field for the DataField.
    Private m_DataField As String = ""

    <DefaultValue(""), _
     Category("Data")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            m_DataField = FixNullString(Value)

            ' Runs after the field is stored, because it receives only the control and not the
            ' new value.
            VB6Utils.SetDataField(Me)
        End Set
    End Property

#End Region ' DataField

#Region "DataFormat"

    Private m_DataFormat As VB6StdDataFormat

    <BrowsableAttribute(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing
            ' was assigned.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat()
            End If

            Return m_DataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            m_DataFormat = Value
        End Set
    End Property

#End Region ' DataFormat

#Region "DataMember"

    ' Backing field for the DataMember.
    Private m_DataMember As String = ""

    <Category("Data"), _
    DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            m_DataMember = FixNullString(Value)

            ' DataMember and DataSource each recompute the real data source from both current
            ' values, so they can be assigned in either order.
            VB6Utils.SetRealDataSource(Me, _
                m_RealDataSource, _
                DataSource, _
                DataMember)
        End Set
    End Property

#End Region ' DataMember

#Region "DataSource"

    ' Backing field for the DataSource.
    Private m_DataSource As Object = Nothing

    <DefaultValue(GetType(Object), Nothing), _
    Category("Data"), _
    Editor(GetType(DataSourceEditor), GetType(UITypeEditor)), _
    TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As Object)
            m_DataSource = Value

            VB6Utils.SetRealDataSource(Me, _
                m_RealDataSource, _
                DataSource, _
                DataMember)
        End Set
    End Property

#End Region ' DataSource

#Region "DataFormatValues"

    ' Backing field for the DataFormatValues property.
    Private m_DataFormatValues As String = ""

    <BrowsableAttribute(False), DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            ' Stores the string returned by SetDataFormatValues, not the assigned value
            ' itself.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

#End Region ' DataFormatValues

#Region "IVB6BoundControl Interface"

    ' Backing store for the IVB6BoundControl.RealDataSource Property
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Maps Value for data binding: vbChecked gives True and vbUnchecked gives False. The
    ''' grayed state, and any other value, gives Nothing.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Select Case Value
                Case VBRUN.CheckBoxConstants.vbChecked : Return True
                Case VBRUN.CheckBoxConstants.vbUnchecked : Return False
                Case Else
                    ' not supported
                    Return Nothing
            End Select
        End Get
        Set(ByVal Value As Object)
            ' Boolean.Equals(Object) is True only for a boxed Boolean with the same value.
            ' Nothing, DBNull, numbers such as 1 and strings such as "True" all fall through
            ' to vbGrayed.
            If True.Equals(Value) Then
                ' When the state actually changes, this passes through OnCheckStateChanged, so
                ' Click is raised and DataChanged set just as for a user click.
                Me.Value = VBRUN.CheckBoxConstants.vbChecked
            ElseIf False.Equals(Value) Then
                Me.Value = VBRUN.CheckBoxConstants.vbUnchecked
            Else
                ' not supported
                Me.Value = VBRUN.CheckBoxConstants.vbGrayed
            End If
        End Set
    End Property

#End Region ' IVB6BoundControl Interface

#Region "HelpContextID"

    ' Backing field for the HelpContextID property.
    Private m_HelpContextID As Integer

    <DefaultValue(0), _
     Category("Help"), _
     Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

#End Region ' HelpContextID

#Region "WhatsThisHelpID"

    ' Backing field for the WhatsThisHelpID property
    Private m_WhatsThisHelpID As Integer

    <DefaultValue(0), _
     Category("Help"), _
     Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

#End Region ' WhatsThisHelpID 

#Region "Help Support"

    ' Description
    '   Displays the WhatsThis help topic for this control.
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' When ShowHelp returns True the base method is skipped, so HelpRequested handlers are not
    ''' raised. They only run when ShowHelp reports no help was shown.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' show the help topic, or fall back to the standard behavior
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region ' Help Support

#Region "Style"

    ' Backing field for the Style property.
    ' It can be 0-Standard or 1-Graphical
    Private m_Style As VBRUN.ButtonConstants = VBRUN.ButtonConstants.vbButtonStandard

    <RefreshProperties(RefreshProperties.All), _
     DefaultValue(GetType(VBRUN.ButtonConstants), "0"), _
     Localizable(True), _
     Category("Appearance")> _
    Public Property Style() As VBRUN.ButtonConstants
        Get
            Style = m_Style
        End Get
        Set(ByVal Value As VBRUN.ButtonConstants)
            ' Only the standard and graphical styles are accepted. Any other value goes to
            ' InvalidPropertyValue and leaves m_Style unchanged.
            Select Case Value
                Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical
                    m_Style = Value
                    ' Re-applies the base Appearance, Image and text alignment for the new
                    ' style.
                    SetControlImage()
                Case Else
                    ' invalid property value
                    VB6Errors.InvalidPropertyValue()
            End Select
        End Set
    End Property

#End Region ' Style

#Region "Alignment"

    ' Description:
    '   Sets/Gets the Alignment of the CheckBox.
    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Alignment() As VBRUN.AlignmentConstants
        Get

            ' return alignment of the CheckBox
            If Me.CheckAlign = System.Drawing.ContentAlignment.MiddleRight Then
                ' Only MiddleRight counts as right justified. Any other CheckAlign, such as
                ' TopRight, reads as vbLeftJustify.
                Return VBRUN.AlignmentConstants.vbRightJustify
            End If

            Return VBRUN.AlignmentConstants.vbLeftJustify
        End Get
        Set(ByVal Value As VBRUN.AlignmentConstants)

            ' set the European alignment
            Select Case Value
                Case VBRUN.AlignmentConstants.vbLeftJustify
                    Me.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft

                Case VBRUN.AlignmentConstants.vbRightJustify
                    Me.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Else
                    ' invalid property value
                    VB6Errors.InvalidPropertyValue()
            End Select

            ' set the picture
            SetControlImage()
        End Set
    End Property

#End Region ' Alignment

#Region "Appearance"

    ' Description:
    '   Sets/Gets the Appearance of the CheckBox.
    '   It can be 0-Flat or 1-3D
    <BrowsableAttribute(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property Appearance() As VB6AppearanceConstants
        Get
            ' get flat style
            If MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Flat Then
                ' Any FlatStyle other than Flat, including Popup and System, reads as ThreeD.
                Return VB6AppearanceConstants.Flat
            Else
                Return VB6AppearanceConstants.ThreeD
            End If
        End Get

        Set(ByVal Value As VB6AppearanceConstants)

            ' set the Appearance on the control
            Select Case Value
                Case VB6AppearanceConstants.Flat
                    MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    ' ThreeD maps to Standard, so reading it back gives ThreeD again.
                    MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue()
            End Select
        End Set
    End Property

#End Region ' Appearance

#Region "Images"

    ' Backing field for the Picture property.
    Private m_Picture As System.Drawing.Image = Nothing

    ' Backing field for the DownPicture property.
    Private m_DownPicture As System.Drawing.Image

    ' Backing field for the DisabledPicture property.
    Private m_DisabledPicture As System.Drawing.Image

    ' Description:
    '   Sets/Gets the picture displayed on the CheckBox.
    <DefaultValue(GetType(System.Drawing.Image), Nothing), _
     Localizable(True), _
     Category("Appearance"), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property Picture() As System.Drawing.Image
        Get
            Picture = m_Picture
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_Picture = Value
            SetControlImage()
        End Set
    End Property

    ' Description
    '   Sets or returns the picture displayed on the CheckBox while it's 
    '   selected and "down"
    <DefaultValue(GetType(Image), Nothing), _
    Localizable(True), _
    Category("Appearance"), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DownPicture() As Image
        Get
            Return m_DownPicture
        End Get
        Set(ByVal value As Image)
            m_DownPicture = value
            SetControlImage()
        End Set
    End Property

    ' Description
    '   Sets or returns the picture displayed on the CheckBox when disabled.
    <DefaultValue(GetType(Image), Nothing), _
    Localizable(True), _
    Category("Appearance"), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DisabledPicture() As Image
        Get
            Return m_DisabledPicture
        End Get
        Set(ByVal value As Image)
            m_DisabledPicture = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Called from the Style, Alignment, Value and picture setters, and from OnEnabledChanged
    ''' and OnCheckStateChanged, so the shown image always follows the current style, state and
    ''' enabled flag. In standard style the base Image is cleared, so the pictures only appear
    ''' in graphical style.
    ''' </summary>
    Private Sub SetControlImage()

        ' set picture on the CheckBox
        If Style = VBRUN.ButtonConstants.vbButtonStandard Then
            ' fix appearance property
            MyBase.Appearance = System.Windows.Forms.Appearance.Normal

            ' remove image from the base control
            MyBase.Image = Nothing

            ' The text goes on the same side as the check box, so it follows the Alignment
            ' setting.
            If Alignment <> VBRUN.AlignmentConstants.vbRightJustify Then
                ' European alignment
                MyBase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Else
                ' arabic alignment
                MyBase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            End If
        Else
            ' sets the CheckBox as a button
            MyBase.Appearance = System.Windows.Forms.Appearance.Button

            ' Graphical style draws as a button with the picture centered and the caption
            ' along the bottom.
            MyBase.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
            ' aligns the text at bottom middle of the button on which the picture is set.
            MyBase.TextAlign = System.Drawing.ContentAlignment.BottomCenter

            ' sets different pictures as per the CheckBox state.
            If Not Me.Enabled AndAlso DisabledPicture IsNot Nothing Then
                ' control is disabled
                MyBase.Image = Me.DisabledPicture

            ElseIf Me.Value = VBRUN.CheckBoxConstants.vbChecked AndAlso _
                DownPicture IsNot Nothing Then
                ' show the down image
                MyBase.Image = Me.DownPicture
            Else
                ' show the up image
                MyBase.Image = Me.Picture
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to or from DisabledPicture when Enabled changes.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)

        ' setup the button image based on the state of the
        ' control
        SetControlImage()
    End Sub

#End Region ' Images

#Region "Value"

    ' Description
    '   Set or returns a CheckBox's value.
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property Value() As VBRUN.CheckBoxConstants
        Get

            ' convert according to the System Drawing CheckState convention
            Select Case Me.CheckState

                ' All three CheckState values are mapped, so every state has a VB6 value.
                Case System.Windows.Forms.CheckState.Unchecked
                    Return VBRUN.CheckBoxConstants.vbUnchecked

                Case System.Windows.Forms.CheckState.Checked
                    Return VBRUN.CheckBoxConstants.vbChecked

                Case System.Windows.Forms.CheckState.Indeterminate
                    Return VBRUN.CheckBoxConstants.vbGrayed

            End Select
        End Get
        Set(ByVal Value As VBRUN.CheckBoxConstants)

            ' set the value
            Select Case Value

                ' Assigning the state the control already has raises no CheckStateChanged, so
                ' the image is also refreshed explicitly after the Select.
                Case VBRUN.CheckBoxConstants.vbUnchecked
                    Me.CheckState = System.Windows.Forms.CheckState.Unchecked

                Case VBRUN.CheckBoxConstants.vbChecked
                    Me.CheckState = System.Windows.Forms.CheckState.Checked

                Case VBRUN.CheckBoxConstants.vbGrayed
                    Me.CheckState = System.Windows.Forms.CheckState.Indeterminate

                ' Values outside the three constants go to InvalidPropertyValue and leave
                ' CheckState unchanged.
                Case Else
                    VB6Errors.InvalidPropertyValue()
            End Select

            ' update the image
            SetControlImage()
        End Set
    End Property

#End Region ' Value

#Region "CheckStateChanged"

    ''' <summary>
    ''' Click is raised from OnCheckStateChanged, not from the mouse. Setting Value or
    ''' CheckState in code raises it too, while a click that leaves the state unchanged doesn't.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ' Description
    '   Added to trap when the checked property is changed and to force 
    '   the value property and image to change.
    Protected Overloads Overrides Sub OnCheckStateChanged(ByVal e As EventArgs)
        ' The base CheckStateChanged runs first. Then DataChanged is set and the image
        ' refreshed before Click is raised, so Click handlers see the new value, picture and
        ' DataChanged. The data source is updated last.
        MyBase.OnCheckStateChanged(e)

        Me.DataChanged = True

        ' update the image
        SetControlImage()

        ' raise Click event
        VB6EventDispatcher.Raise(Me, "Click")

        ' if the control is bound to a data source, tell it 
        ' the value of the control has changed.
        If RealDataSource IsNot Nothing Then
            ' Runs on every state change, including ones made by the BoundValue setter.
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

#End Region ' CheckStateChanged

#Region "OLE Drag&Drop"

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    ' Backing field for the OLEDropMode property.
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <Category("Behavior"), _
     Localizable(True), _
     DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            ' Drops are accepted for any mode other than vbOLEDropNone.
            m_OLEDropMode = Value

            ' accept drops only when a drop mode is set
            Me.AllowDrop = Not (Value = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' Description
    '   Starts an OLE drag operation.
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' The base DragLeave event carries no DragEventArgs, so one is built with no data,
        ' zero key state and position, and all effects allowed, so vbLeave can be dispatched
        ' the same way as vbEnter and vbOver.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragIcon), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    BrowsableAttribute(False), _
    Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Overloads Property DragIcon() As System.Drawing.Image
        Get
            ' return nothing
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' The getter always returns Nothing. Only a non-Nothing value is rejected, so
            ' converted code that assigns Nothing keeps running.
            If Value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. " & _
                "Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns vbManual. Only values other than vbManual are rejected.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     BrowsableAttribute(False), _
     Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    Overloads Property DragMode() As VBRUN.DragModeConstants
        Get

            ' default to manual
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)

            ' throw an exception is value is not the default
            If Value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. " & _
                "Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Every call is rejected, whatever the action argument is.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Drag), _
     Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Overloads Sub Drag(Optional ByVal action As Object = Nothing)

        ' notice that Optional parameter "Action" is ignored

        ' throw exception
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. " & _
            "Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' DragDrop and DragOver shadow the base events so converted code with VB6 handler
    ''' signatures still compiles. OLE drag and drop goes through the OLE events above.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), _
     Obsolete("DragDrop event isn't supported."), _
      BrowsableAttribute(False)> Public Shadows Event DragDrop As VB6DragDropEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.DragOver), _
     Obsolete("DragOver event isn't supported."), _
     BrowsableAttribute(False)> Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region ' OLE Drag&Drop

End Class

#End Region ' VB6CheckBox Control
