' Adapts a WinForms ComboBox so code written against a VB6-style combo box can drive it: string
' list access by position (List, ItemData, AddItem, RemoveItem, NewIndex), VB6 events raised
' through VB6EventDispatcher and VB6Utils, positions and sizes in VB6 units, data binding through
' IVB6BoundControl, and OLE drag and drop. Each list entry is a private ListBoxItem that holds the
' display text and an integer. The private IgnoreChangeEvent flag is set around list edits, Clear
' and selection changes so that OnTextChanged skips one Change raise and then clears the flag. A
' selection change raises Click, marks DataChanged and pushes the value to the real data source;
' leaving the control pushes it again. Locked and Style both feed SetDropDownStyle, which
' recomputes DropDownStyle from the two fields together.
Imports MSWLess
Imports DorteTia.VB6Library.Events

''' <summary>
''' The VB6Object attribute maps Locked to Locked6 and lists List, ItemData and ListCount under
''' IgnoreMembers; Change is the designer's default event.
''' </summary>
<VB6Object("MSWLess.WLCombo", DefaultMember:="Text", IgnoreMembers:="List|ItemData|ListCount", TranslateProperties:="Locked=Locked6"), _
 System.ComponentModel.DefaultEvent("Change")> _
Public Class VB6WLCombo
    Inherits ComboBox
    Implements IVB6Control, IVB6BoundControl

    ' ****************************************************
    ' * Extensions, fake members and other VB6 properties
    ' ****************************************************

    Private m_ItemDataValues As String = "" ' empty value


    ''' <summary>
    ''' The setter appends entries from a coded string whose array is read in pairs: even positions
    ''' hold item text and odd positions hold the ItemData number. Example: an array "A","5","B","x"
    ''' adds A with ItemData 5, and adds B with ItemData 0 because "x" fails CInt. Existing items
    ''' are kept. The getter returns the string exactly as it was stored.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced), System.ComponentModel.DefaultValue(""), System.ComponentModel.Browsable(False)> _
    Public Property ItemDataValues() As String
        Get
            Return m_ItemDataValues
        End Get
        Set(ByVal value As String)
            m_ItemDataValues = value

            ' Nothing is stored as is and adds no items.
            If value Is Nothing Then Exit Property

            ' extract all items and values from coded string
            Dim values() As String = CodeStringToArray(value)

            ' restore values
            For i As Integer = 0 To values.Length - 1 Step 2
                ' AddItem appends the item and sets NewIndex, which the next line uses to reach
                ' the entry just added.
                AddItem(values(i))
                ' A non-numeric value, or a missing one when the array has an odd count, ends up
                ' in the Catch. The item stays in the list with ItemData 0.
                Try
                    Me.ItemData(NewIndex) = CInt(values(i + 1))
                Catch ex As Exception
                    ' do nothing on failure
                End Try
            Next
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the base Name so that IVB6Component reaches the same value.
    ''' </summary>
    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' VB6Utils.GetControlIndex computes the index on every read; nothing is stored here,
            ' so the property has no setter.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
   Public Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            ' Both directions go through VB6Utils. The setter moves the control with
            ' ChangeContainer instead of assigning the base Parent.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            ' Hides the base Parent and returns what VB6Utils.GetControlParent computes, typed as
            ' Object.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property Appearance() As MSWLess.AppearanceConstants
        Get
            ' Only Flat reads as wlFlat; Standard, Popup and System all read back as wl3D.
            If FlatStyle = Windows.Forms.FlatStyle.Flat Then Return AppearanceConstants.wlFlat Else Return AppearanceConstants.wl3D
        End Get
        Set(ByVal value As MSWLess.AppearanceConstants)
            ' Any value other than the two constants goes to VB6Errors.InvalidPropertyValue, and
            ' FlatStyle keeps its previous value.
            Select Case value
                Case AppearanceConstants.wlFlat
                    FlatStyle = Windows.Forms.FlatStyle.Flat
                Case AppearanceConstants.wl3D
                    FlatStyle = Windows.Forms.FlatStyle.Standard
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property


    <VB6Annotation(WarningID:=VB6WarningID.Object), System.Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself."), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property [Object]() As Object
        Get
            ' The replacement returns the control itself.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Read by SetDropDownStyle; when True it overrides whatever Style asks for.
    ''' </summary>
    Private m_Locked As Boolean = False


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            m_Locked = value

            ' Recomputing DropDownStyle here means that unlocking restores the style that Style
            ' selects.
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' Designer-facing twin of Locked: it carries the category, default and refresh attributes
    ''' while Locked stays hidden, and both read and write m_Locked.
    ''' </summary>
    <System.ComponentModel.Category("Behavior"), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All), System.ComponentModel.DefaultValue(False), System.ComponentModel.Localizable(True)> _
    Property Locked6() As Boolean
        Get
            Return Locked
        End Get
        Set(ByVal value As Boolean)
            Locked = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from DropDownStyle because Locked can hide the requested style, and it must
    ''' be restorable.
    ''' </summary>
    Private m_Style As StyleComboConstants = StyleComboConstants.wlDropdownCombo

    <System.ComponentModel.Category("Appearance"), System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All), System.ComponentModel.DefaultValue(GetType(MSWLess.StyleComboConstants), "0")> _
    Public Property Style() As MSWLess.StyleComboConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As MSWLess.StyleComboConstants)
            m_Style = value

            ' The order of Style and Locked assignments makes no difference, because both setters
            ' recompute from both fields.
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' Derives DropDownStyle from Locked first, then Style. Example: Style wlSimpleCombo with
    ''' Locked True gives DropDownList; setting Locked to False afterwards gives Simple.
    ''' </summary>
    Private Sub SetDropDownStyle()
        ' set the corresponding DropDownStyle
        If Locked Then
            ' DropDownList stops the user from typing into the edit part, and that is how locking
            ' is expressed here.
            DropDownStyle = ComboBoxStyle.DropDownList
        Else
            Select Case Style
                Case MSWLess.StyleComboConstants.wlDropdownCombo
                    DropDownStyle = ComboBoxStyle.DropDown
                Case MSWLess.StyleComboConstants.wlSimpleCombo
                    DropDownStyle = ComboBoxStyle.Simple
                Case MSWLess.StyleComboConstants.wlDropdownList
                    DropDownStyle = ComboBoxStyle.DropDownList
                Case Else
                    ' An unknown Style goes to InvalidPropertyValue and leaves DropDownStyle as it
                    ' was; the Style setter has already stored m_Style by then.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End If
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
               Public Overloads ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            ' Forwards to the base collection and is hidden from designer serialization, so the
            ' items are not written out as designer code.
            Return MyBase.Items
        End Get
    End Property

    ' VB6 List property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Default Public Property List(ByVal index As Short) As String
        Get
            ' return empty value when out of range
            Return If(index >= 0 AndAlso index < MyBase.Items.Count, CType(MyBase.Items(index), ListBoxItem).Value, "")
        End Get
        Set(ByVal value As String)
            ' An index equal to ListCount appends through AddItem, which also sets NewIndex. Any
            ' other index edits the stored ListBoxItem in place, so its ItemData is kept. Example:
            ' with 2 items, List(2) = "c" adds a third item, while List(0) = "z" renames the
            ' first.
            Try
                IgnoreChangeEvent = True
                If index = ListCount Then
                    AddItem(value)
                Else
                    CType(MyBase.Items(index), ListBoxItem).Value = value
                End If
            Finally
                ' The flag is cleared in Finally so that a failed cast or bad index does not leave
                ' later Change events suppressed.
                IgnoreChangeEvent = False
            End Try
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            ' Counts every entry in the base collection, including those added through Items
            ' directly.
            Return MyBase.Items.Count
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
                Public Overloads Property ListIndex() As Integer
        Get
            ' -1 means no selection. Setting a new index raises SelectedIndexChanged, and so
            ' Click, just as a user pick does.
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.SelectedIndex = value
        End Set
    End Property

    Public Shadows Sub Clear()
        ' Empties the list and the text with Change suppressed. The flag is forced back to False
        ' at the end whether or not a TextChanged used it up.
        IgnoreChangeEvent = True
        Items.Clear()
        Text = ""
        IgnoreChangeEvent = False
    End Sub

    ''' <summary>
    ''' Suppression flag for the Change event. It is set by list edits, Clear and
    ''' OnSelectedIndexChanged, and OnTextChanged clears it after skipping one raise, so it covers
    ''' at most a single text change.
    ''' </summary>
    Private IgnoreChangeEvent As Boolean

    ''' <summary>
    ''' Wraps the text in a ListBoxItem so an ItemData value can travel with it. Example: with items
    ''' A and B, AddItem("C") gives NewIndex 2, while AddItem("Z", 0) inserts before A, gives
    ''' NewIndex 0 and moves A and B up one position.
    ''' </summary>
    Public Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)
        Dim lbi As New ListBoxItem()
        lbi.Value = item
        Try
            IgnoreChangeEvent = True
            ' index = -1 = append
            If index < 0 Then
                ' Items.Add returns the new position; NewIndex names every added item.
                m_NewIndex = CShort(Items.Add(lbi))
            Else
                ' An index above the item count makes Insert throw, and Finally still resets the
                ' flag. m_NewIndex is only written after a successful insert.
                Items.Insert(index, lbi)
                m_NewIndex = index
            End If
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    Public Sub RemoveItem(ByVal index As Short)
        Try
            IgnoreChangeEvent = True
            ' NewIndex is not adjusted. After an earlier entry is removed, it can point one past
            ' the item it named.
            Items.RemoveAt(index)
        Finally
            IgnoreChangeEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Position of the last item added through AddItem, and 0 before any add. ItemDataValues
    ''' depends on it right after each append.
    ''' </summary>
    Private m_NewIndex As Short

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property NewIndex() As Short
        Get
            Return m_NewIndex
        End Get
    End Property

    ' store item data internally
    Public Property ItemData(ByVal index As Short) As Integer
        Get
            ' Reads the integer stored on the ListBoxItem at that position. The cast expects the
            ' entry to have been added through AddItem, List or ItemDataValues.
            Return CType(Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            CType(Items(index), ListBoxItem).ItemData = value
        End Set
    End Property


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overloads Property TopIndex() As Short
        Get
            ' While the control is hidden, the getter returns 0 and the setter does nothing, and
            ' no message reaches the window.
            If Not Visible Then Return 0
            Dim m As New Message()
            m.HWnd = Handle
            m.Msg = &H15B
            ' DefWndProc is overridden below, so this call re-enters that override; its
            ' checkingScrollEvent guard stops the loop.
            DefWndProc(m)
            ' The message result carries the index, narrowed to Short.
            Return CShort(m.Result.ToInt32())
        End Get
        Set(ByVal value As Short)
            If Not Visible Then Exit Property
            Dim m As New Message()
            m.HWnd = Handle
            m.Msg = &H15C
            ' The requested first visible row goes in WParam.
            m.WParam = New IntPtr(CInt(value))
            DefWndProc(m)
        End Set
    End Property

    Public Shadows Event Change As VB6EventHandler

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' Every text change marks the bound data as changed, including one whose Change event is
        ' suppressed.
        DataChanged = True
        If Not IgnoreChangeEvent Then VB6EventDispatcher.Raise(Me, "Change")
        ' Because the flag is cleared here, one suppression covers one TextChanged. A second text
        ' change during the same operation would raise Change.
        IgnoreChangeEvent = False
    End Sub

    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' Set when the drop-down closes and cleared right after OnSelectedIndexChanged raises Click.
    ''' </summary>
    Private pendingClickEvent As Boolean = False

    Protected Overrides Sub OnDropDownClosed(ByVal e As EventArgs)
        MyBase.OnDropDownClosed(e)
        ' flag Click event to be fired when SelectedIndex is changed by the user
        pendingClickEvent = True
    End Sub

    Public Event Scroll As VB6EventHandler

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' avoid triggering Change event when SelectedIndex is changed
        IgnoreChangeEvent = True
        ' Any TextChanged raised during the base call finds the flag set and is skipped, so a
        ' selection raises Click but not Change.
        MyBase.OnSelectedIndexChanged(e)
        IgnoreChangeEvent = False
        ' raise the Click event
        VB6EventDispatcher.Raise(Me, "Click")
        pendingClickEvent = False
        ' flag the Data as changed
        DataChanged = True
        ' Pushes the new selection to the resolved data source straight away. Typed text is pushed
        ' only when the control is left.
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

    ''' <summary>
    ''' Re-entry guard, needed because reading TopIndex inside DefWndProc calls DefWndProc again.
    ''' </summary>
    Private checkingScrollEvent As Boolean = False
    ''' <summary>
    ''' Last TopIndex seen while the list was dropped down. Example: if the list sat at 0 and a
    ''' message leaves it at 3, Scroll fires once and 3 is saved; later messages at 3 raise nothing.
    ''' </summary>
    Private saveTopIndex As Integer = 0
    ''' <summary>
    ''' Checks for scrolling after every message the default procedure handles, not after one
    ''' specific scroll message.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As Message)
        MyBase.DefWndProc(m)
        ' manage Scroll event
        If Not checkingScrollEvent Then
            checkingScrollEvent = True
            ' Only checked while the list is open. When the control is hidden, TopIndex reads 0.
            If DroppedDown AndAlso TopIndex <> saveTopIndex Then
                saveTopIndex = TopIndex
                ' raise the Scroll event
                VB6EventDispatcher.Raise(Me, "Scroll")
            End If
            checkingScrollEvent = False
        End If
    End Sub

    Public Shadows Event DropDown As VB6EventHandler

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        ' The base handler raises the WinForms DropDown event first, then the VB6 event is
        ' dispatched.
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property SelLength() As Integer
        Get
            ' Passes straight through to SelectionLength.
            Return SelectionLength
        End Get
        Set(ByVal value As Integer)
            SelectionLength = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return SelectionStart
        End Get
        Set(ByVal value As Integer)
            ' Moving the start also collapses the selection to a caret, so assign SelLength after
            ' SelStart.
            SelectionStart = value
            SelectionLength = 0
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property SelText() As String
        Get
            Return SelectedText
        End Get
        Set(ByVal value As String)
            ' The value goes through FixNullString before it replaces the selected text.
            SelectedText = FixNullString(value)
        End Set
    End Property

    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs object is handed on, so any Cancel it sets is seen once this
        ' method returns.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property Left() As Single
        Get
            ' VB6Utils converts between the VB6 units and pixels. The boolean is False for Left
            ' and Top and True for Width and Height, as the four properties and Move show.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property Top() As Single
        Get
            ' Top and Height pass an extra False that Left and Width do not take.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            ' The Width setter writes the base pixel width after converting the value.
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, which keeps the current value. Example: Move(120)
    ''' reads Top, Width and Height back in VB6 units, converts them again together with the new
    ''' left, and applies all four in one SetBounds call.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' use default values
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' set new values
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' 0 brings the control to the front; any other value sends it to the back, so 1 and -1 act
        ' alike.
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' The base handler raises the WinForms event first, and the VB6 DblClick comes after it.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Each mouse override lets the base raise its WinForms event first, then hands the event
        ' arguments and the VB6 event name to VB6Utils.DispatchMouseEvent.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Private m_MousePointer As MSWLess.MousePointerConstants = MousePointerConstants.wlDefault

    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(MSWLess.MousePointerConstants), "0")> _
    Public Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor is computed from the new pointer and the current icon before the field is
            ' stored. MouseIcon does the reverse, so whichever is set last, its call sees both
            ' current values.
            VB6Utils.SetMouseCursor(CInt(value), m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As System.Drawing.Bitmap

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(System.Drawing.Bitmap), Nothing)> _
    Public Property MouseIcon() As System.Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            ' Uses the stored pointer with the incoming icon, for the same reason as in
            ' MousePointer.
            VB6Utils.SetMouseCursor(CInt(m_MousePointer), value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overloads Property ToolTipText() As String
        Get
            ' Tooltip text is not kept in this class; both directions go through VB6Utils.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Only the key code is passed on, as an Integer; the modifier bits in KeyData are not
        ' included.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Public Shadows Event [KeyUp] As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Public Shadows Event [KeyPress] As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The whole KeyPressEventArgs is handed on.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Shadows Sub [SetFocus]()
        ' Focusing and then selecting all the text mimics VB6 SetFocus, unlike a plain Focus call.
        Focus()
        ' select all text on setting focus
        SelectAll()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
        ' Clears any suppression set by OnEnter, so the next LostFocus is raised.
        IgnoreLostFocus = False
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler

    ''' <summary>
    ''' Set in OnEnter and cleared by OnGotFocus, by OnLeave, or after one skipped LostFocus. A
    ''' LostFocus that arrives between Enter and GotFocus is swallowed.
    ''' </summary>
    Private IgnoreLostFocus As Boolean
    
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' The skip is used up once, so a later LostFocus is raised as usual.
        If IgnoreLostFocus Then
            IgnoreLostFocus = False
        Else
            VB6EventDispatcher.Raise(Me, "LostFocus")
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        ' Set before the base call so that the flag is already in place for any focus notification
        ' the base Enter handling produces.
        IgnoreLostFocus = True
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        ' After Leave, the next LostFocus must reach VB6 code, so any leftover suppression is
        ' dropped.
        IgnoreLostFocus = False
        MyBase.OnLeave(e)
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            ' Inherit and No both read as False; False is written as No, never as Inherit.
            Return (MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes)
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = If(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    ' ********************************************************
    ' * Data Binding
    ' ********************************************************

    <VB6Annotation(WarningID:=VB6WarningID.DataBindings), System.Obsolete("The DataBindings property isn't supported and always returns Nothing."), System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always Nothing; binding goes through DataSource, DataMember and DataField instead.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Set True by every text change and every selection change. Nothing in this class sets it back
    ''' to False, which is left to callers through the setter.
    ''' </summary>
    Private m_DataChanged As Boolean = False

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    Private m_DataField As String = ""

    <System.ComponentModel.Category("Data"), System.ComponentModel.DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            ' FixNullString is applied before storing, then VB6Utils.SetDataField is told that the
            ' field changed.
            m_DataField = FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    Private m_DataFormat As VB6StdDataFormat

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter does not return Nothing. Assigning Nothing
            ' makes the next read create a fresh default instance.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    Private m_DataMember As String = ""

    <System.ComponentModel.Category("Data"), System.ComponentModel.DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = FixNullString(value)
            ' DataSource and DataMember both call SetRealDataSource with the current pair, so the
            ' resolved source is worked out again whenever either one changes.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    Private m_DataSource As Object = Nothing

    <System.ComponentModel.Category("Data"), System.ComponentModel.TypeConverter(GetType(DataSourceConverter)), System.ComponentModel.Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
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

    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' Stores what SetDataFormatValues returns, not the value that was passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    Private m_RealDataSource As IVB6DataSource = Nothing

    ''' <summary>
    ''' Private, and reached only through IVB6BoundControl. m_RealDataSource is the field
    ''' SetRealDataSource receives.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' The bound value is the text, whether it was typed or picked from the list. ListIndex
            ' and ItemData are not part of it.
            Return Text
        End Get
        Set(ByVal value As Object)
            ' Incoming values are converted to a String by VB6Utils before they become the text,
            ' which raises TextChanged and marks the data as changed.
            Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Leaving the control pushes the current value, which is how typed text reaches the
        ' source; selection changes push earlier, from OnSelectedIndexChanged.
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub


    ' ********************************************************
    ' * Help support
    ' ********************************************************

    Private m_HelpContextID As Integer


    <System.ComponentModel.Category("Help"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Localizable(True)> _
    Public Property HelpContextID() As Integer
        Get
            ' Plain storage, read by ShowWhatsThis and OnHelpRequested.
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer


    <System.ComponentModel.Category("Help"), System.ComponentModel.DefaultValue(0), System.ComponentModel.Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Uses the application help file from App6 together with both IDs.
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Base help handling runs only when ShowHelp reports that it did not handle the request.
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ' ***** Automatic OLE Drag and Drop *****

    Private Sub AutomaticDragStart(ByVal data As System.Windows.Forms.DataObject)
        ' Only a non-empty selection is offered. Otherwise the DataObject stays empty, and the
        ' MouseMove handler abandons the drag.
        If SelectedText.Length > 0 Then
            data.SetData(DataFormats.Text, SelectedText)
        End If
    End Sub

    Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
        ' A Move drop deletes the dragged text from this control; a Copy or a drop with no effect
        ' leaves it in place.
        If effect = DragDropEffects.Move Then
            SelectedText = ""
        End If
    End Sub


    ''' <summary>
    ''' No effect is set unless text is offered and Copy or Move is allowed. Copy is chosen when
    ''' key-state bit &amp;H8 is set and the source allows copying, or when the source does not
    ''' allow Move; otherwise the effect is Move.
    ''' </summary>
    Private Sub AutomaticDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Nothing data comes from the placeholder arguments that OnDragLeave builds, so a leave
        ' sets no effect here.
        If VB6Utils.IsDesignMode OrElse e.Data Is Nothing Then Exit Sub
        If e.Data.GetDataPresent(DataFormats.Text, True) AndAlso (e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Move)) <> 0 Then
            If (((e.KeyState And &H8) <> 0) AndAlso ((e.AllowedEffect And DragDropEffects.Copy) <> 0)) OrElse (e.AllowedEffect And DragDropEffects.Move) = 0 Then
                e.Effect = System.Windows.Forms.DragDropEffects.Copy
            Else
                e.Effect = System.Windows.Forms.DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub AutomaticDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        If VB6Utils.IsDesignMode Then Exit Sub
        If (e.Data.GetDataPresent(DataFormats.Text, True)) Then
            ' The dropped text replaces the current selection, or is inserted at the caret when
            ' nothing is selected.
            SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
        End If
    End Sub

    ' OLE Drag & Drop events
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' The OLE events below are declared here and raised through the VB6Utils dispatch calls in
    ''' manual drop mode.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    ' OLE drag & drop properties
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
    ''' <summary>
    ''' Defaults to no drop support, which matches AllowDrop being False until OLEDropMode is set.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <System.ComponentModel.Category("Behavior"), System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), System.ComponentModel.Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            ' Stored only; it is read in Control_MouseMove to decide whether to start an automatic
            ' drag.
            Return m_OLEDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior"), System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), System.ComponentModel.Localizable(True)> _
        Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop follows this property, so both the manual and the automatic drop modes
            ' accept drops.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ' this sub handles initializing OLE drag & drop
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' handle automatic OLE drag & drop start only
        If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then
            ' A drag starts only once the pointer is outside the client area with a button held,
            ' so clicks and moves inside the box never start one.
            If Not ClientRectangle.Contains(e.Location) AndAlso e.Button <> Windows.Forms.MouseButtons.None Then

                Dim data As New DataObject()
                AutomaticDragStart(data)

                ' if data is still empty no data has been set
                If data.GetFormats().Length = 0 Then Exit Sub

                ' AllowDrop is saved and switched off during DoDragDrop so that the control cannot
                ' receive its own drag, then it is restored.
                Dim flag As Boolean = AllowDrop

                ' The control can only be the drag source
                AllowDrop = False
                ' Actually start a drag & drop operation
                Dim effect As DragDropEffects = _
                    DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                ' DoDragDrop returns only after the drop finishes, so the effect is final by the
                ' time AutomaticDragEnd reads it.
                AllowDrop = flag
                ' execute the drag end part
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter and Over share one path and differ only in the state passed to it.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data, so placeholder arguments with Nothing data and every effect
        ' allowed are built. In automatic mode AutomaticDragOver ignores them; in any other mode
        ' they reach DispatchOLEDragOverEvent with vbLeave.
        Dim de As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(de, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Automatic mode sets e.Effect itself; any other mode leaves the effect to the VB6
        ' OLEDragOver dispatch.
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' In automatic mode the base OnDragDrop is not called, so WinForms DragDrop handlers do
        ' not run for that drop.
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragIcon), System.Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property DragIcon() As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Image)
            ' Only Nothing passes silently; any other image goes to VB6Errors.UnsupportedMember.
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.DragMode), System.Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get
            ' Always reads as manual; a setter value other than vbManual goes to
            ' UnsupportedMember.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag), System.Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        ' Every call goes to UnsupportedMember, whatever the action argument is.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragDrop), System.Obsolete("DragDrop event isn't supported."), System.ComponentModel.Browsable(False)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.DragOver), System.Obsolete("DragOver event isn't supported."), System.ComponentModel.Browsable(False)> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

    ' *************************
    ' * Helper classes
    ' *************************

    ' class used to store item values
    Private Class ListBoxItem
        ''' <summary>
        ''' Display text. ToString returns it, and that is what the ComboBox shows for the entry.
        ''' </summary>
        Public Value As String
        ''' <summary>
        ''' Integer kept alongside the text, 0 until ItemData or ItemDataValues sets it.
        ''' </summary>
        Public ItemData As Integer

        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

End Class
