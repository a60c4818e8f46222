Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports VBRUN

''' <summary>
''' Represents an enhanced list box vb6-compatible checkbox-style list box.
''' </summary>
<VB6Object("VB.ListBox***", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData|LinkTopic")> _
<DefaultEvent("Click")> _
Public Class VB6CheckedListBox
   Inherits CheckedListBox
   Implements IVB6Control, IVB6BoundControl
#Region "Member variables"
   Private ItemCheckHandlerIsRunning As Boolean
   Private IgnoreChangeEvent As Boolean
   Private m_ItemDataValues As String = ""
   Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
   Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
   Private m_NewIndex As Short
   Private m_saveTopIndex As Integer = 0
   Private checkingScrollEvent As Boolean = False
   Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
   Private m_MouseIcon As Bitmap
   Private m_DataChanged As Boolean = False
   Private m_DataField As String = ""
   Private m_DataFormat As VB6StdDataFormat
   Private m_DataMember As String = ""
   Private m_DataSource As Object = Nothing
   Private m_DataFormatValues As String = ""
   Private m_RealDataSource As IVB6DataSource = Nothing
   Private m_HelpContextID As Integer
   Private m_WhatsThisHelpID As Integer
   Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual
   Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
#End Region

   ''' <summary>
   ''' One click toggles the check box, as in VB6. With the .NET default, the first click on an
   ''' unselected item only selects it.
   ''' </summary>
   Public Sub New()
      MyBase.New()
      'this is the default setting on a click
      CheckOnClick = True
   End Sub

   ''' <summary>
   ''' Method used by VB6 to store a boilerplate LineString followed by 
   ''' the DataItem list in a hidden property.
   ''' </summary>
   ''' <remarks>Should not be accessed by user code.</remarks>
   <EditorBrowsable(EditorBrowsableState.Advanced), Browsable(False), DefaultValue("")> _
   Public Property ItemDataValues() As String
      Get
         Return m_ItemDataValues
      End Get
      Set(ByVal value As String)
         'save the raw value for the serialized to generate it back later
         m_ItemDataValues = value
         ' The raw string is stored before this check, so the property reads back exactly what
         ' was assigned, Nothing included.
         If value Is Nothing Then Exit Property
         'convert the data to array: every two strings one item
         Dim items() As String = Functions.CodeStringToArray(value)
         'scan the array 
         For ndx As Integer = 0 To items.Length - 1 Step 2
            'extract item
            AddItem(items(ndx))
            ' Entries come in pairs, text then ItemData. For example, "a","1","b","x" adds a
            ' with ItemData 1 and b with ItemData 0, because a failed conversion leaves the
            ' ListBoxItem default. With an odd count, the last item also keeps 0. Items are
            ' appended after any already in the list.
            Try
               ' NewIndex names the item just added, because AddItem without an index always
               ' appends and updates it.
               ItemData(NewIndex) = CType(items(ndx + 1), Integer)
            Catch exc As Exception
            End Try
         Next
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the name of this control.
   ''' </summary>
   Public Shadows Property Name() As String Implements IVB6Component.Name
      Get
         Return MyBase.Name
      End Get
      Set(ByVal value As String)
         MyBase.Name() = value
      End Set
   End Property

   ''' <summary>
   ''' Gets the numeric value that uniquely identifies an element in a control array.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Index() As Short Implements IVB6Component.Index
      Get
         ' Computed on each read, not cached, so it follows any change to the control array.
         Return VB6Utils.GetControlIndex(Me)
      End Get
   End Property

   ''' <summary>
   ''' Gets or sets the container for this control.
   ''' </summary>
   ''' <remarks>
   ''' This is just an alias of the Parent property, except that it can be SET to a value.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Container() As Object Implements IVB6Control.Container
      Get
         ' Reads go through VB6Utils on every call rather than a stored field, so moving the
         ' control through the setter is reflected at once.
         Return VB6Utils.GetControlContainer(Me)
      End Get
      Set(ByVal value As Object)
         VB6Utils.ChangeContainer(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' Returns the parent form or container for a control.
   ''' </summary>
   ''' <remarks>
   ''' This is just an alias for the Parent read-only property..
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
      Get
         Return VB6Utils.GetControlParent(Me)
      End Get
   End Property

   ''' <summary>
   ''' Gets or sets a value that controls the type of 3-D printing for the form.
   ''' </summary>
   ''' <remarks>
   ''' Possible values: Flat, ThreeD.
   ''' </remarks>
   <Category("Appearance"), DefaultValue(GetType(VB6AppearanceConstants), "1"), Localizable(True)> _
   Public Property Appearance() As VB6AppearanceConstants
      Get
         Return m_Appearance
      End Get
      Set(ByVal value As VB6AppearanceConstants)
         'test for illegal values
         If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
         If m_Appearance <> value Then
            m_Appearance = value
            'set the border style of the underlying control
            SetBorderStyle()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the border style for a control.
   ''' </summary>
   ''' <remarks>
   ''' If BorderStyle is 1, Appearance is preserved and the text control can
   ''' get a 3D border. If BorderStyle is 0, you can still set Appearance,
   ''' but text doesn't get a border.
   ''' </remarks>
   <Category("Appearance"), DefaultValue(GetType(VB6BorderStyleConstants), "1"), Localizable(True)> _
   Public Shadows Property BorderStyle() As VB6BorderStyleConstants
      Get
         Return m_BorderStyle
      End Get
      Set(ByVal value As VB6BorderStyleConstants)
         'test for illegal values
         If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.InvalidPropertyValue(Nothing)
         If m_BorderStyle <> value Then
            'change the property and the control
            m_BorderStyle = value
            'set the border style of the underlying control
            SetBorderStyle()
         End If
      End Set
   End Property

   ''' <summary>
   ''' Actually changes the border style of the underlying .NET control
   ''' </summary>
   Private Sub SetBorderStyle()
      ' BorderStyle None wins over Appearance. Otherwise Flat maps to a single line and ThreeD
      ' to a 3D border. An Appearance set while the border is off is kept and shows once the
      ' border returns.
      If BorderStyle = VB6BorderStyleConstants.None Then
         MyBase.BorderStyle = Windows.Forms.BorderStyle.None
      ElseIf Appearance = VB6AppearanceConstants.Flat Then
         MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
      Else
         MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
      End If
   End Sub

   ''' <summary>
   ''' Gets the value identifying the style of this list box control.
   ''' </summary>
   ''' <remarks>
   ''' The underlying control is always in checkbox style, so this isn't really a property,
   ''' but a way to silence VB6 code.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Style() As ListBoxConstants
      Get
         Return ListBoxConstants.vbListBoxCheckbox
      End Get
   End Property

   ''' <summary>
   ''' Returns a value that specifies whether the list box can allow multiple selections.
   ''' </summary>
   ''' <remarks>
   ''' This property is simulated, and getting its value always returns vbMultiSelectNone.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property MultiSelect() As MultiSelectConstants
      Get
         ' Writes are discarded and reads are fixed, so migrated code that sets MultiSelect
         ' keeps running.
         Return MultiSelectConstants.vbMultiSelectNone
      End Get
      Set(ByVal value As MultiSelectConstants)
         'just do nothing
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets whether an item is selected (or checked).
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    System.Runtime.CompilerServices.IndexerName("Selected")> _
   Default Public Property Selected(ByVal index As Integer) As Boolean
      Get
         ' The default indexer reads the check state, not the selection highlight. Writing it
         ' goes through SetItemChecked, so it can raise the VB6 ItemCheck event via
         ' OnItemCheck.
         Return GetItemChecked(index)
      End Get
      Set(ByVal value As Boolean)
         SetItemChecked(index, value)
      End Set
   End Property

   ''' <summary>
   ''' Returns the number of selected items in the list box control.
   ''' </summary>
   ''' <remarks>
   ''' This property is maintaned only for backward compatibility.
   ''' Only available at runtime.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property SelCount() As Integer
      Get
         Return MyBase.CheckedItems.Count
      End Get
   End Property

   ''' <summary>
   ''' Occurs when the status of a check inside a CheckedListBox control changes.
   ''' </summary>
   ''' <remarks>
   ''' You can set the index argument to change the ItemChecked property.
   ''' </remarks>
   Public Shadows Event ItemCheck As VB6ByrefShortEventHandler
   ''' <summary>
   ''' Runs for every check change, including ones made from code. The flag below stops the
   ''' nested OnItemCheck, raised by the SetItemChecked call in this method, from dispatching the
   ''' VB6 ItemCheck a second time. The base handler runs first, so .NET ItemCheck subscribers
   ''' see the original e.NewValue.
   ''' </summary>
   Protected Overrides Sub OnItemCheck(ByVal e As System.Windows.Forms.ItemCheckEventArgs)
      MyBase.OnItemCheck(e)
      'manage recursion
      If ItemCheckHandlerIsRunning Then Exit Sub
      ItemCheckHandlerIsRunning = True

      'fire the event straightaway
      SetItemChecked(e.Index, e.NewValue = CheckState.Checked)
      VB6ByrefShortEventDispatcher.Raise(Me, "ItemCheck", CShort(e.Index))
      'the event can modify the Checked property
      e.NewValue = Functions.IIF(GetItemChecked(e.Index), CheckState.Checked, CheckState.Unchecked)

      ItemCheckHandlerIsRunning = False
   End Sub

   ''' <summary>
   ''' Gets or sets a string expression containing a specific item in a list box or in the List property of a ComboBox control.
   ''' </summary>
   Public Property List(ByVal index As Short) As String
      Get
         ' Out-of-range reads return an empty string instead of throwing. Writes have no such
         ' check.
         If index >= 0 AndAlso index < MyBase.Items.Count Then
            ' Every item is expected to be a ListBoxItem added through AddItem or List. An
            ' object placed in MyBase.Items by other means fails this cast.
            Return DirectCast(MyBase.Items(index), ListBoxItem).Value
         Else
            Return ""
         End If
      End Get
      Set(ByVal value As String)
         Try
            IgnoreChangeEvent = True
            ' Writing at index ListCount appends, so a loop can fill the list through List
            ' alone. Any other index must name an existing item, or the collection throws.
            If index = ListCount Then
               'add a new value
               AddItem(value, -1)
            Else
               'change an existing value
               DirectCast(MyBase.Items(index), ListBoxItem).Value = value
            End If
         Finally
            IgnoreChangeEvent = False
         End Try
      End Set
   End Property

   ''' <summary>
   ''' Returns the number of items in the list box or the combo box's drop-down list.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property ListCount() As Integer
      Get
         Return MyBase.Items.Count
      End Get
   End Property

   ''' <summary>
   ''' Returns or sets the currently selected item in the list box control.
   ''' </summary>
   ''' <remarks>
   ''' Only available at run time, and for single-selection list box controls only.
   ''' This is just an alias for the SelectedIndex property.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property ListIndex() As Integer
      Get
         Return MyBase.SelectedIndex
      End Get
      Set(ByVal Value As Integer)
         ' Setting goes through OnSelectedIndexChanged, so a programmatic change also raises
         ' Click and updates the bound data source. A value of -1 clears the selection.
         MyBase.SelectedIndex = Value
      End Set
   End Property

   ''' <summary>
   ''' Removes all items from the list box or combo box's drop-down list.
   ''' </summary>
   Public Shadows Sub Clear()
      IgnoreChangeEvent = True
      MyBase.Items.Clear()
      IgnoreChangeEvent = False
   End Sub

   ''' <summary>
   ''' Adds items to a list box or combo box.
   ''' </summary>
   ''' <remarks>
   ''' Parameter index can be -1 to add new items to the end of the list,
   ''' 0 to add new items to the beginning of the list or the value of ListIndex + 1 
   ''' to insert new items immediately after the one currently selected.
   ''' </remarks>
   Public Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)
      Dim lbi As New ListBoxItem
      lbi.Value = item
      Try
         IgnoreChangeEvent = True
         If index < 0 Then
            ' NewIndex names every added item.
            m_NewIndex = CShort(MyBase.Items.Add(lbi))
         Else
            ' Insert accepts positions 0 to ListCount. A larger index makes the collection
            ' throw, and the Finally block still resets IgnoreChangeEvent.
            MyBase.Items.Insert(index, lbi)
            m_NewIndex = index
         End If
      Finally
         IgnoreChangeEvent = False
      End Try
   End Sub

   ''' <summary>
   ''' Removes individual items from a list box or a combo box.
   ''' </summary>
   ''' <remarks>
   ''' The numeric value of the first element in the list is 0.
   ''' </remarks>
   Public Sub RemoveItem(ByVal index As Short)
      Try
         IgnoreChangeEvent = True
         ' Items after the removed one shift down by one index. An index outside 0..ListCount-1
         ' throws, and the Finally block still resets IgnoreChangeEvent.
         MyBase.Items.RemoveAt(index)
      Finally
         IgnoreChangeEvent = False
      End Try
   End Sub

   ''' <summary>
   ''' Returns the index of the last item added to a ListBox control or combo box.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property NewIndex() As Short
      Get
         Return m_NewIndex
      End Get
   End Property

   ''' <summary>
   ''' Returns or sets a specific number for each item in a list box or combo box.
   ''' </summary>
   ''' <remarks>
   ''' ItemData takes a Long value containing any number you want to associate with the item.
   ''' If the list box in a form is a control array, the ItemData property is array as well.
   ''' </remarks>
   Public Property ItemData(ByVal index As Short) As Integer
      Get
         ' No range check here: an index outside 0..ListCount-1 makes the collection throw.
         Return DirectCast(MyBase.Items(index), ListBoxItem).ItemData
      End Get
      Set(ByVal value As Integer)
         DirectCast(MyBase.Items(index), ListBoxItem).ItemData = value
      End Set
   End Property

   ''' <summary>
   ''' Occurs when the control moves one row or page up, down, left, or right as a result of the user clicking the scrollbar, 
   ''' dragging or clicking the scrollbox, or using arrow or page keys.
   ''' </summary>
   Public Event Scroll As VB6EventHandler
   ''' <summary>
   ''' The Scroll event is derived rather than received. After every message, the current
   ''' TopIndex is compared with the last one seen, so one Scroll is raised per change of the
   ''' first visible row, whatever caused it. The flag stops a Scroll handler that triggers more
   ''' messages from re-entering the check.
   ''' </summary>
   Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
      'let the control process all messages
      MyBase.DefWndProc(m)
      'we cannot get the MOUSE_WHEEL event, so we check the TopIndex if and when
      'any window message are processed
      'add also a lock that prevents recursive calling
      If Not Me.checkingScrollEvent Then
         Me.checkingScrollEvent = True
         ' m_saveTopIndex starts at 0, so no Scroll is raised until the first visible row moves
         ' away from row 0.
         If Me.TopIndex <> Me.m_saveTopIndex Then
            m_saveTopIndex = Me.TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
         End If
         Me.checkingScrollEvent = False
      End If
   End Sub

   ''' <summary>
   ''' Occurs when a new item has been selected by the user or programmatically.
   ''' </summary>
   ''' <remarks>
   ''' This function manages VB data-binding among its others tasks.
   ''' </remarks>
   Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
      ' Fires for any selection change, including one made through ListIndex from code, and for
      ' every mouse click on an item, so a click raises Click only here.
      ' DataChanged is set and Click raised before the data source is asked to update.
      MyBase.OnSelectedIndexChanged(e)
      'manage data-binding
      DataChanged = True
      VB6EventDispatcher.Raise(Me, "Click")
      'manage databinding
      If Not RealDataSource Is Nothing Then RealDataSource.UpdateDataSource(Me)
   End Sub

   ''' <summary>
   ''' Returns or sets the number of columns displayed on the Windows Forms ListBox.
   ''' </summary>
   ''' <remarks>
   ''' When this property is set to 0, the Windows active listbox is forced into a single column.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property Columns() As Short
      Get
         ' The column count is derived, not stored: client width divided by ColumnWidth,
         ' truncated. For example, a width of 300 with ColumnWidth 100 reads as 3. After the
         ' control grows to 450, the same setting reads back as 4.
         If Not MyBase.MultiColumn Then Return 0
         Return CShort(MyBase.ClientRectangle.Width \ MyBase.ColumnWidth)
      End Get
      Set(ByVal value As Short)
         ' Zero only switches multi-column mode off and leaves ColumnWidth as it was.
         If value = 0 Then
            MyBase.MultiColumn = False
         Else
            MyBase.MultiColumn = True
            ' ColumnWidth is fixed from the client width at the time of the call. For example,
            ' asking for 4 columns on a 310-pixel client area gives columns of 77 pixels (310 \
            ' 4). Later resizing does not recompute it.
            MyBase.ColumnWidth = MyBase.ClientRectangle.Width \ value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Occurs when the control loses the input focus.
   ''' </summary>
   Public Event Validate As VB6CancelEventHandler
   ''' <summary>
   ''' The base runs first, so .NET Validating handlers run before the VB6 Validate event. Both
   ''' work on the same e, so either can cancel.
   ''' </summary>
   Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
      'allow base class event handler to run
      MyBase.OnValidating(e)
      'dispatch event
      VB6Utils.DispatchValidate(Me, e)
   End Sub

   ''' <summary>
   ''' Returns or sets the distance between the internal left edge of an object and the 
   ''' left edge of its container.
   ''' </summary>
   ''' <remarks>
   ''' The units used for measuring the distance depend on the container's ScaleMode.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Left() As Single
      Get
         Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets the distance between the internal top edge of an object 
   ''' and the top edge of its container.
   ''' </summary>
   ''' <remark>
   ''' The units used for measuring the distance depend on the container's ScaleMode.
   ''' </remark>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Top() As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets the width of an object.
   ''' </summary>
   ''' <remark>
   ''' The units used for measuring the width depend on the container's ScaleMode.
   ''' </remark>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Width() As Single
      Get
         Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
      End Get
      Set(ByVal value As Single)
         MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets the height of an object.
   ''' </summary>
   ''' <remark>
   ''' The units used for measuring the height depend on the container's ScaleMode.
   ''' </remark>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Height() As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
      End Set
   End Property

   ''' <summary>
   ''' Moves an object.
   ''' </summary>
   ''' <param name="left">The distance between the internal left edge of an object and the left edge of its container.</param>
   ''' <param name="top">The distance between the internal top edge of an object and the top edge of its container.</param>
   ''' <param name="width">The object's new width.</param>
   ''' <param name="height">The object's new height.</param>
   Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
         Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
      ' Single.MinValue marks an omitted argument, and the current value is used instead.
      ' Passing Single.MinValue explicitly therefore also means "keep". Left is always
      ' required.
      If top = Single.MinValue Then top = Me.Top
      If width = Single.MinValue Then width = Me.Width
      If height = Single.MinValue Then height = Me.Height
      ' One SetBounds call applies all four values together instead of four separate property
      ' writes. Positions pass False and sizes pass True, as in Left, Top, Width and Height.
      Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
                   VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
   End Sub

   ''' <summary>
   ''' Places a specified object at the front or back of the z-order within its graphical level.
   ''' </summary>
   ''' <param name="position">
   ''' Use 0 (zero) (the default) to place a Windows object at the front of the z-order.
   ''' Use 1 to place a Windows object at the back of the z-order.
   ''' </param>
   Public Sub ZOrder(Optional ByVal position As Integer = 0)
      If position = 0 Then
         Me.BringToFront()
      Else
         Me.SendToBack()
      End If
   End Sub

   ''' <summary>
   ''' Returns or sets the name of the font that will be used to display text in a form or control.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property FontName() As String
      Get
         Return MyBase.Font.Name
      End Get
      Set(ByVal value As String)
         ' Font objects are immutable, so a new Font is built that keeps the other attributes.
         ' An equal value skips the rebuild.
         If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
      End Set
   End Property

   ''' <summary>
   ''' Returns or sets the height of characters in the font.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property FontSize() As Single
      Get
         Return MyBase.Font.Size
      End Get
      Set(ByVal value As Single)
         ' Same as FontName: the name and style are carried over into the new Font.
         If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets a value indicating whether the font is bold.
   ''' </summary>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
   Public Property FontBold() As Boolean
      Get
         Return MyBase.Font.Bold
      End Get
      Set(ByVal value As Boolean)
         VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets a value indicating whether the font is italic.
   ''' </summary>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
   Public Property FontItalic() As Boolean
      Get
         Return MyBase.Font.Italic
      End Get
      Set(ByVal value As Boolean)
         VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets whether the font has strikethru attribute.
   ''' </summary>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
   Public Property FontStrikethru() As Boolean
      Get
         Return MyBase.Font.Strikeout
      End Get
      Set(ByVal value As Boolean)
         VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets whether the font is underlined.
   ''' </summary>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
   Public Property FontUnderline() As Boolean
      Get
         Return MyBase.Font.Underline
      End Get
      Set(ByVal value As Boolean)
         VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the type of mouse pointer displayed when over a part of an object.
   ''' </summary>
   <Browsable(False), DefaultValue(GetType(MousePointerConstants), "0")> _
   Public Property MousePointer() As MousePointerConstants
      Get
         Return m_MousePointer
      End Get
      Set(ByVal value As MousePointerConstants)
         ' The cursor depends on both MousePointer and MouseIcon, so each setter passes the
         ' other's stored value. The cursor is applied before the field is updated.
         VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
         m_MousePointer = value
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the icon to be used as the mouse pointer.
   ''' </summary>
   <Browsable(False), DefaultValue(GetType(Bitmap), Nothing)> _
   Public Property MouseIcon() As Bitmap
      Get
         Return m_MouseIcon
      End Get
      Set(ByVal value As Bitmap)
         ' Uses the stored MousePointer, so the icon takes effect together with the current
         ' pointer setting.
         VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
         m_MouseIcon = value
      End Set
   End Property

   Public Shadows Event Click As VB6EventHandler

   Public Event DblClick As VB6EventHandler
   Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseDoubleClick(e)
      VB6EventDispatcher.Raise(Me, "DblClick")
   End Sub

   ''' <summary>
   ''' Occurs when the user presses a mouse button while an object has the focus.
   ''' </summary>
   Public Shadows Event MouseDown As VB6MouseEventHandler
   Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseDown(e)
      ' The base runs first, so .NET MouseDown handlers see the event before the VB6 one is
      ' dispatched.
      VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
   End Sub

   ''' <summary>
   ''' Occurs when the user releases a mouse button while an object has the focus.
   ''' </summary>
   Public Shadows Event MouseUp As VB6MouseEventHandler
   Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseUp(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
   End Sub

   ''' <summary>
   ''' Occurs when the user moves the mouse cursor, at a rate determined by your system.
   ''' </summary>
   Public Shadows Event MouseMove As VB6MouseEventHandler
   Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseMove(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
   End Sub

   ''' <summary>
   ''' Returns or sets the text displayed when the mouse is over the control.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property ToolTipText() As String
      Get
         Return VB6Utils.GetTooltip(Me)
      End Get
      Set(ByVal value As String)
         VB6Utils.SetTooltip(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' Occurs when an object has the focus and the user presses any key.
   ''' </summary>
   Public Shadows Event KeyDown As VB6KeyEventHandler
   Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
      MyBase.OnKeyDown(e)
      VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
   End Sub

   ''' <summary>
   ''' Occurs when the user releases a key while a control has the focus.
   ''' </summary>
   Public Shadows Event KeyUp As VB6KeyEventHandler
   Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
      MyBase.OnKeyUp(e)
      VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
   End Sub

   ''' <summary>
   ''' Occurs when the user presses and releases an ANSI key.
   ''' </summary>
   Public Shadows Event KeyPress As VB6KeyPressEventHandler
   Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
      MyBase.OnKeyPress(e)
      VB6Utils.DispatchKeyPressEvent(Me, e)
   End Sub

   ''' <summary>
   ''' Returns a handle (from Microsoft Windows) to an object's window.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property hWnd() As Integer
      Get
         ' Reading Handle creates the window if it does not exist yet.
         Return MyBase.Handle.ToInt32
      End Get
   End Property

   ''' <summary>
   ''' Moves the focus to the specified control or form.
   ''' </summary>
   Public Sub SetFocus()
      MyBase.Focus()
   End Sub

   ''' <summary>
   ''' Occurs when an object receives the focus.
   ''' </summary>
   Public Shadows Event GotFocus As VB6EventHandler
   Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
      MyBase.OnGotFocus(e)
      VB6EventDispatcher.Raise(Me, "GotFocus")
   End Sub

   ''' <summary>
   ''' Occurs when an object loses the focus.
   ''' </summary>
   Public Shadows Event LostFocus As VB6EventHandler
   Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
      MyBase.OnLostFocus(e)
      VB6EventDispatcher.Raise(Me, "LostFocus")
   End Sub

   ''' <summary>
   ''' Gets or sets a value indicating whether the text displayed 
   ''' by a control is read from right to left.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property RightToLeft() As Boolean
      Get
         ' Inherit reads as False, even when the parent is right-to-left. Writing always sets
         ' Yes or No, replacing Inherit.
         Return (MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes)
      End Get
      Set(ByVal value As Boolean)
         MyBase.RightToLeft = Functions.IIF(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
      End Set
   End Property

   ''' <summary>
   ''' Returns a value indicating if the user has changed the control's value by editing it. 
   ''' Doesn't work if the control is fed a programmatic value.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
      Get
         Return m_DataChanged
      End Get
      Set(ByVal value As Boolean)
         m_DataChanged = value
      End Set
   End Property

   ''' <summary>
   ''' On a data-bound control, returns/sets the field the control is bound to.
   ''' </summary>
   <Category("Data"), DefaultValue("")> _
   Public Property DataField() As String Implements IVB6BoundControl.DataField
      Get
         Return m_DataField
      End Get
      Set(ByVal value As String)
         m_DataField = Functions.FixNullString(value)
         'create the BindingContext
         VB6Utils.SetDataField(Me)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the VB6 standard formatter for this control.
   ''' </summary>
   ''' <remarks>
   ''' This property isn't visible in the Form Designer.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
      Get
         ' Created lazily, so the getter never returns Nothing. Assigning Nothing just makes
         ' the next read build a fresh default formatter.
         If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
         Return m_DataFormat
      End Get
      Set(ByVal value As VB6StdDataFormat)
         m_DataFormat = value
      End Set
   End Property

   ''' <summary>
   ''' On a data-bound control, returns/sets the data member name of the data source.
   ''' </summary>
   ''' <remarks>For the VB.NET Form Designer, use the DefaultValueAttribute to emulate the VB6 default value.</remarks>
   <Category("Data"), DefaultValue("")> _
   Public Property DataMember() As String Implements IVB6BoundControl.DataMember
      Get
         Return m_DataMember
      End Get
      Set(ByVal value As String)
         ' The data source is re-resolved from the current DataSource and DataMember pair, so
         ' the new value is stored first.
         m_DataMember = Functions.FixNullString(value)
         'bind to the specified datasource
         VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets the data source for this Visual Basic 6 bound control.
   ''' </summary>
   <Category("Data"), DefaultValue(GetType(Object), Nothing), TypeConverter(GetType(DataSourceConverter)), _
    Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Shadows Property DataSource() As Object Implements IVB6BoundControl.DataSource
      Get
         Return m_DataSource
      End Get
      Set(ByVal value As Object)
         ' Stored before re-resolving, for the same reason as DataMember.
         m_DataSource = value
         VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
      End Set
   End Property

   ''' <summary>
   ''' Used to serialize/deserialize desing-time data information.
   ''' </summary>
   ''' <remarks>
   ''' Maintained by the VB6Library.StandardDataSources component.
   ''' </remarks>
   <Browsable(False), DefaultValue("")> _
   Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
      Get
         Return m_DataFormatValues
      End Get
      Set(ByVal value As String)
         m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets the real DataSource information for this control during VB6 data binding,
   ''' painted with a DataMember, when either value changes.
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
   ''' Gets or sets the control's bound value.
   ''' </summary>
   Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
      Get
         ' For a list box, Text is the displayed text of the current item. Assigning it selects
         ' the first item whose text matches.
         Return MyBase.Text
      End Get
      Set(ByVal value As Object)
         MyBase.Text() = VB6Utils.ValueToBoundProperty(Of String)(value)
      End Set
   End Property

   ''' <summary>
   ''' Contains an associated context number for an object.
   ''' </summary>
   ''' <remarks>
   ''' When a user presses F1 to get help in your application, the Microsoft Windows Help 
   ''' program searches for the topic associated with that number.
   ''' Mind that VB6 applications manage the Help dispatching completely in their code.
   ''' </remarks>
   <Category("Help"), DefaultValue(0), Localizable(True)> _
   Public Property HelpContextID() As Integer
      Get
         Return m_HelpContextID
      End Get
      Set(ByVal value As Integer)
         m_HelpContextID = value
      End Set
   End Property

   ''' <summary>
   ''' Returns a value used to display a specific topic in a custom help file 
   ''' using the desired command in the WhatsThisHelp method.
   ''' </summary>
   <Category("Help"), DefaultValue(0), Localizable(True)> _
   Public Property WhatsThisHelpID() As Integer
      Get
         Return m_WhatsThisHelpID
      End Get
      Set(ByVal value As Integer)
         m_WhatsThisHelpID = value
      End Set
   End Property

   ''' <summary>
   ''' Displays the What's This help popup window using the help system identified in the WhatsThisHelpFile property.
   ''' </summary>
   Public Sub ShowWhatsThis()
      ' Uses the application-wide help file together with both IDs; which one applies is left
      ' to VB6Utils.
      VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
   End Sub

   ''' <summary>
   ''' Occurs when the user presses the F1 key while the control has the focus.
   ''' </summary>
   Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
      'if ShowHelp isn't overridden, use standard framework event handler
      If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then _
         MyBase.OnHelpRequested(e)
   End Sub

#Region "OLE drag and drop"

   ''' <summary>
   ''' Called only from Control_MouseMove in automatic drag mode. Each selected item's text goes
   ''' on its own line, including a trailing line break. With nothing selected, no data is set
   ''' and the caller starts no drag.
   ''' </summary>
   Private Sub AutomaticDragStart(ByVal data As DataObject)
      If MyBase.SelectedIndices.Count > 0 Then
         'it can be a multiple drag
         Dim sb As New System.Text.StringBuilder
         'add the values of the selected items to StringBuilder
         For Each itemIndex As Short In MyBase.SelectedIndices
            sb.AppendLine(List(itemIndex))
         Next
         'add data to the DataFormat
         data.SetData(DataFormats.Text, sb.ToString)
      ElseIf MyBase.SelectedIndex >= 0 Then
         'it is a single item drag
         data.SetData(DataFormats.Text, List(CShort(MyBase.SelectedIndex)))
      End If
   End Sub

   ''' <summary>
   ''' Items leave the list only when the target reports Move; Copy or None leave it unchanged.
   ''' Removal goes through MyBase.Items directly, not RemoveItem.
   ''' </summary>
   Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
      'the drag-and-drop operation has been completed
      If effect = DragDropEffects.Move Then
         If MyBase.SelectedIndices.Count > 0 Then
            'remove items from last to first to avoid side-effects
            For ndx As Integer = MyBase.Items.Count - 1 To 0 Step -1
               ' Walking from the last index down keeps the lower indices valid after each
               ' RemoveAt. Walking upward would skip the item following each removed one.
               If MyBase.GetSelected(ndx) Then MyBase.Items.RemoveAt(ndx)
            Next
         ElseIf MyBase.SelectedIndex >= 0 Then
            'remove single item
            MyBase.Items.RemoveAt(MyBase.SelectedIndex)
         End If
      End If
   End Sub

   Private Sub AutomaticDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As DragOverConstants)
   End Sub

   'automatic drap and drop support
   Private Sub AutomaticDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
   End Sub

   ''' <summary>
   ''' Occurs when an OLE drag/drop operation is initiated manually.
   ''' </summary>
   Public Event OLEStartDrag As VB6OLEStartDragEventHandler

   ''' <summary>
   ''' Occurs after a drop has taken place on an OLE drag-and-drop target the control.
   ''' </summary>
   Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

   ''' <summary>
   ''' Occurs during an OLE drag operation.
   ''' </summary>
   Public Event OLEDragOver As VB6OLEDragOverEventHandler

   ''' <summary>
   ''' Occurs for the drag source after a drag operation results in either a move or copy.
   ''' </summary>
   Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

   ''' <summary>
   ''' Occurs at the end of an automatic OLE drag event or when an item is manually dropped on an OLE drop target control.
   ''' </summary>
   Public Event OLEDragDrop As VB6OLEDragDropEventHandler

   ''' <summary>
   ''' Occurs on the drag source control when a drop target calls the GetData method but the data or the specified format doesn't exist.
   ''' </summary>
   Public Event OLESetData As VB6OLESetDataEventHandler

   ''' <summary>
   ''' Specifies whether the control can act as an OLE drag-and-drop 
   ''' source and under what conditions.
   ''' </summary>
   <Localizable(True), DefaultValue(GetType(OLEDragConstants), "0"), Category("Behavior")> _
   Public Property OLEDragMode() As OLEDragConstants
      Get
         Return m_OLEDragMode
      End Get
      Set(ByVal value As OLEDragConstants)
         m_OLEDragMode = value
      End Set
   End Property

   ''' <summary>
   ''' If you set the OLEDropMode property to vbOLEDropAutomatic, Visual Basic 
   ''' automatically handles the drop, when an OLE drag-and-drop operation is 
   ''' completed on the control.
   ''' In this mode Visual Basic moves or copies text in a ListBox or ComboBox 
   ''' automatically, without initiating the OLEDragDrop event. If ListBox's Style 
   ''' property is set to 1 - Checkbox, or Text Box or Rich Text Box automatically 
   ''' allows copying and moving formatted text.
   ''' </summary>
   ''' <remarks>
   ''' The standard values are: vbOLEDropNone = 0, vbOLEDropManual = 1, 
   ''' vbOLEDropAutomatic = 2
   ''' </remarks>
   <Category("Behavior"), Localizable(True), DefaultValue(GetType(OLEDropConstants), "0")> _
   Public Property OLEDropMode() As OLEDropConstants
      Get
         Return m_OLEDropMode
      End Get
      Set(ByVal value As OLEDropConstants)
         m_OLEDropMode = value
         ' Drops are accepted in both manual and automatic mode; only vbOLEDropNone turns
         ' AllowDrop off.
         MyBase.AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
      End Set
   End Property

   ''' <summary>
   ''' A drag starts only in automatic drag mode, and only when the pointer leaves the client
   ''' area with a button held. Moves inside the control remain ordinary mouse moves.
   ''' </summary>
   Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
         Handles MyBase.MouseMove
      'is the control in OLEAutomatic drop mode?
      If OLEDragMode = OLEDragConstants.vbOLEDragAutomatic Then
         'are we leaving the client boundaries?
         If Not Me.ClientRectangle.Contains(e.Location) AndAlso e.Button <> MouseButtons.None Then
            'auto-initiate a drag-and-drop operation
            Dim data As New DataObject
            'let the data be supplied by the AutomaticDragStart method
            AutomaticDragStart(data)
            ' An object with no formats means nothing was selected, so no drag is started.
            If data.GetFormats.Length = 0 Then Exit Sub
            'do the DragDrop
            Dim tmpAllowDrop As Boolean = MyBase.AllowDrop
            ' AllowDrop is switched off while the drag runs, so the control does not accept its
            ' own data as a drop. It is restored once DoDragDrop returns, which happens only
            ' after the drop completes or is cancelled.
            MyBase.AllowDrop = False
            Dim effect As System.Windows.Forms.DragDropEffects _
               = MyBase.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
            MyBase.AllowDrop = tmpAllowDrop
            'let the effect be dispatched by the AutomaticDragEnd method
            AutomaticDragEnd(effect)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Begin an OLE drag operation.
   ''' </summary>
   Public Sub OLEDrag()
      VB6Utils.StartOLEDragDrop(Me)
   End Sub

   Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragEnter(e)
      ProcessDragOver(e, DragOverConstants.vbEnter)
   End Sub

   Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragOver(e)
      ProcessDragOver(e, DragOverConstants.vbOver)
   End Sub

   Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
      MyBase.OnDragLeave(e)
      ' DragLeave supplies no DragEventArgs, so an empty one is built. It has no data and a
      ' zero position, and lets the leave take the same path as enter and over.
      Dim tmpArgs As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, _
                                    DragDropEffects.All, DragDropEffects.All)
      ProcessDragOver(tmpArgs, DragOverConstants.vbLeave)
   End Sub

   ''' <summary>
   ''' In automatic drop mode, user code gets no OLEDragOver event. Otherwise every enter, over
   ''' and leave is dispatched with its state.
   ''' </summary>
   Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As DragOverConstants)
      'is the control in OLEAutomatic drop mode?
      If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
         'in automatic mode we need more processing here
         AutomaticDragOver(e, state)
      Else
         'dispatch the event to user code
         VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
      End If
   End Sub

   ''' <summary>
   ''' In automatic drop mode the base OnDragDrop is not called, so neither the .NET DragDrop
   ''' event nor OLEDragDrop is raised.
   ''' </summary>
   Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
      'is the control in OLEAutomatic drop mode?
      If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
         'in automatic mode we need more processing here
         AutomaticDragDrop(e)
      Else
         'raises the DragDrop event (override is needed in case of an exception)
         MyBase.OnDragDrop(e)
         'dispatch the event to user code
         VB6Utils.DispatchOLEDragDropEvent(Me, e)
      End If
   End Sub

#End Region

   <Browsable(False)> _
   <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
   Public Property DragIcon() As System.Drawing.Image
      Get
         Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
         ' Nothing is accepted, so migrated code that clears the icon still runs. Any other
         ' value reports an error.
         If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
      End Set
   End Property

   <Browsable(False)> _
   <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
   Public Property DragMode() As DragModeConstants
      Get
         Return DragModeConstants.vbManual
      End Get
      Set(ByVal value As DragModeConstants)
         ' vbManual, the value the getter reports, is the only one accepted.
         If value <> DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
      End Set
   End Property

   <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
   <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
   Public Sub Drag(Optional ByVal action As Object = Nothing)
      VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
   End Sub

   <Browsable(False)> _
   <Obsolete("DragDrop event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
   Public Shadows Event DragDrop As VB6DragDropEventHandler

   <Browsable(False)> _
   <Obsolete("DragOver event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
   Public Shadows Event DragOver As VB6DragOverEventHandler

   <Browsable(False)> _
   <Obsolete("The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkItem)> _
   Public Property LinkItem() As String
      Get
         Return ""
      End Get
      Set(ByVal value As String)
         ' Nothing and the empty string both pass; any other text reports an error.
         If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The LinkItem property isn't supported. Assigning a non-empty value to this property throws an exception")
      End Set
   End Property

   <Browsable(False)> _
   <Obsolete("The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkTimeout)> _
   Public Property LinkTimeout() As Short
      Get
         Return Nothing
      End Get
      Set(ByVal value As Short)
         ' Nothing for a Short is 0, so zero is accepted and any other value reports an error.
         If value <> Nothing Then VB6Errors.UnsupportedMember(Me, "The LinkTimeout property isn't supported. Assigning a non-zero value to this property throws an exception")
      End Set
   End Property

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

   <Browsable(False)> _
   <Obsolete("The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkMode)> _
   Public Property LinkMode() As Short
      Get
         Return Nothing
      End Get
      Set(ByVal value As Short)
         ' As with LinkTimeout, only zero passes without an error.
         If value <> Nothing Then VB6Errors.UnsupportedMember(Me, "The LinkMode property isn't supported. Assigning a non-zero value to this property throws an exception")
      End Set
   End Property

   <Browsable(False)> _
   <Obsolete("The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkTopic)> _
   Public Property LinkTopic() As String
      Get
         Return ""
      End Get
      Set(ByVal value As String)
         ' Same rule as LinkItem: only Nothing or an empty string passes.
         If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, _
             "The LinkTopic property isn't supported. Assigning a non-empty value to this property throws an exception")
      End Set
   End Property

   <Browsable(False)> _
   <Obsolete("The LinkClose event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkClose)> _
   Public Event LinkClose As VB6EventHandler

   <Browsable(False)> _
   <Obsolete("The LinkError event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
   Public Event LinkError As VB6ByrefShortEventHandler

   <Browsable(False)> _
   <Obsolete("The LinkNotify event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkNotify)> _
   Public Event LinkNotify As VB6EventHandler

   <Browsable(False)> _
   <Obsolete("The LinkOpen event isn't supported.")> _
   <VB6Annotation(WarningID:=VB6WarningID.LinkOpen)> _
   Public Event LinkOpen As VB6ByrefShortEventHandler

   ''' <summary>
   ''' Inner class to implement a VB.NET/VB6 compatible ListBox control.
   ''' Used because the classic ListBox object is readonly.
   ''' </summary>
   Private Class ListBoxItem
      Public Value As String
      Public ItemData As Integer

      ''' <summary>
      ''' The base list box displays each item through ToString, so the shown text follows Value.
      ''' The fields are mutable so that List can rename an item in place.
      ''' </summary>
      Public Overrides Function ToString() As String
         Return Value
      End Function
   End Class
End Class
