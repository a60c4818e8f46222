Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.Events

''' <summary>
''' The VB6Object attribute lists Style, List and ItemData, separated by pipes, as members to
''' ignore, and names Text as the default member.
''' </summary>
<DefaultEvent("Click")> _
<VB6Object("MSWLess.WLList***", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData")> _
Public Class VB6WLCheckedList : Inherits CheckedListBox

    Implements IVB6Control, IVB6BoundControl

    Public Sub New()
        ' With CheckOnClick on, one click on an item toggles its check; without it, the first
        ' click only selects the item. Each toggle then goes through OnItemCheck below.
        Me.CheckOnClick = True
    End Sub

#Region "Additional properties"

    ' ======================================================
    '               ItemDataValues 
    ' ======================================================

    <EditorBrowsable(EditorBrowsableState.Advanced) _
        , Browsable(False)> _
    <DefaultValue("")> _
    Public Property ItemDataValues() As String
        Get
            ' Returns the raw string last assigned, not a string rebuilt from the current items,
            ' so it can differ from what the list now holds.
            Return m_ItemDataValues
        End Get
        Set(ByVal value As String)
            ' The raw value is stored before the null check, so assigning Nothing is kept and
            ' returned by the getter, and it adds no items.
            m_ItemDataValues = value
            If value Is Nothing Then Exit Property
            ' The array is read as alternating pairs: an even slot holds an item's text and the
            ' next slot holds its ItemData. For example, four elements produce two items. Existing
            ' items are never cleared first, so each assignment appends.
            Dim values() As String = CodeStringToArray(value)
            Dim i As Integer
            ' With an odd-length array the last pass reads past the end. The exception is
            ' swallowed, so the last item is still added and keeps ItemData 0. A non-numeric data
            ' slot is handled the same way.
            For i = 0 To values.Length - 1 Step 2
                ' Index -1 appends, and AddItem records the new position in NewIndex, which the
                ' following assignment relies on to find the item just added.
                AddItem(values(i), -1)
                Try
                    ItemData(NewIndex) = CInt(values(i + 1))
                Catch ex As Exception
                    ' just ignore this exception
                End Try
            Next

        End Set
    End Property
    Private m_ItemDataValues As String = ""

#End Region

#Region "Common Properties"


    ''' <summary>
    ''' Forwards to the WinForms Name, so the VB6 interface and the designer see one value.
    ''' </summary>
    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False) _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' Computed by VB6Utils on every read and hidden from serialization, so it is never
            ' persisted with the form.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Appearance() As MSWLess.AppearanceConstants
        Get
            ' Only Fixed3D reads as 3D. FixedSingle and None both read as flat.
            If Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D Then
                Return MSWLess.AppearanceConstants.wl3D
            Else
                Return MSWLess.AppearanceConstants.wlFlat
            End If
        End Get
        Set(ByVal value As MSWLess.AppearanceConstants)
            ' Values other than the two known constants are reported through
            ' VB6Errors.InvalidPropertyValue before any border change.
            If value <> MSWLess.AppearanceConstants.wl3D AndAlso value <> MSWLess.AppearanceConstants.wlFlat Then VB6Errors.InvalidPropertyValue(Nothing)
            If value = MSWLess.AppearanceConstants.wl3D Then
                Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            Else
                ' Flat maps to FixedSingle, never to None, so a None border reads as flat but is
                ' never produced by this setter.
                Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            End If
        End Set
    End Property

#End Region

#Region "ItemCheck event"

    ''' <summary>
    ''' Shadows the base ItemCheck for VB6 code. The event is raised by name through
    ''' VB6ByrefShortEventDispatcher with the item index as a Short.
    ''' </summary>
    Public Shadows Event ItemCheck As Events.VB6ByrefShortEventHandler

    Protected Overrides Sub OnItemCheck(ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        ' The base call runs first, so ordinary .NET ItemCheck subscribers see the original
        ' NewValue.
        MyBase.OnItemCheck(e)
        ' SetItemChecked inside this method raises ItemCheck again. The flag makes that nested
        ' call, and any Selected change made by a VB6 handler, return right after the base call
        ' instead of recursing.
        If ItemCheckHandlerIsRunning Then Exit Sub
        ItemCheckHandlerIsRunning = True
        Try
            ' The new state is applied before the VB6 handler runs, so a handler reading
            ' Selected(index) sees it. Only Checked counts as true, so an Indeterminate new value
            ' is applied as unchecked.
            SetItemChecked(e.Index, e.NewValue = CheckState.Checked)
            VB6ByrefShortEventDispatcher.Raise(Me, "ItemCheck", CShort(e.Index))
            ' Whatever state the handler left is copied back into NewValue, so the handler has the
            ' final word. Example: the user checks item 2, the handler sets Selected(2) = False,
            ' GetItemChecked(2) is then False, and the item ends unchecked.
            e.NewValue = IIf(GetItemChecked(e.Index), CheckState.Checked, CheckState.Unchecked)
        Finally
            ' Reset in Finally so that an exception from a handler does not leave every later
            ' check change skipped.
            ItemCheckHandlerIsRunning = False
        End Try
    End Sub
    Private ItemCheckHandlerIsRunning As Boolean

#End Region

#Region "Object property"

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <ObsoleteAttribute("The Object property isn't supported. This replament property returns a reference to the control itself.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so code that reached through Object keeps working
            ' against this instance.
            Return Me
        End Get
    End Property

#End Region

#Region "Style of the ListBox"

    ' you're not allowed to change it anyway
    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Style() As MSWLess.StyleListConstants
        Get
            ' Always reports the checkbox style; the property has no setter.
            Return MSWLess.StyleListConstants.wllCheckbox
        End Get
    End Property

#End Region

#Region "Items"

    ''' <summary>
    ''' True only while the List setter, AddItem, RemoveItem or Clear is changing Items.
    ''' </summary>
    Private IgnoreChangeEvent As Boolean

    ''' <summary>
    ''' Hidden from serialization so the designer does not write out the wrapper objects.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Items() As Windows.Forms.ListBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property MultiSelect() As VBRUN.MultiSelectConstants
        Get
            Select Case Me.SelectionMode
                ' None and One both read back as vbMultiSelectNone.
                Case Windows.Forms.SelectionMode.None, Windows.Forms.SelectionMode.One
                    Return VBRUN.MultiSelectConstants.vbMultiSelectNone
                Case Windows.Forms.SelectionMode.MultiSimple
                    Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
                Case Windows.Forms.SelectionMode.MultiExtended
                    Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
            End Select
        End Get
        Set(ByVal value As VBRUN.MultiSelectConstants)
            Select Case value
                Case VBRUN.MultiSelectConstants.vbMultiSelectNone
                    ' vbMultiSelectNone maps to One, not None, so a None selection mode does not
                    ' round-trip through this property.
                    Me.SelectionMode = Windows.Forms.SelectionMode.One
                Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
                    Me.SelectionMode = Windows.Forms.SelectionMode.MultiSimple
                Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
                    Me.SelectionMode = Windows.Forms.SelectionMode.MultiExtended
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Default property that maps to the check state, not the highlight. Reading or writing obj(i)
    ''' gets or sets whether item i is checked, and writing goes through OnItemCheck.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public Property Selected(ByVal index As Integer) As Boolean
        Get
            Return GetItemChecked(index)
        End Get
        Set(ByVal value As Boolean)
            SetItemChecked(index, value)
        End Set
    End Property

    <Browsable(False)> _
    Public Overloads Property List(ByVal index As Short) As String
        Get
            ' An out-of-range index returns an empty string instead of throwing. Each entry is
            ' assumed to be a ListBoxItem, as AddItem creates.
            If index >= 0 AndAlso index < Items.Count Then
                Return DirectCast(Items.Item(index), ListBoxItem).Value
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            Try
                IgnoreChangeEvent = True
                ' An index equal to ListCount appends. With three items, List(3) = "x" adds a
                ' fourth, while List(5) takes the other branch and Items.Item throws for the bad
                ' index.
                If index = Me.ListCount Then
                    AddItem(value)
                Else
                    ' Changes the wrapper's text in place. The entry object stays the same, so its
                    ' ItemData and check state are kept.
                    DirectCast(Items.Item(index), ListBoxItem).Value = value
                End If
            Finally
                IgnoreChangeEvent = False
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            Return Items.Count
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ListIndex() As Integer
        Get
            ' The highlighted item, or -1 when none is highlighted; it is independent of which
            ' items are checked.
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.SelectedIndex = value
        End Set
    End Property

    Public Overloads Sub Clear()
        IgnoreChangeEvent = True
        Items.Clear()
        IgnoreChangeEvent = False
    End Sub

    ''' <summary>
    ''' Wraps the text in a ListBoxItem whose ToString supplies the displayed text. A negative index
    ''' appends.
    ''' </summary>
    Public Overloads Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)
        Dim itemBox As New ListBoxItem()
        itemBox.Value = item
        Try
            IgnoreChangeEvent = True
            If index < 0 Then
                ' Items.Add returns the position it used, which becomes NewIndex. CShort throws an
                ' overflow once that position passes 32767.
                m_NewIndex = CShort(Items.Add(itemBox))
            Else
                Items.Insert(index, itemBox)
                ' NewIndex records the requested index as given.
                m_NewIndex = index
            End If
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' NewIndex is not adjusted, so after removing an item before it, NewIndex no longer points at
    ''' the item last added.
    ''' </summary>
    Public Overloads Sub RemoveItem(ByVal index As Short)
        Try
            IgnoreChangeEvent = True
            Items.RemoveAt(index)
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NewIndex() As Short
        Get
            Return m_NewIndex
        End Get
    End Property
    ''' <summary>
    ''' Stays 0 until the first AddItem.
    ''' </summary>
    Private m_NewIndex As Short


    Public Property ItemData(ByVal index As Short) As Integer
        Get
            ' Casts the entry to the wrapper, so any entry that is not a ListBoxItem, or an index
            ' out of range, throws.
            Return DirectCast(Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            DirectCast(Items(index), ListBoxItem).ItemData = value
        End Set
    End Property

    ''' <summary>
    ''' Pairs display text with VB6 item data. The list box shows whatever ToString returns, so the
    ''' Value text is what appears on screen.
    ''' </summary>
    Private Class ListBoxItem

        Public Value As String
        Public ItemData As Integer

        Public Overrides Function ToString() As String
            Return Value
        End Function

    End Class

#End Region

#Region "Scroll event"

    Public Event Scroll As Events.VB6EventHandler

    ''' <summary>
    ''' Runs after default processing of every window message and compares TopIndex with the last
    ''' value seen. Scroll is therefore raised for any change of the first visible item, whether it
    ''' comes from the scrollbar, the wheel or the keyboard.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.DefWndProc(m)
        ' Reading TopIndex, or a Scroll handler, can send window messages that come back through
        ' this method. The flag stops those nested passes from comparing and raising again.
        If Not checkingScrollEvent Then
            checkingScrollEvent = True
            If Me.TopIndex <> m_saveTopIndex Then
                m_saveTopIndex = Me.TopIndex
                VB6EventDispatcher.Raise(Me, "Scroll")
            End If
            checkingScrollEvent = False
        End If
    End Sub
    ''' <summary>
    ''' Starts at 0, matching an unscrolled list, so no Scroll is raised until the top item actually
    ''' moves.
    ''' </summary>
    Private m_saveTopIndex As Integer = 0
    Private checkingScrollEvent As Boolean = False

#End Region

#Region "Click event"

    ''' <summary>
    ''' Every selection change marks the control as changed, raises Click and, when a data
    ''' source is bound, pushes the value to it. A mouse click on an item raises Click only here.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Set on every selection change, including programmatic ListIndex assignments. This method
        ' never clears it.
        DataChanged = True
        VB6EventDispatcher.Raise(Me, "Click")
        ' RealDataSource is set only after SetRealDataSource has resolved a source from DataSource
        ' and DataMember.
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Columns() As Short
        Get
            If Not MyBase.MultiColumn Then Return 0
            ' The count is derived from the current width. A client width of 300 with ColumnWidth
            ' 100 reads as 3, so resizing the control changes the reported count.
            Return CShort(MyBase.ClientRectangle.Width \ MyBase.ColumnWidth)
        End Get
        Set(ByVal value As Short)
            If value = 0 Then
                MyBase.MultiColumn = False
            Else
                MyBase.MultiColumn = True
                ' The width is split evenly at the moment of assignment. Columns = 4 on a
                ' 300-pixel client area sets ColumnWidth to 75, and the width is not recomputed on
                ' later resizes.
                MyBase.ColumnWidth = MyBase.ClientRectangle.Width \ value
            End If
        End Set
    End Property

#End Region

#Region "Validate event and other useful events"

    Public Event Validate As Events.VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' Receives the same CancelEventArgs after the base call, so a VB6 Validate handler can
        ' cancel the focus change.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "Size and position"

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Left() As Single
        Get
            ' The last argument to VB6Utils is False for positions and True for sizes, as in Width
            ' and Height below.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
            Optional ByVal width As Single = Single.MinValue, _
            Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an argument as omitted. An omitted value is replaced by the
        ' current one read through the converting properties, so Move(120) changes only Left.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values are converted back to pixels and applied in one SetBounds call.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' position 0 brings to front, any other value sends to back
    Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

#End Region

#Region "Click, DblClick, MouseDown, MouseUp, MouseMove events"

    ''' <summary>
    ''' Shadows the base Click. The VB6 Click is raised only from OnSelectedIndexChanged.
    ''' </summary>
    Public Shadows Event Click As Events.VB6EventHandler

    Public Shadows Event DblClick As Events.VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' The base call runs first, so .NET double-click subscribers are notified before the VB6
        ' DblClick.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Hands the WinForms arguments and the VB6 event name to VB6Utils. The same pattern is
        ' used for MouseUp and MouseMove.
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

    <Browsable(False) _
        , DefaultValue(GetType(MSWLess.MousePointerConstants), "0")> _
    Public Overloads Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer plus the current icon before storing.
            ' MouseIcon does the reverse, so each setter applies the pair as it will stand.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as wlDefault.
    ''' </summary>
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    <Browsable(False) _
        , DefaultValue(GetType(Bitmap), Nothing) _
        , VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property MouseIcon() As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Bitmap

#End Region

#Region "ToolTipText"

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#End Region

#Region "KeyDown, KeyUp, KeyPress events"

    Public Shadows Event KeyDown As Events.VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Passes KeyCode, which carries no modifier keys, as an Integer.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyUp As Events.VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Public Shadows Event KeyPress As Events.VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region

#Region "GotFocus and LostFocus events, SetFocus method"

    Overloads Sub SetFocus()
        Me.Focus()
    End Sub

    Public Shadows Event GotFocus As Events.VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As Events.VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region

#Region "RightToLeft, DataBindings, DataChanged, DataField, DataFormat, DataMember, DataSource"

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property RightToLeft() As Boolean
        Get
            ' Only Yes reads as True. Inherit and No both read as False.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = IIf(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <ObsoleteAttribute("The DataBindings property isn't supported and always returns Nothing.")> _
    Public Overloads ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always returns Nothing.
            Return Nothing
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <DefaultValue("")> _
    <Category("Data")> _
    Public Overloads Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            ' The value is passed through FixNullString before VB6Utils.SetDataField is told of
            ' the change.
            m_DataField = FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing. After Nothing is
            ' assigned, the next read creates a fresh instance.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    <Category("Data")> _
    <DefaultValue("")> _
    Public Overloads Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = FixNullString(value)
            ' DataMember and DataSource both re-resolve with the current pair, so after either is
            ' assigned, RealDataSource reflects the latest combination.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <Category("Data")> _
    <TypeConverter(GetType(DataSourceConverter))> _
    <DefaultValue(GetType(Object), Nothing)> _
    <Editor(GetType(DataSourceEditor), GetType(UITypeEditor))> _
    Public Overloads Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <DefaultValue("")> _
    <Browsable(False)> _
    Public Overloads Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' Stores the string that VB6Utils.SetDataFormatValues returns, not necessarily the
            ' assigned one.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    ''' <summary>
    ''' Private and reached only through IVB6BoundControl.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property
    Private m_RealDataSource As IVB6DataSource = Nothing

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' For a list box, Text is the displayed text of the selected item, which here is that
            ' wrapper's Value.
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            ' The bound value is converted to String and assigned to Text, which selects the item
            ' whose text matches.
            Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

#End Region

#Region "Help and WhatsThis help"

    <Localizable(True)> _
    <DefaultValue(0)> _
    <Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Localizable(True)> _
    <DefaultValue(0)> _
    <Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Public Overloads Sub ShowWhatsThis()
        ' Passes the application help file, the window handle and both IDs to VB6Utils.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it the .NET HelpRequested event, runs only when
        ' VB6Utils.ShowHelp reports that it showed nothing.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

#End Region

    Private Sub AutomaticDragStart(ByVal data As DataObject)
        ' Each selected item's text goes on its own line, and AppendLine also ends the last one,
        ' so items A and B give "A", newline, "B", newline. When nothing is selected the
        ' DataObject gets no formats, which makes Control_MouseMove cancel the drag.
        If Me.SelectedIndices.Count > 0 Then
            Dim data2 As New System.Text.StringBuilder
            ' SelectedIndices yields Integers, which are narrowed to Short for List.
            For Each index As Short In Me.SelectedIndices
                data2.AppendLine(Me.List(index))
            Next
            data.SetData(DataFormats.Text, data2.ToString)
        ElseIf Me.SelectedIndex >= 0 Then
            data.SetData(DataFormats.Text, Me.List(Me.SelectedIndex))
        End If
    End Sub

    Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
        ' Items are removed only when the drop reported Move; a Copy or a cancelled drop leaves
        ' the list unchanged.
        If effect = DragDropEffects.Move Then
            If Me.SelectedIndices.Count > 0 Then
                ' Walks from the last index down so removals do not shift indices not yet visited.
                ' With items 1 and 3 selected out of five, item 3 is removed first, then item 1.
                For i As Integer = Me.Items.Count - 1 To 0 Step -1
                    If Me.GetSelected(i) Then Me.Items.RemoveAt(i)
                Next
            ElseIf Me.SelectedIndex >= 0 Then
                Me.Items.RemoveAt(Me.SelectedIndex)
            End If
        End If
    End Sub

    ' private support for automatic drag & drop management
    Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
    End Sub

    Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
    End Sub

#Region "OLEDrag and OLEDrop"

    ' OLEDrag and OLEDrop Events
    Public Event OLEStartDrag As Events.VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As Events.VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As Events.VB6OLEDragDropEventHandler
    Public Event OLESetData As Events.VB6OLESetDataEventHandler

    <DefaultValue(GetType(VBRUN.OLEDragConstants), "0")> _
    <Category("Behavior")> _
    <Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property
    ''' <summary>
    ''' Manual by default. Control_MouseMove reads this value on each mouse move.
    ''' </summary>
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <Category("Behavior")> _
    <Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop follows the mode: any value other than vbOLEDropNone enables dropping.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ''' <summary>
    ''' Handles the base MouseMove event, which the OnMouseMove override raises through its base
    ''' call.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
            ' A drag starts only once the pointer leaves the client area with a button held, not
            ' on the first movement inside the list.
            If Not (Me.ClientRectangle.Contains(e.Location)) AndAlso e.Button <> Windows.Forms.MouseButtons.None Then
                Dim data As New DataObject()
                AutomaticDragStart(data)
                If data.GetFormats.Length = 0 Then Exit Sub
                Dim SaveAllowDrop As Boolean = Me.AllowDrop
                ' Dropping is switched off for the duration of DoDragDrop so the list cannot
                ' accept its own data, and it is restored afterwards. DoDragDrop blocks until the
                ' drop ends and returns the chosen effect.
                Me.AllowDrop = False
                Dim dde As DragDropEffects = Me.DoDragDrop(data, System.Windows.Forms.DragDropEffects.Copy Or System.Windows.Forms.DragDropEffects.Move)
                Me.AllowDrop = SaveAllowDrop
                AutomaticDragEnd(dde)
            End If
        End If
    End Sub

    ' VB6 OLEDrag method
    Sub OLEDrag()
        ' Delegates the VB6 OLEDrag method to VB6Utils.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' A leave carries no drag arguments, so one is built with no data, zero keys and
        ' coordinates and All effects. That lets the shared routine handle enter, over and leave
        ' alike.
        Dim drgev As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(drgev, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' In automatic drop mode the private handler runs instead of the VB6 OLEDragOver dispatch.
        If Me.OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' In automatic mode the base OnDragDrop is not called, so .NET DragDrop subscribers are
        ' not notified; in manual mode they are notified before the VB6 event.
        If Me.OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

#End Region

#Region "Drag method, DragMode and DragIcon properties, DragDrop and DragOver events"

    ' DragIcon and DragMode properties are not supported
    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <ObsoleteAttribute("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    Public Overloads Property DragIcon() As Image
        Get
            ' Always Nothing. Only a non-Nothing assignment is reported as unsupported.
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    <ObsoleteAttribute("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    Public Overloads Property DragMode() As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' vbManual is accepted silently; any other value is reported through
            ' VB6Errors.UnsupportedMember.
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            ' just ignore the value
        End Set
    End Property

    ' the Drag method is not supported
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    <ObsoleteAttribute("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Overloads Sub Drag(Optional ByVal action As Object = Nothing)
        ' Every call is reported through VB6Errors.UnsupportedMember.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ' the DragDrop and DragOver events are not supported
    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    <ObsoleteAttribute("DragDrop event isn't supported.")> _
    Public Shadows Event DragDrop As Events.VB6DragDropEventHandler

    <Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    <ObsoleteAttribute("DragOver event isn't supported.")> _
    Public Shadows Event DragOver As Events.VB6DragOverEventHandler

#End Region

End Class
