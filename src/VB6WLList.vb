Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports MSWLess
Imports VBRUN

''' <summary>
'''   This is the equivalent of MSWLess' WLList control.
''' </summary>
''' <remarks>
'''   Differences with the original WLList control:
''' <list type="bullet">
''' <item>The Appearance property is mapped to BorderStyle.</item>
''' <item>The Object property is obsolete and always returns a reference to
''' the control itself.</item>
''' <item>The Style property always returns wllStandard, and its value can't
''' be set.</item>
''' <item>The Columns property is mapped to the MultiColumn and ColumnWidth
''' properties.</item>
''' <item>The List property is an indexed property.</item>
''' <item>The ItemData property is an indexed property.</item>
''' </list>
''' </remarks>
<VB6Object("MSWLess.WLList", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData|ListCount")>
<DefaultEvent("Click")>
Public Class VB6WLList
    Inherits ListBox
    Implements IVB6Control
    Implements IVB6BoundControl

    ''' <summary>
    ''' An item of the list, with its ItemData value.
    ''' </summary>
    Private Class ListBoxItem
        ''' <summary>
        ''' ToString returns the text, which is what the list displays.
        ''' </summary>
        Public Value As String
        Public ItemData As Integer
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

#Region "Private data"
    ''' <summary>
    ''' This holds the last assigned string unchanged. Items added or removed later at run time
    ''' are not reflected in it.
    ''' </summary>
    Private m_ItemDataValues As String = ""
    Private IgnoreChangeEvent As Boolean
#End Region

#Region "ItemDataValues property"
    ''' <summary>
    ''' Only used at design time to serialize/deserialize the ItemData property.
    ''' </summary>
    ''' <exclude/>
    <DefaultValue("")>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Browsable(False)>
    Public Property ItemDataValues() As String
        Get
            Return m_ItemDataValues
        End Get
        Set(ByVal Value As String)
            m_ItemDataValues = Value
            ' Nothing is stored as the property value, but no items are added.
            If Value Is Nothing Then Return

            ' The string is read as pairs of item text and ItemData value. For example, four
            ' values give two items. The items are appended to whatever the list already
            ' holds, so assigning the property twice adds the items twice.
            Dim values() As String = CodeStringToArray(Value)
            For i As Integer = 0 To values.Length - 1 Step 2
                AddItem(values(i))
                Try
                    ' NewIndex points at the item just appended, because AddItem without an
                    ' index always updates it. If the value count is odd, or the number can't
                    ' be converted, the exception is swallowed and that item keeps an ItemData
                    ' of 0.
                    ItemData(NewIndex) = CInt(values(i + 1))
                Catch e As Exception
                End Try
            Next
        End Set
    End Property
#End Region

#Region "Name property"
    ''' <summary>
    '''   Returns/sets the name that is used in code to identify a control.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property
#End Region

#Region "Index property"
    ''' <summary>
    '''   Returns the number uniquely identifying a control in a
    '''   control array.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
#End Region

#Region "Parent property"
    ''' <summary>
    ''' Returns the object on which this control is located.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
#End Region

#Region "Container property"
    ''' <summary>
    '''   Returns/sets the control's container.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property
#End Region

#Region "Appearance property"
    ''' <summary>
    '''   Returns/sets whether or not a control is painted at run time
    '''   with three-dimensional effects.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Appearance() As AppearanceConstants
        Get
            ' Any border other than Fixed3D, including None, reads back as flat.
            Return If(
                BorderStyle = BorderStyle.Fixed3D,
                AppearanceConstants.wl3D,
                AppearanceConstants.wlFlat
            )
        End Get
        Set(ByVal Value As AppearanceConstants)
            If (Value <> AppearanceConstants.wl3D) AndAlso
                (Value <> AppearanceConstants.wlFlat) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' Any value other than wl3D maps to FixedSingle.
            BorderStyle = If(
                Value = AppearanceConstants.wl3D,
                BorderStyle.Fixed3D,
                BorderStyle.FixedSingle)
        End Set
    End Property
#End Region

#Region "Object property"
    ''' <summary>
    '''   Obsolete property.
    ''' </summary>
    ''' <returns>
    '''   This property always returns a reference to the control.
    ''' </returns>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Obsolete("The Object property isn't supported. This replament property returns a reference to " &
        "the control itself.")>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "Style property"
    ''' <summary>
    '''   The style of the list box.
    ''' </summary>
    ''' <returns>
    '''   Always returns <see cref="StyleListConstants.wllStandard"/>.
    ''' </returns>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Style As StyleListConstants
        Get
            Return StyleListConstants.wllStandard
        End Get
    End Property
#End Region

#Region "Items property"
    ''' <summary>
    '''   Returns a reference to the collection of items in the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property Items() As ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property
#End Region

#Region "MultiSelect property"

    ''' <summary>
    '''   Returns/sets a value that determines whether a user can make
    '''   multiple selections in the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property MultiSelect As MultiSelectConstants
        Get
            ' SelectionMode.None reads as vbMultiSelectNone, and setting vbMultiSelectNone
            ' gives One, so None is never produced here.
            Select Case SelectionMode
                Case Windows.Forms.SelectionMode.None, Windows.Forms.SelectionMode.One
                    Return MultiSelectConstants.vbMultiSelectNone
                Case Windows.Forms.SelectionMode.MultiSimple
                    Return MultiSelectConstants.vbMultiSelectSimple
                Case Windows.Forms.SelectionMode.MultiExtended
                    Return MultiSelectConstants.vbMultiSelectExtended
            End Select
        End Get
        Set(ByVal Value As MultiSelectConstants)
            Select Case Value
                Case MultiSelectConstants.vbMultiSelectNone
                    SelectionMode = Windows.Forms.SelectionMode.One
                Case MultiSelectConstants.vbMultiSelectSimple
                    SelectionMode = Windows.Forms.SelectionMode.MultiSimple
                Case MultiSelectConstants.vbMultiSelectExtended
                    SelectionMode = Windows.Forms.SelectionMode.MultiExtended
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
#End Region

#Region "Selected property"
    ''' <summary>
    '''   Returns/sets the selection state of the specified item.
    ''' </summary>
    ''' <param name="index">
    '''   The index of the item.
    ''' </param>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Default Public Property Selected(ByVal index As Integer) As Boolean
        Get
            ' An index outside the item range makes GetSelected throw.
            Return GetSelected(index)
        End Get
        Set(ByVal value As Boolean)
            SetSelected(index, value)
        End Set
    End Property
#End Region

#Region "List property"
    ''' <summary>
    '''  Returns or sets the items contained in the control.
    ''' </summary>
    ''' <param name="index">
    '''   The index of the item.
    ''' </param>
    ''' <returns>
    '''   The string value for the item with the specified index, or an empty
    '''   string if the index is out of range.
    ''' </returns>
    Public Property List(ByVal index As Short) As String
        Get
            If index >= 0 AndAlso index < MyBase.Items.Count Then
                ' This cast and the ones in ItemData require every entry to be a ListBoxItem.
                ' An entry added directly through Items as another type makes them throw.
                Return CType(MyBase.Items(index), ListBoxItem).Value
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            Try
                IgnoreChangeEvent = True
                ' An index equal to ListCount appends a new item. Any other index must already
                ' exist, or Items throws.
                If index = ListCount Then
                    ' Add the item
                    AddItem(Value)
                Else
                    CType(MyBase.Items(index), ListBoxItem).Value = Value
                End If
            Finally
                IgnoreChangeEvent = False
            End Try
        End Set
    End Property
#End Region

#Region "ListCount property"
    ''' <summary>
    '''   Returns the number of items in a list box control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property ListCount() As Integer
        Get
            Return MyBase.Items.Count
        End Get
    End Property
#End Region

#Region "ListIndex Property"
    ''' <summary>
    '''   Returns/sets the currently selected item in the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property ListIndex() As Integer
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ' A value of -1 clears the selection. Other values outside the item range make the
            ' base property throw.
            MyBase.SelectedIndex = Value
        End Set
    End Property
#End Region

#Region "Clear method"
    ''' <summary>
    '''   Clears all contents of the list box.
    ''' </summary>
    Public Overloads Sub Clear()
        IgnoreChangeEvent = True
        ' Items returns MyBase.Items, so this empties the underlying ListBox list.
        Items.Clear()
        IgnoreChangeEvent = False
    End Sub
#End Region

#Region "AddItem method"
    ''' <summary>
    '''   Adds an item to the control.
    ''' </summary>
    ''' <param name="item">
    '''   The string that is added to the control.
    ''' </param>
    ''' <param name="index">
    '''   The position where the new item is placed within the control;
    '''   if negative, the item is added at the end.
    ''' </param>
    Public Sub AddItem(ByVal item As String, Optional index As Short = -1)
        Dim objListBoxItem = New ListBoxItem() With {.Value = item}
        Try
            IgnoreChangeEvent = True
            If index < 0 Then
                ' NewIndex names every added item.
                m_NewIndex = CShort(Items.Add(objListBoxItem))
            Else
                Items.Insert(index, objListBoxItem)
                m_NewIndex = index
            End If
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub
#End Region

#Region "RemoveItem method"
    ''' <summary>
    ''' Removes an item from the list.
    ''' </summary>
    ''' <param name="index">
    '''   The zero-based index number of the item to be removed.
    ''' </param>
    Public Sub RemoveItem(ByVal index As Short)
        Try
            IgnoreChangeEvent = True
            Items.RemoveAt(index)
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub
#End Region

#Region "NewIndex property"
    ''' <summary>
    ''' The value is 0 until the first item is appended.
    ''' </summary>
    Dim m_NewIndex As Short
    ''' <summary>Returns the index of the item last added to the list.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property NewIndex() As Short
        Get
            Return m_NewIndex
        End Get
    End Property
#End Region

#Region "ItemData indexed property"
    ''' <summary>
    '''   Returns/sets a number for each item in the list.
    ''' </summary>
    ''' <param name="index">The zero-based index of the item.</param>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ItemData(ByVal index As Short) As Integer
        Get
            ' An index outside 0 to ListCount - 1 makes Items throw.
            Return CType(Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal Value As Integer)
            CType(Items(index), ListBoxItem).ItemData = Value
        End Set
    End Property
#End Region

#Region "Scroll event"
    ''' <summary>
    '''   Occurs when the top visible item in the list box is changed.
    ''' </summary>
    Public Event Scroll As VB6EventHandler

    Private m_saveTopIndex As Integer = 0
    Private checkingScrollEvent As Boolean = False
    ''' <summary>
    ''' The check runs after every message that reaches default processing, because the list can
    ''' scroll through the keyboard, the mouse wheel, the scroll bar or code. Scroll is raised
    ''' only when TopIndex differs from the last value seen here.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As Message)
        MyBase.DefWndProc(m)
        If Not checkingScrollEvent Then
            ' Reading TopIndex can send a message to the list box that comes back through this
            ' method. The flag stops that nested call from checking again and recursing.
            checkingScrollEvent = True
            If TopIndex <> m_saveTopIndex Then
                m_saveTopIndex = TopIndex
                VB6EventDispatcher.Raise(Me, "Scroll")
            End If
            checkingScrollEvent = False
        End If
    End Sub
#End Region

#Region "SelectedIndexChanged"
    ''' <summary>
    ''' The base handlers run first, then Click, so a selection change made from code also
    ''' raises Click. DataChanged is set and the bound data source is updated on every selection
    ''' change.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        DataChanged = True
        VB6EventDispatcher.Raise(Me, "Click")
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub
#End Region

#Region "Columns property"
    ''' <summary>
    '''   Returns/sets the number of columns of the list box.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Columns As Short
        Get
            If Not MultiColumn Then
                Return 0
            End If
            ' The column count is derived from the current width. For example, a client width
            ' of 300 and a ColumnWidth of 100 give 3.
            Return CShort(ClientRectangle.Width \ ColumnWidth)
        End Get
        Set(ByVal Value As Short)
            If Value = 0 Then
                MultiColumn = False
            Else
                MultiColumn = True
                ' The column width is fixed when the property is set and does not follow later
                ' resizing. For example, 3 columns at a width of 300 set ColumnWidth to 100.
                ' If the list is then widened to 450, the getter reports 4.
                ColumnWidth = ClientRectangle.Width \ Value
            End If
        End Set
    End Property
#End Region

#Region "Validate event"
    ''' <summary>
    '''   Occurs before the focus shifts to another control.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The VB6 Validate event is dispatched after the base Validating handlers, with the
        ' same CancelEventArgs.
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Left, Top, Width, Height properties"
    ''' <summary>
    '''   Returns/sets the distance between the left edge of the control and its container.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    ''' <summary>
    '''   Returns/sets the distance between the top edge of the control and its container.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    ''' <summary>
    '''   Returns/sets the width of the control.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    ''' <summary>
    '''   Returns/sets the height of the control.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property
#End Region

#Region "Move, ZOrder methods"
    ''' <summary>
    '''   Moves and resizes the control.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue,
                    Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an argument that was left out. That size or position keeps its
        ' current value, read in VB6 units and converted back to pixels together with the
        ' others. The left argument is always applied.
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If
        ' All four values are applied in one SetBounds call rather than four separate property
        ' assignments.
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
                  VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    '''   Places the control at the front or back of the z-order.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front. Any other value sends it to the back.
        If position = 0 Then
            BringToFront()
        Else
            SendToBack()
        End If
    End Sub
#End Region

#Region "Click event"
    ''' <summary>
    '''   Occurs when the selected list box item has been changed.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>Processes a mouse double-click.</summary>
    ''' <param name="e">
    ''' An <c>MouseEventArgs</c> that contains the event data.
    ''' </param>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' DblClick fires only when the click falls on a row that holds an item. For example,
        ' with TopIndex 5, ItemHeight 13 and e.Y 40, the row is 40 \ 13 = 3, so the index is
        ' 8, and the event fires only if the list has more than 8 items. The calculation uses
        ' only the vertical position and one fixed item height.
        If Items.Count > 0 AndAlso TopIndex + (e.Y \ ItemHeight) < Items.Count Then
            VB6EventDispatcher.Raise(Me, "DblClick")
        End If
    End Sub

    ''' <summary>
    '''   Occurs when the user double-clicks an item.
    ''' </summary>
    Public Event DblClick As VB6EventHandler
#End Region

#Region "MouseEvents"
    ''' <summary>
    '''   Occurs when a user presses a mouse button while the pointer is over
    '''   the control.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' The base MouseDown handlers run before the VB6 MouseDown is dispatched. The other
        ' mouse and key events keep the same order.
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    '''   Occurs when a user releases a mouse button while the pointer
    '''   is over the control.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    '''   Occurs when a user moves the mouse pointer over the control.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region

#Region "MousePointer, MouseIcon properties"
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.wlDefault
    ''' <summary>
    '''   Returns/sets the type of mouse pointer displayed
    '''   when over the control.
    ''' </summary>
    ''' <seealso cref="MouseIcon"/>
    <DefaultValue(GetType(MousePointerConstants), "0")>
    <Browsable(False)>
    Public Shadows Property MousePointer() As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the current icon before the field
            ' is stored. The MouseIcon setter does the same with the current pointer.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As Bitmap
    ''' <summary>
    '''   Returns/sets a custom mouse icon.
    ''' </summary>
    ''' <seealso cref="MousePointer"/>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
    <DefaultValue(GetType(Bitmap), Nothing)>
    <Browsable(False)>
    Public Shadows Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property
#End Region

#Region "ToolTipText property"
    ''' <summary>
    '''   Returns/sets the text displayed when the mouse is held over the control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property
#End Region

#Region "KeyDown event"
    ''' <summary>
    ''' Occurs when the control has the focus and the user
    ''' presses a key.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub
#End Region

#Region "KeyUp event"
    ''' <summary>
    ''' Occurs when the control has the focus and the user
    ''' releases a key.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub
#End Region

#Region "KeyPress event"
    ''' <summary>
    ''' Occurs when a user presses and releases an ANSI key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

#Region "SetFocus, GotFocus and LostFocus methods and events"
    ''' <summary>
    ''' Moves the focus to the control.
    ''' </summary>
    Public Shadows Sub SetFocus()
        Focus()
    End Sub

    ''' <summary>Occurs when the control receives the focus.</summary>
    Public Shadows Event GotFocus As VB6EventHandler

    ''' <summary>Raises the <see cref="GotFocus"/> event.</summary>
    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' Occurs when the control loses the focus.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    ''' <summary>Raises the <see cref="LostFocus"/> event.</summary>
    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
#End Region

#Region "RightToLeft, DataBindings properties"
    ''' <exclude/>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Only RightToLeft.Yes reads as True. Inherit reads as False.
            Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal Value As Boolean)
            MyBase.RightToLeft =
                IIF(Value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    ''' <summary>
    '''   Obsolete property.
    ''' </summary>
    ''' <returns>
    '''   Returns nothing.
    ''' </returns>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "DataChanged property"
    Private m_DataChanged As Boolean = False
    ''' <exclude/>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal Value As Boolean)
            m_DataChanged = Value
        End Set
    End Property
#End Region

#Region "DataField property"
    Private m_DataField As String = ""
    ''' <exclude/>
    <Category("Data")>
    <DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            m_DataField = FixNullString(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
#End Region

#Region "DataFormat property"
    Private m_DataFormat As VB6StdDataFormat
    ''' <exclude/>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The format is created on first read, so the getter never returns Nothing, even
            ' after Nothing is assigned.
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat()
            End If
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
#End Region

#Region "DataMember, DataSource properties"
    Private m_DataMember As String = ""

    ''' <exclude/>
    <Category("Data")>
    <DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            m_DataMember = FixNullString(Value)
            ' The real data source is resolved again whenever either DataMember or DataSource
            ' changes. Setting the two one after the other resolves it once with each
            ' intermediate pair.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing
    ''' <exclude/>
    <Category("Data")>
    <DefaultValue(GetType(Object), Nothing)>
    <TypeConverter(GetType(DataSourceConverter))>
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Shadows Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As Object)
            m_DataSource = Value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
#End Region

#Region "DataFormatValues property"
    Private m_DataFormatValues As String = ""
    ''' <exclude/>
    <DefaultValue("")>
    <Browsable(False)>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal Value As String)
            m_DataFormatValues =
                VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property
#End Region

    Private m_RealDataSource As IVB6DataSource = Nothing

    ''' <exclude/>
    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    ''' <exclude/>
    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value is the control's Text, so binding reads and writes the selected
            ' item's text.
            Return Text
        End Get
        Set(ByVal Value As Object)
            Text = VB6Utils.ValueToBoundProperty(Of String)(Value)
        End Set
    End Property

    Private m_HelpContextID As Integer

    ' HelpContextID has no special behaviour but is a published property.
    ''' <exclude/>
    <DefaultValue(0)>
    <Category("Help")>
    <Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    '''   Gets/sets the associated Help context ID for the "What's This"
    '''   Help pop-up window.
    ''' </summary>
    ''' <seealso cref="HelpContextID"/>
    ''' <seealso cref="ShowWhatsThis"/>
    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            m_WhatsThisHelpID = Value
        End Set
    End Property

    ''' <summary>Displays a control-specific Help topic in a
    '''   pop-up window.</summary>
    ''' <seealso cref="WhatsThisHelpID"/>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <param name="e">The event data.</param>
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base handling runs only when ShowHelp reports that it showed no help.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#Region "OLEDrag method"
    ''' <summary>
    '''   Starts an OLE drag-and-drop operation.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

#Region "Automatic OLE drag and drop"
    Private Sub AutomaticDragStart(ByVal data As DataObject)
        ' Get the data to drag
        If SelectedIndices.Count > 0 Then
            ' There are selected items. Add all of them
            Dim buffer As New System.Text.StringBuilder
            Dim i As Short
            ' SelectedIndices yields Integer indices, narrowed here to Short for the List
            ' property. Each selected item ends with a line break, the last one too. For
            ' example, selecting "A" and "C" gives "A", a line break, "C" and a line break.
            For Each i In SelectedIndices
                buffer.AppendLine(List(i))
            Next
            data.SetData(DataFormats.Text, buffer.ToString)
        ElseIf SelectedIndex >= 0 Then
            ' There is only one selected item.
            data.SetData(DataFormats.Text, List(CShort(SelectedIndex)))
        End If
    End Sub

    Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
        If effect = DragDropEffects.Move Then
            ' If the drop operation ended in a move operation, then remove the item
            If SelectedIndices.Count > 0 Then
                ' There's selected items. Remove them all.
                For i = Items.Count - 1 To 0 Step -1
                    If GetSelected(i) Then
                        Items.RemoveAt(i)
                    End If
                Next
            ElseIf SelectedIndex >= 0 Then
                ' Remove only the selected item.
                Items.RemoveAt(SelectedIndex)
            End If
        End If
    End Sub

    Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
    End Sub

    Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
    End Sub
#End Region

    ''' <exclude/>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>Occurs when a drag-and-drop operation is
    '''   completed.</summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <exclude/>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <exclude/>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <exclude/>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <exclude/>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' The default is manual, so a drag starts only through OLEDrag.
    ''' </summary>
    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual
    ''' <exclude/>
    <Localizable(True)>
    <DefaultValue(GetType(OLEDragConstants), "0")>
    <Category("Behavior")>
    Public Property OLEDragMode() As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As OLEDragConstants)
            m_OLEDragMode = Value
        End Set
    End Property

    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
    ''' <exclude/>
    <DefaultValue(GetType(OLEDropConstants), "0")>
    <Category("Behavior")>
    <Localizable(True)>
    Public Property OLEDropMode() As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            m_OLEDropMode = Value
            ' AllowDrop follows the drop mode. Any mode other than vbOLEDropNone lets the
            ' control accept drops.
            AllowDrop = (Value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' Initiates automatic drag.
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' This handler is attached to the MouseMove event, which MyBase.OnMouseMove raises. So
        ' it runs before the VB6 MouseMove is dispatched, and a drag started here holds up
        ' that dispatch until DoDragDrop returns.
        If OLEDragMode = OLEDragConstants.vbOLEDragAutomatic Then
            ' An automatic drag starts only when the pointer leaves the client area while a
            ' button is still held, for example when the user presses on an item and pulls
            ' outside the list.
            If Not ClientRectangle.Contains(e.Location) _
                AndAlso e.Button <> Windows.Forms.MouseButtons.None Then
                ' Drag activated
                ' Get the data to drag
                Dim data As New DataObject
                AutomaticDragStart(data)
                ' Check some data is to be dragged
                If data.GetFormats.Length = 0 Then
                    Exit Sub
                End If
                ' Start drag operation
                Dim oldDrop = AllowDrop
                AllowDrop = False
                Dim effect = DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                AllowDrop = oldDrop
                ' Items are removed only after DoDragDrop returns and only when the target
                ' reported a move. A copy leaves the list unchanged.
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so the handlers get one with no data,
        ' coordinates 0, 0 and all effects allowed.
        Dim e2 = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(e2, DragOverConstants.vbLeave)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, state As DragOverConstants)
        ' In automatic mode, drag-over states go to AutomaticDragOver and no OLEDragOver event
        ' is dispatched.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        ' In automatic drop mode the base OnDragDrop is not called, so DragDrop handlers
        ' attached to the base event don't run.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub
#End Region

    ''' <exclude/>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragIcon property isn't supported. " &
         "Assigning a non-nothing value to this property throws an exception.")>
    Public Shadows Property DragIcon As Image
        Get
            Return Nothing
        End Get
        Set(value As Image)
            ' Nothing is accepted without error, and the getter always returns Nothing.
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me,
                    "The DragIcon property isn't supported. Assigning a non-nothing value to this " &
                    "property throws an exception.")
            End If
        End Set
    End Property

    ''' <exclude/>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property " &
        "throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    Public Shadows Property DragMode As DragModeConstants
        Get
            Return DragModeConstants.vbManual
        End Get
        Set(value As DragModeConstants)
            ' Only vbManual is accepted.
            If value <> DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to " &
                    "this property throws an exception.")
            End If
        End Set
    End Property

    ''' <exclude/>
    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Overloads Sub Drag(
                          Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this " &
            "method throws an exception.")
    End Sub

    ''' <exclude/>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    <Obsolete("DragDrop event isn't supported.")>
    <Browsable(False)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ''' <exclude/>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    <Obsolete("DragOver event isn't supported.")>
    <Browsable(False)>
    Public Shadows Event DragOver As VB6DragOverEventHandler
End Class
