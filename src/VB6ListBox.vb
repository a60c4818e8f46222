' Wraps a WinForms ListBox in an index-based list object model. It offers text entries that each
' carry an integer tag, List/ItemData/AddItem/RemoveItem access, unit-converted geometry, data
' binding and OLE drag and drop. Every entry is stored as a private ListBoxItem whose ToString
' supplies the shown text, so the indexed accessors cast Items entries back to that type.
' Programmatic edits raise IgnoreChangeEvent so that OnSelectedIndexChanged does not turn them
' into Click events, DataChanged flags or data-source updates. WinForms overrides forward input,
' focus and validation to named events through VB6EventDispatcher and VB6Utils. A DefWndProc hook
' derives Scroll from changes of TopIndex.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports DorteTia.VB6Library.Events
Imports System.Windows.Forms.Design.Behavior

<DefaultEvent("Click")>
<VB6Object("VB.ListBox", DefaultMember:="Text", IgnoreMembers:="LinkTopic|Style|List|ItemData")>
Public Class VB6ListBox
  Inherits ListBox
  Implements IVB6Control
  Implements IVB6BoundControl

#Region "ListBoxItem class"

  ''' <summary>
  ''' Entry type kept in Items. The ListBox shows each entry by calling ToString, so Value is the
  ''' displayed text, and ItemData moves with its entry when other entries are inserted or removed.
  ''' </summary>
  Private Class ListBoxItem

    Public Value As String
    Public ItemData As Integer

    Public Overrides Function ToString() As String
      Return Value
    End Function

  End Class

#End Region

#Region "ItemDataValues Property (PropertyBrowsable=false)"

  ''' <summary>
  ''' Keeps the last assigned string exactly as given. The entries the setter adds are never read
  ''' back into it.
  ''' </summary>
  Private m_ItemDataValues As String = ""

  <EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
  <Browsable(False)>
  <DefaultValue("")>
  Public Property ItemDataValues() As String
    Get
      Return m_ItemDataValues
    End Get
    Set(ByVal value As String)
      m_ItemDataValues = value
      ' Assigning Nothing stores Nothing and adds no entries.
      If value Is Nothing Then Exit Property
      ' The array from CodeStringToArray is read as pairs, with text at even positions and
      ' ItemData at odd positions. For example, {"Red","1","Blue","2"} appends "Red" with ItemData
      ' 1 and "Blue" with ItemData 2. Entries are appended after any existing ones, because
      ' nothing is cleared first.
      Dim items As String() = Functions.CodeStringToArray(value)
      Dim i As Integer

      For i = 0 To items.Length - 1 Step 2
        AddItem(items(i), -1)
        Try
          ' Under Option Strict Off the string is converted to Integer on assignment. A
          ' non-numeric value, or a missing partner when the array has an odd length, throws
          ' inside the Try. The entry then stays in the list with ItemData 0.
          ItemData(NewIndex) = items(i + 1)
        Catch ex As Exception
        End Try
      Next

    End Set
  End Property

#End Region

  ' Name and Index properties
  Public Shadows Property Name As String Implements IVB6Control.Name
    Get
      ' Passes straight through to the WinForms Name; the Shadows declaration exists so the member
      ' can implement IVB6Control.Name.
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public ReadOnly Property Index As Short Implements IVB6Control.Index
    Get
      ' The index is computed by VB6Utils from this control rather than stored, so it is read-only
      ' here.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ' Container and Parent properties
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows Property Container As Object Implements IVB6Control.Container
    Get
      ' Reads and changes of the container both go through VB6Utils. Assigning a new container
      ' moves the control via ChangeContainer instead of setting the WinForms Parent.
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

#Region "Appearance Property (Category=Appearance, Localizable=True)"

  Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

  <Category("Appearance")>
  <DefaultValue(GetType(VB6AppearanceConstants), "1")>
  <Localizable(True)>
  Public Property Appearance As VB6AppearanceConstants
    Get
      Return m_Appearance
    End Get
    Set(ByVal value As VB6AppearanceConstants)
      ' Only Flat and ThreeD pass; any other value is sent to VB6Errors.InvalidPropertyValue. The
      ' border is recomputed only when the stored value actually changes.
      If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
      If m_Appearance <> value Then
        m_Appearance = value
        SetBorderStyle()
      End If
    End Set
  End Property

#End Region

#Region "BorderStyle Property (Category=Appearance, Localizable=True)"

  Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle

  <Category("Appearance")>
  <DefaultValue(GetType(VB6BorderStyleConstants), "1")>
  <Localizable(True)>
  Public Shadows Property BorderStyle As VB6BorderStyleConstants
    Get
      Return m_BorderStyle
    End Get
    Set(ByVal value As VB6BorderStyleConstants)
      If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.InvalidPropertyValue(Nothing)
      If m_BorderStyle <> value Then
        m_BorderStyle = value
        SetBorderStyle()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Folds the two properties into one WinForms border. BorderStyle None wins regardless of
  ''' Appearance; otherwise Flat gives FixedSingle and ThreeD gives Fixed3D. For example,
  ''' BorderStyle FixedSingle with Appearance Flat yields BorderStyle.FixedSingle. Both setters call
  ''' this, so assigning them in either order ends with the same border.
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

#End Region

  ' Style property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows ReadOnly Property Style As VBRUN.ListBoxConstants
    Get
      ' Always reports the standard style, whatever the control's settings.
      Return VBRUN.ListBoxConstants.vbListBoxStandard
    End Get
  End Property

  ' ListBoxItem collection
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Overloads ReadOnly Property Items As ObjectCollection
    Get
      ' Returns the base collection unchanged. The attributes hide it from the property grid and
      ' from designer serialization.
      Return MyBase.Items
    End Get
  End Property

  ' MultiSelect property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Overloads Property MultiSelect As VBRUN.MultiSelectConstants
    Get
      ' SelectionMode None and One both read as vbMultiSelectNone. A list set to None through the
      ' WinForms property therefore reports the same as a single-selection list.
      Select Case MyBase.SelectionMode
        Case System.Windows.Forms.SelectionMode.None, System.Windows.Forms.SelectionMode.One
          Return VBRUN.MultiSelectConstants.vbMultiSelectNone
        Case System.Windows.Forms.SelectionMode.MultiSimple
          Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
        Case System.Windows.Forms.SelectionMode.MultiExtended
          Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
      End Select
    End Get
    Set(ByVal value As VBRUN.MultiSelectConstants)
      Select Case value
        Case VBRUN.MultiSelectConstants.vbMultiSelectNone
          ' Writing vbMultiSelectNone selects SelectionMode.One, not None, so the user can still
          ' pick a single entry.
          MyBase.SelectionMode = System.Windows.Forms.SelectionMode.One
        Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
          MyBase.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
          MyBase.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ' Selected array property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Default Public Overloads Property Selected(index As Integer) As Boolean
    Get
      ' This is the default member, so lst(3) reads or writes the selected state of the entry at
      ' index 3 through GetSelected/SetSelected.
      Return MyBase.GetSelected(index)
    End Get
    Set(ByVal value As Boolean)
      MyBase.SetSelected(index, value)
    End Set
  End Property

  ' SelCount property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows ReadOnly Property SelCount As Integer
    Get
      ' Counts the selected entries. In a single-selection list this is 0 or 1.
      Return MyBase.SelectedItems.Count
    End Get
  End Property

  ' List property array
  Public Property List(index As Short) As String
    Get
      ' Out-of-range indices, including negatives, return an empty string instead of throwing, so
      ' callers may read past the end.
      If index >= 0 AndAlso index < MyBase.Items.Count Then
        Return DirectCast(MyBase.Items(index), ListBoxItem).Value
      Else
        Return ""
      End If
    End Get
    Set(ByVal value As String)
      Try
        IgnoreChangeEvent = True
        ' Writing at exactly ListCount appends, which is how List(ListCount) = "x" grows the list.
        ' Any other index must already exist; its entry keeps its ItemData while only the text
        ' changes.
        If index = ListCount Then
          AddItem(value, -1)
        Else
          Dim lbItem As ListBoxItem = DirectCast(MyBase.Items(index), ListBoxItem)
          lbItem.Value = value
          ' Writing the same object back into Items makes the ListBox take up the new text,
          ' because it reads an entry's text when the entry is added or set rather than on every
          ' paint.
          MyBase.Items(index) = lbItem
        End If
      Finally
        IgnoreChangeEvent = False
      End Try
    End Set

  End Property

  ' ListCount property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public ReadOnly Property ListCount As Integer
    Get
      Return MyBase.Items.Count
    End Get
  End Property

  ' ListIndex property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows Property ListIndex As Integer
    Get
      ' -1 means no selection. Assigning -1 clears the selection, and the resulting selection
      ' change raises Click unless a suppressed edit is running.
      Return MyBase.SelectedIndex
    End Get
    Set(ByVal value As Integer)
      MyBase.SelectedIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Suppression flag shared by Clear, AddItem, List and RemoveItem. While it is True,
  ''' OnSelectedIndexChanged returns right after the base call. It is a plain Boolean, not a
  ''' counter: when List's setter calls AddItem, AddItem's Finally already resets it to False before
  ''' the outer Finally runs.
  ''' </summary>
  Private IgnoreChangeEvent As Boolean

  ' Clear method
  Public Shadows Sub Clear()
    IgnoreChangeEvent = True
    ' Clearing can change the selection; the flag keeps that change from surfacing as Click or
    ' DataChanged.
    Items.Clear()
    IgnoreChangeEvent = False
  End Sub

  ' AddItem method
  Public Sub AddItem(item As String, Optional index As Short = -1)
    ' A negative index appends. Zero or more inserts before that position and shifts later entries
    ' up by one. Both paths record the entry's position in m_NewIndex. For example, with three
    ' entries, AddItem("x", 1) puts "x" at 1, moves the old entries 1 and 2 to positions 2 and 3,
    ' and sets NewIndex to 1. A new entry's ItemData starts at 0.
    Dim lbItem As New ListBoxItem
    lbItem.Value = item

    Try
      IgnoreChangeEvent = True
      If index < 0 Then
        ' NewIndex names every added item. Items.Add returns an Integer that is narrowed to Int16,
        ' so appending past index 32767 throws an OverflowException.
        m_NewIndex = Items.Add(lbItem)
      Else
        Items.Insert(index, lbItem)
        m_NewIndex = index
      End If
    Finally
      IgnoreChangeEvent = False
    End Try

  End Sub

  ' RemoveItem method
  Public Shadows Sub RemoveItem(index As Short)
    Try
      IgnoreChangeEvent = True
      Items.RemoveAt(index)
      ' In a MultiSimple or MultiExtended list, removing any index above 0 moves the selection to
      ' the entry that preceded the removed one; removing index 4 selects index 3.
      ' Single-selection lists and removal of index 0 leave the selection to the ListBox. The flag
      ' keeps both selection changes from raising Click.
      If MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone AndAlso index > 0 Then
        MyBase.SelectedIndex = index - 1
        ListIndex = index - 1
      End If
    Finally
      IgnoreChangeEvent = False
    End Try
  End Sub

  ' NewIndex property
  Private m_NewIndex As System.Int16
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public ReadOnly Property NewIndex As Short
    Get
      ' Position of the most recent entry placed by AddItem, which List appends and ItemDataValues
      ' also go through. Removals and Clear do not change it.
      Return m_NewIndex
    End Get
  End Property

  ' ItemData property array
  Public Shadows Property ItemData(index As Short) As Integer
    Get
      ' Casts the stored entry, so it works for entries added through this class's members. An
      ' index outside the list throws from Items.
      Return DirectCast(Items.Item(index), ListBoxItem).ItemData
    End Get
    Set(ByVal value As Integer)
      DirectCast(Items.Item(index), ListBoxItem).ItemData = value
    End Set
  End Property

  ' Scroll event
  Public Event Scroll As VB6EventHandler

  ''' <summary>
  ''' TopIndex as seen after the previous message; Scroll fires when the current value differs from
  ''' it.
  ''' </summary>
  Private m_saveTopIndex As Integer = 0
  ''' <summary>
  ''' Re-entry guard. Reading TopIndex sends a message to this window, and that message comes back
  ''' through DefWndProc. The flag makes the nested call return right after the base processing.
  ''' </summary>
  Private checkingScrollEvent As Boolean = False
  Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
    ' Default processing runs first so TopIndex already reflects this message. For example, a
    ' scroll that moves the first visible entry from 0 to 4 raises Scroll once and stores 4. Later
    ' messages that leave TopIndex at 4 raise nothing.
    MyBase.DefWndProc(m)

    If checkingScrollEvent Then Return

    checkingScrollEvent = True
    ' raise the Scroll event
    If TopIndex <> m_saveTopIndex Then
      ' save the current value for the next events
      m_saveTopIndex = TopIndex
      ' raise
      VB6EventDispatcher.Raise(Me, "Scroll")
    End If
    checkingScrollEvent = False
  End Sub

  ' ItemCheck event
  Public Event ItemCheck As VB6ByrefShortEventHandler

  ' SelectedIndexChanged event raises VB6 Click event
  Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
    ' The base call comes first, so .NET SelectedIndexChanged subscribers are notified even for
    ' suppressed programmatic changes. For user changes, DataChanged is set before Click is
    ' raised, so Click handlers already see it True. The bound data source is updated last. Events
    ' are raised by name, so each string passed to VB6EventDispatcher.Raise must match a declared
    ' event.
    MyBase.OnSelectedIndexChanged(e)
    If IgnoreChangeEvent Then Return
    DataChanged = True
    VB6EventDispatcher.Raise(Me, "Click")

    ' notify change for bound controls
    If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
  End Sub

  ' Click event
  Public Shadows Event Click As VB6EventHandler

  ' Columns property    
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Columns As Short
    Get
      ' The count is derived from widths. With a client width of 200 and a ColumnWidth of 50 it
      ' reports 4; a single-column list reports 0.
      If MultiColumn = False Then Return 0
      Return CType(ClientRectangle.Width \ ColumnWidth, Short)
    End Get
    Set(ByVal value As Short)
      If value = 0 Then
        MultiColumn = False
      Else
        MultiColumn = True
        ' The column width is the client width divided by the requested count with integer
        ' division: 200 \ 3 = 66, which reads back as 200 \ 66 = 3. Later resizes do not recompute
        ' ColumnWidth, so the reported count follows the new client width.
        ColumnWidth = ClientRectangle.Width \ value
      End If
    End Set
  End Property
  ' Validate event
  Public Shadows Event Validate As VB6CancelEventHandler
  Protected Overrides Sub OnValidating(e As CancelEventArgs)
    MyBase.OnValidating(e)
    ' The base call raises the .NET Validating event first. DispatchValidate then receives the
    ' same CancelEventArgs, so its handlers see and can change Cancel.
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#Region "Inherited properties"

  ' Left property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
  Public Overloads Property Left As Single
    Get
      ' Position and size accessors convert between pixels and the units VB6Utils uses for this
      ' control. The third argument is False for Left and Top and True for Width and Height.
      Return CType(VB6Utils.FromPixelX(Me, MyBase.Left, False), Single)
    End Get
    Set(ByVal value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  ' Top property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  ' Width property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  ' Height property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ' Move method
  Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument. Each missing top, width or height is read from
    ' the current converted property, and all four values are converted back to pixels. One
    ' SetBounds call then applies them together.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
                     VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ' ZOrder method
  Public Shadows Sub ZOrder(Optional position As Integer = 0)
    ' 0 brings the control to the front; any other value sends it to the back.
    If position = 0 Then
      BringToFront()
    Else
      SendToBack()
    End If
  End Sub

  ' FontName property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontName As String
    Get
      Return MyBase.Font.Name
    End Get
    Set(ByVal value As String)
      ' Font objects cannot be changed, so a new Font copies size and style and swaps the name.
      ' The comparison avoids building one when the name is unchanged; FontSize below does the
      ' same for the size.
      If value <> FontName Then
        MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
      End If
    End Set
  End Property

  ' FontSize property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontSize As Single
    Get
      Return MyBase.Font.Size
    End Get
    Set(ByVal value As Single)
      If value <> FontSize Then
        MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
      End If
    End Set
  End Property

  ' FontBold property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontBold As Boolean
    Get
      Return MyBase.Font.Bold
    End Get
    Set(ByVal value As Boolean)
      ' The style flags are set or cleared through SetVB6FontStyle, which receives the flag and
      ' whether to turn it on.
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
    End Set
  End Property

  ' FontItalic property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontItalic As Boolean
    Get
      Return MyBase.Font.Italic
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
    End Set
  End Property

  ' FontStrikethru property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontStrikethru As Boolean
    Get
      Return MyBase.Font.Strikeout
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
    End Set
  End Property

  ' FontUnderline property
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontUnderline As Boolean
    Get
      Return MyBase.Font.Underline
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
    End Set
  End Property

#End Region

#Region "MousePointer and MouseIcon Property (Category=Misc, Localizable=True)"

  Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

  <Browsable(False)>
  <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
  Public Shadows Property MousePointer As VBRUN.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal value As VBRUN.MousePointerConstants)
      ' The cursor depends on both pointer and icon. Each setter passes its new value together
      ' with the other stored value, and stores its own field after the cursor is updated.
      VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
      m_MousePointer = value
    End Set
  End Property

  Private m_MouseIcon As Bitmap

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
  <Browsable(False)>
  <DefaultValue(GetType(Bitmap), Nothing)>
  Public Property MouseIcon As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
      m_MouseIcon = value
    End Set
  End Property

#End Region

  ' DblClick event
  Public Shadows Event DblClick As VB6EventHandler
  Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    ' A double-click counts only over an entry. The row under the pointer is TopIndex + e.Y \
    ' ItemHeight: with TopIndex 5, ItemHeight 13 and Y 30 the row is 5 + 2 = 7, so DblClick is
    ' raised only when more than 7 entries exist. A double-click on blank space below the last
    ' entry raises only the base MouseDoubleClick.
    If Items.Count > 0 AndAlso TopIndex + e.Y \ ItemHeight < Items.Count Then
      VB6EventDispatcher.Raise(Me, "DblClick")
    End If
  End Sub

  ' MouseDown event
  Public Shadows Event MouseDown As VB6MouseEventHandler
  Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' Mouse events run the base handler first and then forward the WinForms arguments to the event
    ' of the given name.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ' MouseUp event
  Public Shadows Event MouseUp As VB6MouseEventHandler
  Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  ' MouseMove event
  Public Shadows Event MouseMove As VB6MouseEventHandler
  Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

  ' ToolTipText property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows Property ToolTipText As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

  ' KeyDown event
  Public Shadows Event KeyDown As VB6KeyEventHandler
  Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Key events forward only the KeyCode; KeyPress forwards the whole argument object.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
  End Sub

  ' KeyUp event
  Public Shadows Event KeyUp As VB6KeyEventHandler
  Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
  End Sub

  ' KeyPress event
  Public Shadows Event KeyPress As VB6KeyPressEventHandler
  Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

#Region "Standard Control properties that can't be inherited"

  ' hWnd property
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows ReadOnly Property hWnd As Integer
    Get
      ' Reading Handle creates the window if it does not exist yet. The handle is returned as a
      ' 32-bit integer via ToInt32.
      Return MyBase.Handle.ToInt32()
    End Get
  End Property

  ' SetFocus method
  Public Shadows Sub SetFocus()
    MyBase.Focus()
  End Sub

  ' GotFocus event
  Public Shadows Event GotFocus As VB6EventHandler
  Protected Overrides Sub OnGotFocus(e As System.EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  ' LostFocus event
  Public Shadows Event LostFocus As VB6EventHandler
  Protected Overrides Sub OnLostFocus(e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

  ' RightToLeftProperty
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Shadows Property RightToLeft As Boolean
    Get
      ' Only RightToLeft.Yes reads True; No and Inherit both read False. Writing False sets No,
      ' not Inherit.
      Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
    End Get
    Set(ByVal value As Boolean)
      MyBase.RightToLeft = Functions.IIF(Of Windows.Forms.RightToLeft)(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
    End Set
  End Property

#End Region

  ' is Changed property
  Private m_DataChanged As Boolean = False

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
    Get
      ' OnSelectedIndexChanged sets this to True on user selection changes; nothing in this class
      ' sets it back to False.
      Return m_DataChanged
    End Get
    Set(value As Boolean)
      m_DataChanged = value
    End Set
  End Property

  ' DataField property
  Private m_DataField As String = ""

  <DefaultValue("")>
  <Category("Data")>
  Public Property DataField As String Implements IVB6BoundControl.DataField
    Get
      Return m_DataField
    End Get
    Set(ByVal value As String)
      ' Nothing is stored as a string through FixNullString before SetDataField applies the new
      ' field.
      m_DataField = Functions.FixNullString(value)
      VB6Utils.SetDataField(Me)
    End Set
  End Property


  ' DataFormat property
  Private m_DataFormat As VB6StdDataFormat
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
    Get
      ' Created on first read, so the getter returns an object even after Nothing has been
      ' assigned.
      If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
      Return m_DataFormat
    End Get
    Set(ByVal value As VB6StdDataFormat)
      m_DataFormat = value
    End Set
  End Property

  ' DataMember property
  Private m_DataMember As String = ""

  <Category("Data")>
  <DefaultValue("")>
  Public Property DataMember As String Implements IVB6BoundControl.DataMember
    Get
      Return m_DataMember
    End Get
    Set(ByVal value As String)
      m_DataMember = Functions.FixNullString(value)
      ' DataMember and DataSource both recompute the resolved source from the current DataSource
      ' and DataMember pair, so they can be assigned in either order.
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  ' DataSourceProperty
  Private m_DataSource As Object = Nothing
  <DefaultValue(GetType(Object), Nothing)>
  <Category("Data")>
  <TypeConverter(GetType(DataSourceConverter))>
  <Editor(GetType(DataSourceEditor), GetType(Drawing.Design.UITypeEditor))>
  Public Property DataSource As Object Implements IVB6BoundControl.DataSource
    Get
      Return m_DataSource
    End Get
    Set(ByVal value As Object)
      m_DataSource = value
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  ' DataFormatValues property
  Private m_DataFormatValues As String = ""

  <Browsable(False)>
  <DefaultValue("")>
  Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
    Get
      Return m_DataFormatValues
    End Get
    Set(ByVal value As String)
      ' The field holds whatever SetDataFormatValues returns, which is not necessarily the raw
      ' string passed in.
      m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
    End Set
  End Property

  ' RealDataSource
  Private m_RealDataSource As IVB6DataSource = Nothing
  ''' <summary>
  ''' OnSelectedIndexChanged uses this to push user selections; when it is Nothing the update is
  ''' skipped.
  ''' </summary>
  Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
    Get
      Return m_RealDataSource
    End Get
    Set(ByVal value As IVB6DataSource)
      m_RealDataSource = value
    End Set
  End Property

  ' BoundValue property
  Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
    Get
      ' The bound value is the ListBox Text, which is the selected entry's text. Incoming values
      ' are converted to String before being assigned to Text.
      Return Text
    End Get
    Set(ByVal value As Object)
      Text = VB6Utils.ValueToBoundProperty(Of String)(value)
    End Set
  End Property

  ' HelpContextID Property
  Private m_HelpContextID As Integer

  <Localizable(True)>
  <Category("Help")>
  <DefaultValue(0)>
  Public Overloads Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(ByVal value As Integer)
      m_HelpContextID = value
    End Set
  End Property

  ' WhatsThisHelpID property
  Private m_WhatsThisHelpID As Integer
  <Localizable(True)>
  <Category("Help")>
  <DefaultValue(0)>
  Public Property WhatsThisHelpID As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(ByVal value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property

  ' ShowWhatsThis method
  Public Sub ShowWhatsThis()
    ' Uses the application help file together with both help IDs of this control.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  ' HelpRequested event
  Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
    ' The base handler, and with it the .NET HelpRequested event, runs only when ShowHelp returns
    ' False.
    If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) = False Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

  ' automatic OLE drag: put the selected items on the data object
  Private Sub AutomaticDragStart(data As System.Windows.Forms.DataObject)
    ' Puts the data in Text format with one selected entry per line, each followed by a line
    ' terminator, so "Red" and "Blue" become two terminated lines. A lone SelectedIndex is placed
    ' without a terminator. With no selection the data object stays empty.
    If SelectedIndices.Count > 0 Then
      Dim sb As New System.Text.StringBuilder
      For Each itemIndex As Short In SelectedIndices
        sb.AppendLine(List(itemIndex))
      Next
      data.SetData(DataFormats.Text, sb.ToString())
    ElseIf MyBase.SelectedIndex >= 0 Then
      data.SetData(DataFormats.Text, List(CShort(MyBase.SelectedIndex)))
    End If
  End Sub

  ' automatic OLE drag: remove the moved items
  Private Sub AutomaticDragEnd(effect As DragDropEffects)
    ' Only a Move drop removes entries; Copy or no drop leaves the list intact. The loop runs
    ' backwards so that removing an entry does not shift indices still to be checked. With entries
    ' 1 and 3 selected, 3 is removed first and 1 stays at its position.
    If effect = DragDropEffects.Move Then
      If SelectedIndices.Count > 0 Then
        For i As Integer = Items.Count - 1 To 0 Step -1
          If GetSelected(i) Then Items.RemoveAt(i)
        Next
      ElseIf SelectedIndex >= 0 Then
        Items.RemoveAt(SelectedIndex)
      End If
    End If
  End Sub

  Private Sub AutomaticDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
  End Sub

  Private Sub AutomaticDragDrop(e As DragEventArgs)
  End Sub

  ' OLE drag and drop events
  Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

  Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

  Public Shadows Event OLESetData As VB6OLESetDataEventHandler

  ' OLEDragMode property
  Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

  <Category("Behavior")>
  <DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
  <Localizable(True)>
  Public Property OLEDragMode As VBRUN.OLEDragConstants
    Get
      Return m_OLEDragMode
    End Get
    Set(ByVal value As VBRUN.OLEDragConstants)
      ' Only stored here; Control_MouseMove reads it to decide whether to start an automatic drag.
      m_OLEDragMode = value
    End Set
  End Property

  ' OLEDropMode property (also sets the AllowDrop property)
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  <Category("Behavior")>
  <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
  <Localizable(True)>
  Public Property OLEDropMode As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(ByVal value As VBRUN.OLEDropConstants)
      m_OLEDropMode = value
      ' AllowDrop follows the mode: any value other than vbOLEDropNone enables dropping.
      AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
    End Set
  End Property

  Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
    ' Automatic drags start only when the pointer has left the client area with a button pressed.
    ' A move inside the control or without a button returns at once, as does any move in manual
    ' mode.
    If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
      ' start OLE operations only when the mouse leaves the control with a button pressed
      If ClientRectangle.Contains(e.Location) OrElse e.Button = Windows.Forms.MouseButtons.None Then Exit Sub
      ' pick up the automatic OLE data object
      Dim data As New System.Windows.Forms.DataObject
      AutomaticDragStart(data)
      ' Nothing selected leaves the data object without formats, so no drag starts.
      If data.GetFormats.Length = 0 Then Exit Sub
      Dim lastState As Boolean = AllowDrop
      ' AllowDrop is off while DoDragDrop runs, so the list does not accept its own data.
      ' DoDragDrop returns only when the drag ends, with the effect chosen by the target, and the
      ' previous AllowDrop value is then restored.
      AllowDrop = False
      Dim effect As DragDropEffects = MyBase.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
      AllowDrop = lastState
      ' effect contains the action taken by the drop
      AutomaticDragEnd(effect)
    End If
  End Sub

  Public Shadows Sub OLEDrag()
    ' Manual drags are started through VB6Utils.StartOLEDragDrop.
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  Protected Overrides Sub OnDragEnter(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(drgevent)
    ' Enter and over both go to ProcessDragOver, differing only in the state constant passed.
    ProcessDragOver(drgevent, VBRUN.DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(drgevent)
    ProcessDragOver(drgevent, VBRUN.DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(e As EventArgs)
    MyBase.OnDragLeave(e)
    ' create the argument for the DragOver event
    Dim newargs As DragEventArgs = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(newargs, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
    ' In automatic drop mode the drag goes to AutomaticDragOver; otherwise the OLEDragOver event
    ' is raised through DispatchOLEDragOverEvent.
    If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
      AutomaticDragOver(e, state)
    Else
      VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End If
  End Sub

  Protected Overrides Sub OnDragDrop(drgEvent As System.Windows.Forms.DragEventArgs)
    ' An automatic drop skips the base OnDragDrop, so .NET DragDrop subscribers are not notified.
    ' Other modes raise both the .NET event and OLEDragDrop.
    If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
      AutomaticDragDrop(drgEvent)
    Else
      MyBase.OnDragDrop(drgEvent)
      VB6Utils.DispatchOLEDragDropEvent(Me, drgEvent)
    End If
  End Sub

  ' DragIcon property
  <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
  Public Shadows Property DragIcon As Drawing.Image
    Get
      ' The getter always returns Nothing. Assigning Nothing is accepted silently, and any other
      ' image goes to UnsupportedMember; the DragMode and Link members below follow the same rule
      ' with vbManual, empty strings or 0.
      Return Nothing
    End Get
    Set(ByVal value As Drawing.Image)
      If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
    End Set
  End Property

  ' DragMode property
  <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
  Public Shadows Property DragMode As VBRUN.DragModeConstants
    Get
      Return VBRUN.DragModeConstants.vbManual
    End Get
    Set(ByVal value As VBRUN.DragModeConstants)
      If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
    End Set
  End Property

  ' Drag method
  <VB6Annotation(WarningID:=VB6WarningID.Drag)>
  <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
  Public Shadows Sub Drag(Optional action As Object = Nothing)
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' DragDrop event
  <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
  <Browsable(False)>
  <Obsolete("DragDrop event isn't supported.")>
  Public Shadows Event DragDrop As VB6DragDropEventHandler

  ' DragOver event
  <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
  <Obsolete("DragOver event isn't supported.")>
  <Browsable(False)>
  Public Shadows Event DragOver As VB6DragOverEventHandler

  ' LinkItem property
  <VB6Annotation(WarningID:=VB6WarningID.LinkItem)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")>
  Public Property LinkItem As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
    End Set
  End Property

  ' LinkTimeout property
  <VB6Annotation(WarningID:=VB6WarningID.LinkTimeout)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")>
  Public Property LinkTimeout As Short
    Get
      Return 0
    End Get
    Set(ByVal value As Short)
      ' Under Option Strict Off the Short converts to Boolean, so any nonzero value, negatives
      ' included, reaches UnsupportedMember.
      If value Then VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
    End Set
  End Property

  ' LinkExecute method
  <VB6Annotation(WarningID:=VB6WarningID.LinkExecute)>
  <Obsolete("The LinkExecute method isn't supported. Invoking this method throws an exception.")>
  Public Sub LinkExecute(command As String)
    VB6Errors.UnsupportedMember(Me, "The LinkExecute method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' LinkPoke method
  <VB6Annotation(WarningID:=VB6WarningID.LinkPoke)>
  <Obsolete("The LinkPoke method isn't supported. Invoking this method throws an exception.")>
  Public Sub LinkPoke()
    VB6Errors.UnsupportedMember(Me, "The LinkPoke method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' LinkRequest method
  <VB6Annotation(WarningID:=VB6WarningID.LinkRequest)>
  <Obsolete("The LinkRequest method isn't supported. Invoking this method throws an exception.")>
  Public Sub LinkRequest()
    VB6Errors.UnsupportedMember(Me, "The LinkRequest method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' LinkSend method
  <VB6Annotation(WarningID:=VB6WarningID.LinkSend)>
  <Obsolete("The LinkSend method isn't supported. Invoking this method throws an exception.")>
  Public Sub LinkSend()
    VB6Errors.UnsupportedMember(Me, "The LinkSend method isn't supported. Invoking this method throws an exception.")
  End Sub

  ' LinkMode property
  <VB6Annotation(WarningID:=VB6WarningID.LinkMode)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")>
  Public Property LinkMode As Short
    Get
      Return 0
    End Get
    Set(ByVal value As Short)
      If value Then VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
    End Set
  End Property

  ' LinkTopic property
  <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")>
  Public Shadows Property LinkTopic As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
      If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
    End Set
  End Property

  ' LinkClose event
  <VB6Annotation(WarningID:=VB6WarningID.LinkClose)>
  <Browsable(False)>
  <Obsolete("The LinkClose event isn't supported.")>
  Public Event LinkClose As VB6EventHandler

  ' LinkError event
  <VB6Annotation(WarningID:=VB6WarningID.LinkError)>
  <Browsable(False)>
  <Obsolete("The LinkError event isn't supported.")>
  Public Event LinkError As VB6ByrefShortEventHandler

  ' LinkNotify event
  <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)>
  <Browsable(False)>
  <Obsolete("The LinkNotify event isn't supported.")>
  Public Event LinkNotify As VB6EventHandler

  ' LinkOpen event
  <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)>
  <Browsable(False)>
  <Obsolete("The LinkOpen event isn't supported.")>
  Public Event LinkOpen As VB6ByrefShortEventHandler

End Class
