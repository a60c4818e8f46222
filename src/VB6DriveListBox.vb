Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports DorteTia.VB6Library.Events
Imports VBRUN

''' <summary>
''' Implements a VB6 compatible DriveListBox control.
''' </summary>
<DefaultEvent("Change")>
<VB6Object("VB.DriveListBox", DefaultMember:="Drive")>
Public Class VB6DriveListBox
  Implements IVB6Control
  Implements ISupportInitialize

  ''' <summary>
  ''' Stores DriveListBox items information
  ''' </summary>
  Private Class DriveItem
    ''' <summary>
    ''' Lower-case drive name, such as "c:", or a mount point such as "/". The Drive setter
    ''' matches against it.
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' Display text, such as "C:" or "C: [DATA]".
    ''' </summary>
    Public Label As String
    ''' <summary>
    ''' Index into ImageList1. It is 0 when the drive wasn't ready.
    ''' </summary>
    Public ImageIndex As Integer
  End Class

  ''' <summary>
  ''' Holds one entry per drive in the same order as MyBase.Items, because drawing and the Drive
  ''' and List properties index this list with the combo box's own indexes. It stays Nothing until
  ''' Refresh runs outside design mode.
  ''' </summary>
  Private DriveItemList As List(Of DriveItem)

  Public Sub New()

    InitializeComponent()

    ' DriveComboBox is always a DropDownList
    MyBase.DropDownStyle = ComboBoxStyle.DropDownList
    ' We'll add our own drive icons
    MyBase.DrawMode = DrawMode.OwnerDrawFixed

  End Sub

  ''' <summary>
  ''' Indicates the beginning of the control initialization phase
  ''' </summary>
  Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    ' In VB6 the initialization phase is quite long
    ' It starts now (i.e. before the file form is laoded and its properties are set)
    ' and ends before the Initialize Form event. In .NET BeginInit is invoked
    ' immediately after the contructor while EndInit is called when all
    ' the form properties have been set BEFORE raising the Load event.

    ' So we currently do NOT need to do anything at this point.

  End Sub

  ''' <summary>
  ''' Indicates the end of the control initialization phase
  ''' </summary>
  Public Sub EndInit() Implements ISupportInitialize.EndInit

    ' When running in design mode do nothing
    If Me.DesignMode Then Exit Sub

    ' The list has to be built before Drive is set, because the Drive setter searches
    ' DriveItemList and would find Nothing otherwise.
    Me.Refresh()

    ' Select the default drive
    Me.Drive = ""

  End Sub

  ''' <summary>
  ''' Reloads the collection of drive into the control's list.
  ''' </summary>
  Public Overrides Sub Refresh()

    ' The base repaint happens first. In design mode the method returns before any drives are
    ' read, so the designer never enumerates drives and DriveItemList stays Nothing.
    MyBase.Refresh()

    ' When running in design mode do nothing. Mono's Items.Clear refreshes the control again:
    ' that nested call returns at once.
    If Me.DesignMode OrElse Refreshing Then Exit Sub
    Refreshing = True
    Try

    Me.BuildDriveList()

    ' MyBase.Items is used because Me.Items is shadowed to return Nothing. Items are re-added in
    ' DriveItemList order so that both lists keep matching indexes.
    MyBase.Items.Clear()
    For Each item As DriveItem In Me.DriveItemList
      MyBase.Items.Add(item)
    Next
    Finally
      Refreshing = False
    End Try

  End Sub

  Private Refreshing As Boolean

  ''' <summary>
  ''' Builds a new list from scratch on every call, so drives that have been removed disappear and
  ''' new ones appear in DriveInfo.GetDrives order.
  ''' </summary>
  Private Sub BuildDriveList()

    ' Initializes the array of items
    Me.DriveItemList = New List(Of DriveItem)()

    Dim item As DriveItem

    For Each drv As DriveInfo In DriveInfo.GetDrives()
      ' Create and add a new item
      item = New DriveItem
      ' The item is added first and filled in afterwards. The list holds a reference to it, so
      ' the later assignments still show up in the list.
      Me.DriveItemList.Add(item)
      ' For VB6, the item's name (such as "c:") is the drive's name without its trailing
      ' backslash; where there are no drive letters it is the mount point, such as "/".
      item.Name = drv.Name.ToLower.TrimEnd("\"c)
      ' The item is displayed to the user in uppercase, such as "C:"
      item.Label = item.Name.ToUpper

      ' Get the label only if the drive is ready
      If drv.IsReady Then
        If drv.VolumeLabel.Length > 0 Then
          ' For VB6, the item's drive label appears between square brackets
          item.Label &= String.Format(" [{0}]", drv.VolumeLabel)
        End If

        ' The image indexes match the keys set on ImageList1: 0 Removable, 1 Fixed, 2 CDRom, 3
        ' Network. Unknown drives share the Fixed icon. Any other type keeps index 0.
        Select Case drv.DriveType
          Case DriveType.Removable
            item.ImageIndex = 0
          Case DriveType.Fixed, DriveType.Unknown
            item.ImageIndex = 1
          Case DriveType.CDRom
            item.ImageIndex = 2
          Case DriveType.Network
            item.ImageIndex = 3
        End Select
      End If

    Next drv

  End Sub

  ''' <summary>
  ''' Handles item-drawing
  ''' </summary>
  Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)

    e.DrawBackground()
    e.DrawFocusRectangle()

    ' Draw the item if the index is valid
    If e.Index >= 0 Then
      ' e.Index is -1 when the closed box has no selection, so only the background and focus
      ' rectangle are drawn in that case.
      Dim item As DriveItem = Me.DriveItemList(e.Index)
      Dim x As Integer = e.Bounds.Left
      Dim y As Integer = e.Bounds.Top

      ImageList1.Draw(e.Graphics, x, y, item.ImageIndex)

      Using textBrush As New SolidBrush(e.ForeColor)
        ' The text starts just right of the icon. For example, with 16-pixel images and
        ' Bounds.Left = 0, it is drawn at x = 16.
        e.Graphics.DrawString(item.Label, Me.Font, textBrush, x + ImageList1.ImageSize.Width, y)
      End Using

    End If

  End Sub

#Region "IVB6Control Interface"

  ''' <summary>
  ''' Return the name of the control
  ''' </summary>
  Public Overloads Property Name() As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  ''' <summary>
  ''' Return the index of a control in a control array
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ''' <summary>
  ''' Return/Set the control's container
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Container As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  ''' <summary>
  ''' Return the control's parent
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads ReadOnly Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ''' <summary>
  ''' Returns/Sets whether the control is painted flat or with 3D effects
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property Appearance As VB6AppearanceConstants
    Get
      ' Any FlatStyle other than Flat, such as Popup or System, is reported as ThreeD.
      If Me.FlatStyle = FlatStyle.Flat Then
        Return VB6AppearanceConstants.Flat
      Else
        Return VB6AppearanceConstants.ThreeD
      End If
    End Get
    Set(value As VB6AppearanceConstants)
      Select Case value
        Case VB6AppearanceConstants.Flat
          Me.FlatStyle = FlatStyle.Flat
        Case VB6AppearanceConstants.ThreeD
          Me.FlatStyle = FlatStyle.Standard
        Case Else
          ' Values other than Flat and ThreeD go to VB6Errors.InvalidPropertyValue, and
          ' FlatStyle is left unchanged.
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select

    End Set
  End Property

#End Region

#Region "DriveListBox Specific Property"

  ''' <summary>
  ''' Returns/sets the drive selected at run time.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property Drive As String
    Get
      If MyBase.SelectedIndex < 0 Then
        Return ""
      Else
        ' The volume label is read again here rather than taken from the stored item. The result
        ' can therefore differ from the displayed text, for example "c: [DATA]".
        Dim driveName As String = Me.DriveItemList(MyBase.SelectedIndex).Name
        Return driveName & GetDriveLabel(driveName)
      End If
    End Get
    Set(ByVal Value As String)

      ' With no value given, the directory of the calling assembly's file is used instead. When
      ' EndInit is the caller, that is the assembly holding this control, so the default drive
      ' is the one it was loaded from.
      If String.IsNullOrEmpty(Value) Then Value = Path.GetDirectoryName(Assembly.GetCallingAssembly.Location)

      Value = Value.ToLower
      ' A path selects the drive whose name it starts with, so "C:\Apps" selects "c:", and "/tmp/a"
      ' the longest mount point it starts with. When nothing matches, the current selection is kept.
      Dim best As Integer = -1
      For i As Integer = 0 To Me.DriveItemList.Count - 1
        If Value.StartsWith(Me.DriveItemList(i).Name) AndAlso (best < 0 OrElse Me.DriveItemList(i).Name.Length > Me.DriveItemList(best).Name.Length) Then best = i
      Next
      ' Changing the selection raises SelectedIndexChanged, so setting Drive in code also
      ' fires the Change event.
      If best >= 0 Then Me.SelectedIndex = best

    End Set
  End Property

  Private Function GetDriveLabel(ByVal driveName As String) As String
    ' Any failure while reading the drive, such as a drive that isn't ready, yields an empty
    ' label instead of an error.
    Try
      Dim drv As DriveInfo = New DriveInfo(driveName)
      Dim label As String = drv.VolumeLabel

      If String.IsNullOrEmpty(label) Then
        Return ""
      Else
        Return String.Format(" [{0}]", label)
      End If
    Catch ex As Exception
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' Returns the label of the drive item at the specified index.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Default Public ReadOnly Property List(ByVal index As Integer) As String
    Get
      ' A negative index, such as -1, reads the currently selected item instead.
      If index < 0 Then index = MyBase.SelectedIndex
      ' Returns the text captured when the list was built, so a label that has changed since the
      ' last Refresh isn't picked up.
      Return Me.DriveItemList(index).Label
    End Get
  End Property

  ''' <summary>
  ''' Returns the number of drives in the control.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property ListCount As Short
    Get
      Return CShort(MyBase.Items.Count)
    End Get
  End Property

  ''' <summary>
  ''' Returns/sets the index of the item in a DriveListBox that is selected.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property ListIndex() As Short
    Get
      ' -1 means no drive is selected.
      Return CShort(MyBase.SelectedIndex)
    End Get
    Set(ByVal Value As Short)
      MyBase.SelectedIndex = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets the topmost item shown in the control.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property TopIndex() As Short
    Get
      ' There is no property equivalent of this functionality in .NET, so it must be implemented
      Dim m As New Message
      m.HWnd = MyBase.Handle
      m.Msg = &H15B
      ' The message goes straight to DefWndProc, so it reaches the native control without
      ' passing through WndProc overrides. Reading Handle creates the window if it doesn't exist
      ' yet.
      DefWndProc(m)
      Return CShort(m.Result.ToInt32)
    End Get
    Set(ByVal Value As Short)
      ' There is no property equivalent of this functionality in .NET, so it must be implemented
      Dim m As New Message
      m.HWnd = MyBase.Handle
      m.Msg = &H15C
      ' WParam carries the index of the item to show at the top.
      m.WParam = New IntPtr(Value)
      DefWndProc(m)
    End Set
  End Property

#End Region

#Region "DriveListBox Specific Event"

  ''' <summary>
  ''' Occurs when a new drive is selected with the mouse or keyboard or when a new drive is selected in code.
  ''' </summary>
  Public Shadows Event Change As VB6EventHandler

  ''' <summary>
  ''' Occurs when the control is scrolled, either by the user or programmatically.
  ''' </summary>
  Public Event Scroll As VB6EventHandler

  Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
    MyBase.OnSelectedIndexChanged(e)

    ' Do NOT raise events in design mode
    If VB6Utils.IsDesignMode Then Exit Sub

    ' Raise the Change event
    VB6EventDispatcher.Raise(Me, NameOf(Change))

    ' Raise the Scroll event only if the top index has changed
    If Me.TopIndex <> Me.m_saveTopIndex Then
      ' Reset the new topmost item
      Me.m_saveTopIndex = Me.TopIndex
      VB6EventDispatcher.Raise(Me, NameOf(Scroll))
    End If

  End Sub

  ''' <summary>
  ''' Last top index reported through Scroll. It is updated only in OnSelectedIndexChanged.
  ''' </summary>
  Private m_saveTopIndex As Short = 0

#End Region

#Region "ComboBox Internal Members"

  ''' <summary>
  ''' Returns/sets the style of the ComboBox, which is always a drop-down list.
  ''' </summary>
  <Browsable(False)>
  <EditorBrowsable(EditorBrowsableState.Never)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property DropDownStyle As ComboBoxStyle
    Get
      ' Always return the combobox style
      Return ComboBoxStyle.DropDownList
    End Get
    Set(value As ComboBoxStyle)
      ' Do nothing
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets an object's drawing method.
  ''' </summary>
  <Browsable(False)>
  <EditorBrowsable(EditorBrowsableState.Never)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property DrawMode As DrawMode
    Get
      ' Always return owner-drawing
      Return DrawMode.OwnerDrawFixed
    End Get
    Set(value As DrawMode)
      ' Do nothing
    End Set
  End Property

  ''' <summary>
  ''' Returns a reference to the items collection.
  ''' </summary>
  <Browsable(False)>
  <EditorBrowsable(EditorBrowsableState.Never)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads ReadOnly Property Items As ObjectCollection
    Get
      ' Always return nothing
      Return Nothing
    End Get
  End Property

#End Region

#Region "Events Not Exposed By TextBox"

  ''' <summary>
  ''' Occurs when an object loses focus. Causes validation to occur.
  ''' </summary>
  Public Shadows Event Validate As VB6CancelEventHandler

  Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
    ' The base handler runs first, then the VB6 Validate event gets the same CancelEventArgs, so
    ' it can cancel validation.
    MyBase.OnValidating(e)
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#End Region

#Region "Standard Size And Position (Always In Twips"

  ''' <summary>
  ''' Returns/Sets a value indicating the left of a control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Left As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
    End Set
  End Property

  ''' <summary>
  ''' Returns/Sets a value indicating the top of a control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
    End Set
  End Property

  ''' <summary>
  ''' Returns/Sets a value indicating the width of a control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal Value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
    End Set
  End Property

  ''' <summary>
  ''' Returns/Sets a value indicating the height of a control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal Value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' Moves a control to a new location
  ''' </summary>
  Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument, and the current value is used in its place. The
    ' current values are read in twips and converted back, so every argument is in the same
    ' unit.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' A single SetBounds call applies all four values with one layout pass, rather than setting
    ' each property separately.
    MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

#End Region

#Region "Standard Font Properties"

  ''' <summary>
  ''' Specifies the name of the control's font
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property FontName As String
    Get
      Return MyBase.Font.Name
    End Get
    Set(ByVal Value As String)
      ' A new Font is created only when the name changes. The current size and style are kept.
      If Value <> Me.FontName Then MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
    End Set
  End Property

  ''' <summary>
  ''' Specifies the Size of the control's font
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property FontSize As Single
    Get
      Return MyBase.Font.Size
    End Get
    Set(ByVal Value As Single)
      ' A new Font is created only when the size changes. The current name and style are kept.
      If Value <> Me.FontSize Then MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets whether the font of the text in the control is formatted as bold.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property FontBold As Boolean
    Get
      Return Me.Font.Bold
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets whether the font of the text in the control is formatted as italic.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property FontItalic As Boolean
    Get
      Return Me.Font.Italic
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets whether the font of the text in the control is formatted as strikethrough.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property FontStrikethru As Boolean
    Get
      Return Me.Font.Strikeout
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets whether the font of the text in the control is formatted as underline.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property FontUnderline As Boolean
    Get
      Return Me.Font.Underline
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
    End Set
  End Property

#End Region

#Region "Standard Mouse Properties"

  ''' <summary>
  ''' Returns/Sets A value indicating the shape of the cursor when the mouse is over a particular part of the control
  ''' </summary>
  <Browsable(False)>
  <DefaultValue(GetType(MousePointerConstants), "0")>
  Public Overloads Property MousePointer As MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal Value As MousePointerConstants)
      ' The current icon is passed along because the cursor depends on both the pointer and the
      ' icon. The field is stored after the cursor has been applied.
      VB6Utils.SetMouseCursor(Value, m_MouseIcon, Me.Cursor)
      m_MousePointer = Value
    End Set
  End Property
  Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault

  ''' <summary>
  ''' Returns/Sets a custom mouse icon
  ''' </summary>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
  <DefaultValue(GetType(System.Drawing.Bitmap), Nothing)>
  <Browsable(False)>
  Public Property MouseIcon As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      ' The current pointer is passed along so the cursor reflects the new icon together with
      ' the existing pointer.
      VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
      m_MouseIcon = value
    End Set
  End Property
  Private m_MouseIcon As Bitmap

#End Region

#Region "Standard Mouse Events"

  ''' <summary>
  ''' Occurs when the user clicks the control.
  ''' </summary>
  Public Shadows Event Click As VB6EventHandler

  Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseClick(e)
    ' This runs for mouse clicks only. Selecting with the keyboard raises Change but not Click.
    VB6EventDispatcher.Raise(Me, NameOf(Click))
  End Sub

  ''' <summary>
  ''' Occurs when the user double-clicks the control.
  ''' </summary>
  Public Event DblClick As VB6EventHandler

  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, NameOf(DblClick))
  End Sub

  ''' <summary>
  ''' Occurs when the user presses a mouse button over the control.
  ''' </summary>
  Public Shadows Event MouseDown As VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
  End Sub

  ''' <summary>
  ''' Occurs when the user releases a mouse button over the control.
  ''' </summary>
  Public Shadows Event MouseUp As VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
  End Sub

  ''' <summary>
  ''' Occurs when the user moves the mouse over the control.
  ''' </summary>
  Public Shadows Event MouseMove As VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
  End Sub

  ''' <summary>
  ''' Returns/sets the text displayed when the mouse is paused over the control.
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

#Region "Standard Keyboard Events"

  ''' <summary>
  ''' Occurs when the user presses a key while the control has the focus.
  ''' </summary>
  Public Shadows Event KeyDown As VB6KeyEventHandler

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Only the key code is passed on. Modifier keys are left out because KeyCode excludes them.
    VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), CInt(e.KeyCode))
  End Sub

  ''' <summary>
  ''' Occurs when the user releases a key while the control has the focus.
  ''' </summary>
  Public Shadows Event KeyUp As VB6KeyEventHandler

  Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), CInt(e.KeyCode))
  End Sub

  ''' <summary>
  ''' Occurs when the user presses and releases an ANSI key.
  ''' </summary>
  Public Shadows Event KeyPress As VB6KeyPressEventHandler

  Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

#End Region

#Region "Standard Focus Events"

  ''' <summary>
  ''' Returns the handle of the control's window.
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property hWnd As Integer
    Get
      ' Reading Handle creates the window if it doesn't exist yet.
      Return Me.Handle.ToInt32()
    End Get
  End Property

  ''' <summary>
  ''' Moves the focus to the control.
  ''' </summary>
  Public Sub SetFocus()
    Me.Focus()
  End Sub

  Public Event GotFocus As VB6EventHandler

  Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
  End Sub

  Public Event LostFocus As VB6EventHandler

  Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
  End Sub

#End Region

#Region "Standard Help Properties"

  ''' <summary>
  ''' Specify the help context id
  ''' </summary>
  <DefaultValue(0)>
  <Localizable(True)>
  <Category("Help")>
  Public Property HelpContextID As Integer
    Get
      Return Me.m_HelpContextID
    End Get
    Set(value As Integer)
      Me.m_HelpContextID = value
    End Set
  End Property
  Private m_HelpContextID As Integer

  ''' <summary>
  ''' Specify the whats's this help id
  ''' </summary>
  <DefaultValue(0)>
  <Localizable(True)>
  <Category("Help")>
  Public Property WhatsThisHelpID As Integer
    Get
      Return Me.m_WhatsThisHelpID
    End Get
    Set(value As Integer)
      Me.m_WhatsThisHelpID = value
    End Set
  End Property
  Private m_WhatsThisHelpID As Integer

  ''' <summary>
  ''' Implements the invocation of WhatThisHelp
  ''' </summary>
  Public Sub ShowWhatsThis()
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  ''' <summary>
  ''' Handles invocation of the control's help
  ''' </summary>
  Protected Overrides Sub OnHelpRequested(hlpevent As System.Windows.Forms.HelpEventArgs)
    ' The base handler, and so any HelpRequested subscribers, runs only when VB6Utils.ShowHelp
    ' returns False.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(hlpevent)
    End If
  End Sub

#End Region

#Region "Standard OLE Drag Drop Properties"

  ''' <summary>
  ''' Returns/sets whether a control can use VB OLE drag/drop
  ''' </summary>
  <DefaultValue(GetType(OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
  Public Property OLEDropMode As OLEDropConstants
    Get
      Return Me.m_OLEDropMode
    End Get
    Set(ByVal value As OLEDropConstants)
      Me.m_OLEDropMode = value
      ' Dropping is enabled for every mode except vbOLEDropNone.
      Me.AllowDrop = value <> OLEDropConstants.vbOLEDropNone
    End Set
  End Property
  Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

  ''' <summary>
  ''' Starts OLE drag and drop
  ''' </summary>
  Public Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  ''' <summary>
  ''' Occurs when OLE Drag/Drop is ready to begin
  ''' </summary>
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler

  ''' <summary>
  ''' Occurs when OLE Drag/Drop is finishes
  ''' </summary>
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  ''' <summary>
  ''' Occurs when an OLE Drag/Drop is moved over the control
  ''' </summary>
  Public Event OLEDragOver As VB6OLEDragOverEventHandler

  ''' <summary>
  ''' Occurs at the start of a manual OLE Drag/Drop and with each mouse movement
  ''' </summary>
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
    MyBase.OnDragEnter(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
    MyBase.OnDragOver(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
    MyBase.OnDragLeave(e)
    ' Initialize both the Effect and the AllowedEffect properties
    Dim e2 As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, e2, DragOverConstants.vbLeave)
  End Sub

  ''' <summary>
  ''' Occurs when an OLE Drag/Drop completes
  ''' </summary>
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler

  ''' <summary>
  ''' Occurs when the target of an OLE drag-and-drop operation requests data that hasn't been provided.
  ''' </summary>
  Public Event OLESetData As VB6OLESetDataEventHandler

  Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
    MyBase.OnDragDrop(e)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

#End Region

#Region "Standard Drag Drop Members"

  ''' <summary>
  ''' Returns/sets the icon to be displayed as the pointer in a drag-and-drop operation.
  ''' </summary>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
  Public Property DragIcon As Image
    Get
      Return Nothing
    End Get
    Set(value As Image)
      ' Only Nothing is accepted silently. Any image goes to VB6Errors.UnsupportedMember.
      If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets a value that determines whether manual or automatic drag mode is used.
  ''' </summary>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
  Public Property DragMode As DragModeConstants
    Get
      Return DragModeConstants.vbManual
    End Get
    Set(value As DragModeConstants)
      ' Only vbManual is accepted silently. Any other mode goes to VB6Errors.UnsupportedMember.
      If value <> DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
    End Set
  End Property

  ''' <summary>
  ''' Implement the Drag(1) method
  ''' </summary>
  <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.Drag)>
  Public Sub Drag(Optional ByVal action As Object = Nothing)
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>
  ''' DragDrop event definition
  ''' </summary>
  <Browsable(False)>
  <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
  <Obsolete("DragDrop event isn't supported.")>
  Public Event DragDrop As VB6DragDropEventHandler

  ''' <summary>
  ''' DragOver event definition
  ''' </summary>
  <Browsable(False)>
  <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
  <Obsolete("DragOver event isn't supported.")>
  Public Event DragOver As VB6DragOverEventHandler

#End Region

End Class
