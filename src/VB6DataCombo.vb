' Makes a Windows Forms ComboBox act like a VB6 DataCombo: it fills its list from an ADO recordset
' reached through a row source, keeps a bound value in step with a separate data source, and
' re-raises framework events with VB6 signatures. Row data goes from RowSource and RowMember
' through VB6Utils.GetRealDataSource into RealRowSource. Refill then walks that recordset and
' builds DataListItem entries: the display value comes from ListField, and the bound value comes
' from BoundColumn, or from ListField when BoundColumn is empty. The bound side goes from
' DataSource and DataMember to m_RealDataSource, which pushes a value in through BoundValue after
' each refill and takes it back when the control is left. Text is the shared key: BoundValue,
' SelectedItem and MatchedWithList all find their item by a whole, case-insensitive match of Text.
' The key and mouse handlers share the incremental-search state in SearchText, LastKeyPress and
' KeyHasBeenProcessed.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports vb = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

''' --------------------------------------------------------------------------------
''' <include file='doc/DataCombo.xml' path='doc/class[@name="VB6DataCombo"]/*' />
''' --------------------------------------------------------------------------------
<VB6Object("MSDataListLib.DataCombo", DefaultMember:="Text", TranslateProperties:="Locked=Locked6", IgnoreMembers:="Bindings")> _
<DefaultEvent("Click")> _
Public Class VB6DataCombo : Inherits ComboBox : Implements IVB6Control, IVB6BoundControl, IVB6DataConsumer

#Region "Private variables"

	''' <summary>
	''' The row settings BoundColumn, ListField, RowMember and RowSource each call Refill when
	''' set.
	''' </summary>
	Private m_BoundColumn As String = ""
	''' <summary>
	''' Names the recordset field each item displays; while it is empty, Refill returns before
	''' clearing or rebuilding the list.
	''' </summary>
	Private m_ListField As String = ""
	Private m_RowMember As String = ""
	''' <summary>
	''' Holds the object exactly as assigned. RealRowSource holds what VB6Utils.GetRealDataSource
	''' resolves from it together with RowMember.
	''' </summary>
	Private m_RowSource As Object = Nothing
	''' <summary>
	''' Declared WithEvents so that DataSourceOpen on whichever source is current triggers Refill.
	''' Assigning a new source moves the handler to that source.
	''' </summary>
	Private WithEvents RealRowSource As IVB6DataSource = Nothing
	''' <summary>
	''' With dblBasicMatching the KeyPress handler returns at once and the framework's own key
	''' handling applies.
	''' </summary>
	Private m_MatchEntry As MSDataListLib.MatchEntryConstants = MSDataListLib.MatchEntryConstants.dblBasicMatching
	''' <summary>
	''' The prefix typed so far for incremental matching. It is cleared by a control character, a
	''' mouse down, a MatchEntry change, a KeyUp with no processed KeyPress before it, and a pause
	''' of more than four seconds.
	''' </summary>
	Private SearchText As String = ""
	''' <summary>
	''' Set by the KeyPress handler and read and cleared by the KeyUp handler, so each KeyUp can
	''' tell whether its key reached the search.
	''' </summary>
	Private KeyHasBeenProcessed As Boolean = False
	''' <summary>
	''' Time of the last character added to SearchText; compared only while SearchText is not empty.
	''' </summary>
	Private LastKeyPress As DateTime
	Private m_BoundText As String = ""
	Private m_Locked As Boolean = False
	''' <summary>
	''' Combined with m_Locked in SetDropDownStyle to choose the framework DropDownStyle.
	''' </summary>
	Private m_Style As MSDataListLib.StyleConstants = MSDataListLib.StyleConstants.dbcDropdownCombo

	''' <summary>
	''' Set to True by every text change and every selection change.
	''' </summary>
	Private m_DataChanged As Boolean = False
	Private m_DataField As String = ""
	''' <summary>
	''' Created on first read of DataFormat when still Nothing.
	''' </summary>
	Private m_DataFormat As VB6StdDataFormat
	Private m_DataMember As String = ""
	Private m_DataSource As Object = Nothing
	Private m_DataFormatValues As String = ""
	''' <summary>
	''' Passed to VB6Utils.SetRealDataSource whenever DataSource or DataMember changes. Refill and
	''' the Leave handler use it only when it is not Nothing.
	''' </summary>
	Private m_RealDataSource As IVB6DataSource = Nothing

	''' <summary>
	''' Passed to VB6Utils.SetMouseCursor together with m_MouseIcon, so each setter uses the other's
	''' stored value.
	''' </summary>
	Private m_MousePointer As MSDataListLib.MousePointerConstants = MSDataListLib.MousePointerConstants.dblDefault
	Private m_MouseIcon As Bitmap
	Private m_HelpContextID As Integer
	Private m_WhatsThisHelpID As Integer

	''' <summary>
	''' When set to vbOLEDragAutomatic, Control_MouseMove starts a drag by itself.
	''' </summary>
	Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
	''' <summary>
	''' The setter also keeps AllowDrop in step with this value.
	''' </summary>
	Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

	''' <summary>
	''' Does nothing beyond the base constructor; all state comes from the field initializers above.
	''' </summary>
	Public Sub New()
	End Sub

#End Region

#Region "Control"

	''' <summary>
	''' Shadows the base Name to satisfy IVB6Component; it reads and writes the base property
	''' directly.
	''' </summary>
	Public Shadows Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal value As String)
			MyBase.Name = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			' The index is computed by VB6Utils from this control each time it is read, not
			' stored.
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Property Container() As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(ByVal value As Object)
			VB6Utils.ChangeContainer(Me, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property

#End Region

#Region "DataCombo-specific members"

	' Even if the DataCombo class is "derived" from ComboBox, it looks and behaves
	' much like other VB6 controls, notably in respect to data-binding

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Appearance() As MSDataListLib.AppearanceConstants
		Get
			' Only FlatStyle.Flat reads as dblFlat. Popup, System and Standard all read as dbl3D.
			If FlatStyle = FlatStyle.Flat Then Return MSDataListLib.AppearanceConstants.dblFlat Else Return MSDataListLib.AppearanceConstants.dbl3D
		End Get
		Set(ByVal value As MSDataListLib.AppearanceConstants)
			Select Case value
				Case MSDataListLib.AppearanceConstants.dblFlat
					FlatStyle = Windows.Forms.FlatStyle.Flat
				Case MSDataListLib.AppearanceConstants.dbl3D
					FlatStyle = Windows.Forms.FlatStyle.Standard
				Case Else
					' Any value other than the two constants goes to
					' VB6Errors.InvalidPropertyValue, and FlatStyle is left unchanged.
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End Set
	End Property

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="BoundColumn"]/*' />
	''' ----------------------------------------------------------------------------
	<Category("Data") _
	 , DefaultValue("")> _
	Public Property BoundColumn() As String
		Get
			Return m_BoundColumn
		End Get
		Set(ByVal value As String)
			m_BoundColumn = value
			' Rebuilding the list makes every item take its bound value from the new column at
			' once.
			Refill()
		End Set
	End Property

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="ListField"]/*' />
	''' ----------------------------------------------------------------------------
	<Category("Data") _
	 , DefaultValue("")> _
	Public Property ListField() As String
		Get
			Return m_ListField
		End Get
		Set(ByVal value As String)
			m_ListField = value
			' The rebuild reads display values from the new field; an empty name stops Refill
			' before the old items are cleared.
			Refill()
		End Set
	End Property

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="RowMember"]/*' />
	''' ----------------------------------------------------------------------------
	<Category("Data") _
	 , DefaultValue("")> _
	Public Property RowMember() As String
		Get
			Return m_RowMember
		End Get
		Set(ByVal value As String)
			' After normalizing the name, the real source is resolved again from the current
			' RowSource. Whichever of RowSource and RowMember is set last resolves with both
			' values.
			m_RowMember = Functions.FixNullString(value)
			RealRowSource = VB6Utils.GetRealDataSource(RowSource, RowMember)
			Refill()
		End Set
	End Property

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="RowSource"]/*' />
	''' ----------------------------------------------------------------------------
	<Category("Data") _
	 , DefaultValue("")> _
	Public Property RowSource() As Object
		Get
			Return m_RowSource
		End Get
		Set(ByVal Value As Object)
			' Resolves from the incoming Value, not from m_RowSource, because the field is only
			' assigned on the next line.
			RealRowSource = VB6Utils.GetRealDataSource(Value, RowMember)
			m_RowSource = Value
			Refill()
		End Set
	End Property

	' A DataSource has just re-opened: try to fill ourselves again
	Private Sub RealRowSource_DataSourceOpen(ByVal sender As Object, ByVal e As EventArgs) Handles RealRowSource.DataSourceOpen
		' Refill re-reads the recordset, so the list picks up whatever rows the reopened source
		' now has.
		Refill()
	End Sub

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="MatchEntry"]/*' />
	''' ----------------------------------------------------------------------------
	<Category("Behavior") _
	 , DefaultValue(0)> _
	Public Property MatchEntry() As MSDataListLib.MatchEntryConstants
		Get
			Return m_MatchEntry
		End Get
		Set(ByVal Value As MSDataListLib.MatchEntryConstants)
			m_MatchEntry = Value
			' Clearing the prefix keeps text typed under the old mode from carrying into the new
			' one.
			SearchText = ""
		End Set
	End Property

	Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
		' nop if basic match; a control char resets the search
		If MatchEntry = MSDataListLib.MatchEntryConstants.dblBasicMatching Then Exit Sub
		' For example, Backspace or Escape starts the next search from an empty prefix.
		If Char.IsControl(e.KeyChar) Then SearchText = "": Exit Sub

		' prevent default processing
		e.Handled = True

		' reset search if it is more than 4 seconds since last press
		If SearchText.Length > 0 Then
			' For example, typing "b" and then "o" within four seconds searches for "bo". If five
			' seconds pass before the "o", the search starts again with just "o".
			If Now.Subtract(LastKeyPress).TotalSeconds > 4 Then SearchText = ""
		End If
		' add pressed char
		SearchText += e.KeyChar
		' make up for KeyUp bug
		KeyHasBeenProcessed = True
		' save time
		LastKeyPress = Now
		' perform search
		Dim index As Integer = FindMatchingItem(SearchText, False)
		' A prefix with no matching item leaves the selection as it is. The character is still
		' swallowed because Handled was already set.
		If index >= 0 Then SelectedIndex = index
	End Sub

	Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
		' this code compensates for a bug in the KeyUp event: occasionally the event
		' is raised twice in a row: twice KeyDown but once KeyPress; when a user
		' types real fast this prevents KeyPress to fire exactly once between two
		' KeyDown events. This in turns confuses the incremental-search code
		If Not KeyHasBeenProcessed Then SearchText = ""
		' Cleared here so that the next KeyUp resets the search unless a KeyPress sets the flag
		' again before it.
		KeyHasBeenProcessed = False
	End Sub

	Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
		' Clicking drops the typed prefix, so the next key press starts a new search.
		SearchText = ""
	End Sub

	''' <summary>
	''' Search an item that matches a string
	''' </summary>
	Private Function FindMatchingItem(ByVal search As String, ByVal exactSearch As Boolean) As Integer
		' Both sides are lowercased, so matching ignores case; "BO" finds "Boston".
		search = search.ToLower
		' loop on all items to find the first one that matches `search`
		Dim s As String
		For index As Integer = 0 To Items.Count - 1
			' Every item is read as a DataListItem. The scan is linear and returns at the first
			' hit, so duplicate display values resolve to the lowest index.
			s = GetDataListItem(index).DisplayValue.ToLower()
			' do the matching if possible
			If exactSearch Then
				' match if the item matches entirely
				If s = search Then Return index
			Else
				' match if the item starts with the search string
				If s.StartsWith(search) Then Return index
			End If
		Next
		' -1 means no match; every caller tests the result with >= 0 or < 0.
		Return -1
	End Function

	''' <summary>
	''' Return the DataListItem at the specified index or Nothing
	''' </summary>
	Private Function GetDataListItem(ByVal index As Integer) As DataListItem
		' A negative index gives Nothing instead of indexing Items; this is why callers can pass
		' SelectedIndex without checking it first.
		If index >= 0 Then Return Items(index) Else Return Nothing
	End Function

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Property BoundText() As String
		Get
			' BoundValue is Nothing when Text matches no item; an empty string is returned then.
			Dim v As Object = BoundValue
			If v Is Nothing Then Return ""
			' Converts whatever type the bound field held into its string form.
			Return v.ToString()
		End Get
		Set(ByVal value As String)
			' The setter goes through BoundValue, so the item is chosen by a case-insensitive
			' comparison of bound values as strings.
			BoundValue = value
		End Set
	End Property

	' this property returns True if the Text is in the Items list
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property MatchedWithList() As Boolean
		Get
			' try to match the whole Text
			Return FindMatchingItem(Text, True) >= 0
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property SelectedItem() As Object
		Get
			' try to match the whole Text
			Dim index As Integer = FindMatchingItem(Text, True)
			' Returns Nothing when Text matches no item exactly. Otherwise it returns the item's
			' Bookmark, which Refill fills in only when the recordset supports bookmarks.
			If index < 0 Then Return Nothing
			' get return value from item
			Return GetDataListItem(index).Bookmark
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property VisibleCount() As Short
		Get
			' assume same height as 0-th item, or same as font
			Dim h As Integer = CInt(Me.Font.GetHeight) + 1
			' For example, a DropDownHeight of 106 and an item height of 15 give 106 \ 15 = 7
			' visible items. With no items, a font height of 13.6 gives CInt(13.6) + 1 = 15.
			If Items.Count > 0 Then h = GetItemHeight(0)
			' return the number of potentially visible items
			Return CShort(DropDownHeight \ h)
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False) _
	 , Runtime.CompilerServices.IndexerName("VisibleItems")> _
	Default Public ReadOnly Property VisibleItems(ByVal index As Integer) As Object
		Get
			' The offset must lie inside the visible window and inside the item list. With a top
			' index of 10, VisibleItems(3) returns the Bookmark of item 13.
			If index < 0 OrElse index >= VisibleCount OrElse GetTopIndex() + index >= Items.Count Then
				VB6Errors.InvalidPropertyValue(Nothing)
			End If
			' get the return value
			Return GetDataListItem(GetTopIndex() + index).Bookmark
		End Get
	End Property

	' return the index of the first visible item
	Private Function GetTopIndex() As Integer
		' The Win32 combo box message that returns the zero-based index of the first item shown in
		' the list part.
		Const CB_GETTOPINDEX As Integer = &H15B
		Dim m As New Message()
		m.HWnd = Handle
		m.Msg = CB_GETTOPINDEX
		' The message goes straight to DefWndProc, so this control's own WndProc does not see it;
		' the answer comes back in m.Result.
		DefWndProc(m)
		Return CShort(CInt(m.Result))
	End Function

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="Refill"]/*' />
	''' ----------------------------------------------------------------------------
	Private Refilling As Boolean

	Public Sub Refill()
		' Mono's Items.Clear refreshes the control, and Refresh refills it: the nested call
		' returns at once.
		If Refilling Then Return
		' The flag is set before any work and cleared in Finally, so it is reset even when an
		' early Exit Sub or an exception leaves the method.
		Refilling = True
		Try
		' exit if there isn't a real RowSource
		Dim rs As ADODB.Recordset = VB6Utils.GetAdoRecordset(RealRowSource)
		' Exit Sub inside the Try still runs the Finally block, so Refilling is reset.
		If rs Is Nothing Then Exit Sub
		' exit if ListField isn't defined
		If String.IsNullOrEmpty(ListField) Then Exit Sub
		' fill the list
		Me.Items.Clear()
		' move to the first record
		Dim hasMoved As Boolean
		' hasMoved is passed to RecordsetMoveFirst, and its value afterwards decides whether rs is
		' closed once the loop ends. The loop runs only when the move succeeds.
		If VB6Utils.RecordsetMoveFirst(rs, hasMoved) Then
			Dim boundField As String
			Dim item As DataListItem
			Do While Not rs.EOF
				' get the value1 (ListField) and value2 (Bookmark) for the Item
				boundField = Functions.IIF(String.IsNullOrEmpty(BoundColumn), ListField, BoundColumn)
				' The constructor takes the display value, then the bound value, then Nothing.
				item = New DataListItem(rs.Fields(ListField).Value, rs.Fields(boundField).Value, Nothing)
				' don't try to read Bookmark unless the Recordset supports it
				If rs.Supports(ADODB.CursorOptionEnum.adBookmark) Then
					' The stored Bookmark is what SelectedItem and VisibleItems return.
					item.Bookmark = rs.Bookmark
				End If
				' add the Item to the List
				Me.Items.Add(item)
				' Without this call rs.EOF would never become True and the loop would not end.
				rs.MoveNext()
			Loop
		End If
		' unlock the Recordset if necessary
		If hasMoved Then
			' The recordset is closed only when hasMoved is True.
			rs.Close()
		End If
		' try to restore the current value
		If RealDataSource IsNot Nothing Then RealDataSource.UpdateBoundControl(Me)
		Finally
			' Cleared last, so a Refresh triggered by the list changes inside the Try does not
			' start a second fill.
			Refilling = False
		End Try
	End Sub

	' force a new fill when the control must be redrawn
	Public Overrides Sub Refresh()
		MyBase.Refresh()
		' Every Refresh rebuilds the list from the recordset; the Refilling guard stops the nested
		' call.
		Refill()
	End Sub

#End Region

#Region "Control-specific members"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Property Locked() As Boolean
		Get
			Return m_Locked
		End Get
		Set(ByVal value As Boolean)
			m_Locked = value
			' Locked takes priority over Style: while it is True, the style is always
			' DropDownList, so the user cannot type text.
			SetDropDownStyle()
		End Set
	End Property

	<RefreshProperties(RefreshProperties.All) _
	 , Category("Behavior") _
	 , Localizable(True) _
	 , DefaultValue(False)> _
	Public Property Locked6() As Boolean
		Get
			' Locked6 is the designer-visible alias that maps to Locked, and it stores nothing of
			' its own.
			Return Locked
		End Get
		Set(ByVal value As Boolean)
			Locked = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Style() As MSDataListLib.StyleConstants
		Get
			Return m_Style
		End Get
		Set(ByVal value As MSDataListLib.StyleConstants)
			m_Style = value
			' m_Style is stored before validation, so an invalid value stays stored even though
			' SetDropDownStyle rejects it.
			SetDropDownStyle()
		End Set
	End Property

	Private Sub SetDropDownStyle()
		If Locked Then
			' DropDownList lets the user only pick existing items, which is how a locked control
			' refuses free text.
			MyBase.DropDownStyle = ComboBoxStyle.DropDownList
		Else
			Select Case Style
				Case MSDataListLib.StyleConstants.dbcDropdownCombo
					MyBase.DropDownStyle = ComboBoxStyle.DropDown
				Case MSDataListLib.StyleConstants.dbcSimpleCombo
					MyBase.DropDownStyle = ComboBoxStyle.Simple
				Case MSDataListLib.StyleConstants.dbcDropdownList
					MyBase.DropDownStyle = ComboBoxStyle.DropDownList
				Case Else
					' An unknown Style is reported only while the control is unlocked, because the
					' Locked branch never reads Style.
					VB6Errors.InvalidPropertyValue(Nothing)
			End Select
		End If
	End Sub

#End Region

#Region "Common control events"

	' need to redefine the Click event due to the ByRef Short argument
	' of VB6 events, which tells the area of the control that was clicked

	Public Shadows Event Click As VB6ByrefShortEventHandler
	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		MyBase.OnClick(e)

		Dim button As Short = GetMouseArea()
		' The area code from GetMouseArea is passed to the VB6-style Click handlers.
		VB6ByrefShortEventDispatcher.Raise(Me, "Click", button)
	End Sub

	Public Shadows Event DblClick As VB6ByrefShortEventHandler
	Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
		MyBase.OnDoubleClick(e)

		Dim button As Short = GetMouseArea()
		' Uses the same area codes as Click.
		VB6ByrefShortEventDispatcher.Raise(Me, "DblClick", button)
	End Sub

	Private Function GetMouseArea() As Short

		' Reads the current cursor position instead of an event argument, because Click and
		' DoubleClick supply no coordinates.
		Dim pos As Point = PointToClient(Control.MousePosition)
		Dim button As Integer = 1	' assume the edit area

		' The below-the-bottom test takes precedence over the button test. Positions come from
		' Control.MousePosition, converted to client coordinates.
		If pos.Y > ClientRectangle.Bottom Then
			' the mouse is below the control's bottom border, on the list
			button = 2
		ElseIf pos.X > ClientRectangle.Right - SystemInformation.VerticalScrollBarWidth Then
			' the mouse is on the dropdown button
			button = 0
		End If

		' The codes are 0 for the dropdown button, 1 for the edit area and 2 for the list. For
		' example, in a control 121 pixels wide with a 17-pixel scroll bar width, X values above
		' 104 count as the button.
		Return CShort(button)
	End Function

	Public Shadows Event MouseDown As VB6MouseEventHandler
	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDown(e)

		' The base handler runs first; DispatchMouseEvent then raises the VB6-style MouseDown.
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

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property SelLength() As Integer
		Get
			Return SelectionLength
		End Get
		Set(ByVal value As Integer)
			SelectionLength = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property SelStart() As Integer
		Get
			Return SelectionStart
		End Get
		Set(ByVal value As Integer)
			SelectionStart = value
			' Setting SelStart collapses any selection to a caret at that position, which
			' SelectionStart alone would not do.
			SelectionLength = 0
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property SelText() As String
		Get
			Return SelectedText
		End Get
		Set(ByVal value As String)
			' FixNullString normalizes the value before it replaces the selected text.
			SelectedText = Functions.FixNullString(value)
		End Set
	End Property

	Public Shadows Event Change As VB6EventHandler
	Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
		MyBase.OnTextChanged(e)

		' Every text change, including the assignments made by OnSelectedIndexChanged, marks the
		' bound data as changed before Change is raised.
		DataChanged = True
		VB6EventDispatcher.Raise(Me, "Change")
	End Sub

	<Obsolete("The DataBindings property isn't supported and always returns Nothing.") _
	 , VB6Annotation(WarningID:=VB6WarningID.DataBindings) _
	 , Browsable(False)> _
	Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
		Get
			Return Nothing		' never used
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public ReadOnly Property hWnd() As Integer
		Get
			' Reading Handle creates the window if it does not exist yet.
			Return Handle.ToInt32
		End Get
	End Property

	Public Shadows Event Validate As VB6CancelEventHandler
	Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
		MyBase.OnValidating(e)

		' Runs after the base Validating handlers, so VB6-style handlers see the same
		' CancelEventArgs they may have set.
		VB6Utils.DispatchValidate(Me, e)
	End Sub

#End Region

#Region "Properties and methods replaced by framework"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Left() As Single
		Get
			' The Boolean flag is False for positions (Left, Top) and True for sizes (Width,
			' Height) throughout these conversions.
			Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Top() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Width() As Single
		Get
			Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
		End Get
		Set(ByVal value As Single)
			MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property Height() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
		End Get
		Set(ByVal value As Single)
			MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
		End Set
	End Property

	Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
		' Single.MinValue marks an omitted argument. Move(100) keeps the current top, width and
		' height, read in VB6 units and converted back to pixels.
		If top = Single.MinValue Then top = Me.Top
		If width = Single.MinValue Then width = Me.Width
		If height = Single.MinValue Then height = Me.Height
		Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
	End Sub

	Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
		' Zero brings the control to the front; any other value sends it to the back.
		If position = 0 Then BringToFront() Else SendToBack()
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property ToolTipText() As String
		Get
			Return VB6Utils.GetTooltip(Me)
		End Get
		Set(ByVal value As String)
			VB6Utils.SetTooltip(Me, value)
		End Set
	End Property

	Public Shadows Event KeyDown As VB6KeyEventHandler
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyDown(e)
		' The key code is passed as an Integer, which is what the VB6-style handlers receive.
		VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
	End Sub

	Public Shadows Event KeyUp As VB6KeyEventHandler
	Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyUp(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
	End Sub

	Public Shadows Event KeyPress As VB6KeyPressEventHandler
	Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
		MyBase.OnKeyPress(e)
		VB6Utils.DispatchKeyPressEvent(Me, e)
	End Sub

	Public Shadows Sub SetFocus()
		Me.Focus()
	End Sub

	Public Shadows Event GotFocus As VB6EventHandler
	Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
		MyBase.OnGotFocus(e)

		VB6EventDispatcher.Raise(Me, "GotFocus")
	End Sub

	Public Shadows Event LostFocus As VB6EventHandler
	Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
		MyBase.OnLostFocus(e)

		VB6EventDispatcher.Raise(Me, "LostFocus")
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Shadows Property RightToLeft() As Boolean
		Get
			' Both Inherit and No read as False.
			Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
		End Get
		Set(ByVal value As Boolean)
			' True maps to RightToLeft.Yes and False to RightToLeft.No, so Inherit can never be
			' set through this property.
			MyBase.RightToLeft = Functions.IIF(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.") _
	 , VB6Annotation(WarningID:=VB6WarningID.Object) _
	 , Browsable(False)> _
	Public Overloads ReadOnly Property [Object]() As Object
		Get
			Return Me
		End Get
	End Property

#End Region

#Region "Properties and events related to data-binding"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
		Get
			Return m_DataChanged
		End Get
		Set(ByVal value As Boolean)
			m_DataChanged = value
		End Set
	End Property

	<Category("Data") _
	 , DefaultValue("")> _
	Public Property DataField() As String Implements IVB6BoundControl.DataField
		Get
			Return m_DataField
		End Get
		Set(ByVal value As String)
			m_DataField = Functions.FixNullString(value)
			' VB6Utils.SetDataField is called after the field is stored, so it sees the new name.
			VB6Utils.SetDataField(Me)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
		Get
			' Created on first read, so the getter never returns Nothing unless Nothing was
			' assigned afterwards.
			If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
			Return m_DataFormat
		End Get
		Set(ByVal value As VB6StdDataFormat)
			m_DataFormat = value
		End Set
	End Property

	<Category("Data") _
	 , DefaultValue("")> _
	Public Property DataMember() As String Implements IVB6DataConsumer.DataMember, IVB6BoundControl.DataMember
		Get
			Return m_DataMember
		End Get
		Set(ByVal value As String)
			m_DataMember = Functions.FixNullString(value)
			' The real data source is resolved again with the new member and the current
			' DataSource.
			VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
		End Set
	End Property

	<DefaultValue(GetType(Object), Nothing) _
	 , Editor(GetType(DataSourceEditor), GetType(Drawing.Design.UITypeEditor)) _
	 , Category("Data") _
	 , TypeConverter(GetType(DataSourceConverter))> _
	Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
		Get
			Return m_DataSource
		End Get
		Set(ByVal value As Object)
			m_DataSource = value
			' The real data source is resolved again with the new source and the current
			' DataMember.
			VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
		End Set
	End Property

	<Browsable(False) _
	 , DefaultValue("")> _
	Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
		Get
			Return m_DataFormatValues
		End Get
		Set(ByVal value As String)
			' The value stored is what VB6Utils.SetDataFormatValues returns, not necessarily the
			' string passed in.
			m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
		End Set
	End Property

	Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
		Get
			Return m_RealDataSource
		End Get
		Set(ByVal value As IVB6dataSource)
			m_RealDataSource = value
		End Set
	End Property

	Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
		Get
			' try to match the whole Text
			Dim index As Integer = FindMatchingItem(Text, True)
			' Only a whole, case-insensitive match of Text yields a bound value; any other text
			' gives Nothing.
			If index >= 0 Then Return GetDataListItem(index).BoundValue Else Return Nothing
		End Get
		Set(ByVal value As Object)
			' Comparison is by lowercased string form, so assigning 5 selects an item whose bound
			' value is the string "5".
			Dim v As String = value.ToString.ToLower
			' search the item that matches `value`
			For index As Integer = 0 To Items.Count - 1
				' The first match wins; later items with the same bound value can never be chosen
				' this way.
				If GetDataListItem(index).BoundValue.ToString.ToLower = v Then
					' this can raise the SelectedIndexChanged, update the datasource, etc.
					SelectedIndex = index
					Exit Property
				End If
			Next
			' not found, reset selection
			SelectedIndex = -1
		End Set
	End Property

	Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
		MyBase.OnSelectedIndexChanged(e)

		' At design time the base handler still runs, but Text and DataChanged are left alone.
		If VB6Utils.IsDesignMode Then Exit Sub
		If SelectedIndex >= 0 Then
			' display the corresponding Text
			Text = GetDataListItem(SelectedIndex).DisplayValue
		Else
			' Clearing the selection blanks Text, which raises Change through OnTextChanged.
			Text = ""
		End If
		' don't wait until the control loses the focus
		DataChanged = True
	End Sub

	Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
		If RealDataSource IsNot Nothing Then
			' Writes the current bound value back when focus leaves the control. This pairs with
			' the UpdateBoundControl call at the end of Refill, which reads it in.
			RealDataSource.UpdateDataSource(Me)
		End If
	End Sub

#End Region

#Region "Other properties and methods"

	<Browsable(False) _
	 , DefaultValue(GetType(MSDataListLib.MousePointerConstants), "0")> _
	Public Property MousePointer() As MSDataListLib.MousePointerConstants
		Get
			Return m_MousePointer
		End Get
		Set(ByVal value As MSDataListLib.MousePointerConstants)
			' The cursor is computed from the new pointer and the stored icon before the field is
			' updated.
			VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
			m_MousePointer = value
		End Set
	End Property

	<Browsable(False) _
	 , VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1) _
	 , DefaultValue(GetType(Bitmap), Nothing)> _
	Public Property MouseIcon() As Bitmap
		Get
			Return m_MouseIcon
		End Get
		Set(ByVal value As Bitmap)
			' The cursor is computed from the stored pointer and the new icon before the field is
			' updated.
			VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
			m_MouseIcon = value
		End Set
	End Property

	<Category("Help") _
	 , DefaultValue(0) _
	 , Localizable(True)> _
	Public Property HelpContextID() As Integer
		Get
			Return m_HelpContextID
		End Get
		Set(ByVal value As Integer)
			m_HelpContextID = value
		End Set
	End Property

	<Category("Help") _
	 , DefaultValue(0) _
	 , Localizable(True)> _
	Public Property WhatsThisHelpID() As Integer
		Get
			Return m_WhatsThisHelpID
		End Get
		Set(ByVal value As Integer)
			m_WhatsThisHelpID = value
		End Set
	End Property

	Public Sub ShowWhatsThis()
		' Uses the help file of VB6Methods.App6 and both help ids; VB6Utils decides which id
		' applies.
		VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
	End Sub

	Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
		' The base handler runs only when VB6Utils.ShowHelp returns False.
		If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
			' do the default processing
			MyBase.OnHelpRequested(e)
		End If
	End Sub

#End Region

#Region "Drag-and-drop support"

	Private Sub AutomaticDragStart(ByVal data As DataObject)
		' add the text for the current item
		If MyBase.SelectedIndex >= 0 Then
			' The selected item is cast to DataListItem, as everywhere else in this class.
			Dim dli As DataListItem = CType(Items(MyBase.SelectedIndex), DataListItem)
			' Only the display text is offered. With no selection the DataObject has no formats
			' and Control_MouseMove gives up.
			data.SetData(DataFormats.Text, dli.DisplayValue)
		End If
	End Sub

	Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
		' A Move result removes the dragged item from the list only; the recordset is not touched,
		' and the next Refill brings the row back.
		If effect = DragDropEffects.Move Then
			' remove current item
			If MyBase.SelectedIndex >= 0 Then Items.RemoveAt(SelectedIndex)
		End If
	End Sub

	Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
	End Sub

	Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
	End Sub

#Region "Common control OLE drag-and-drop events"

	Public Event OLEStartDrag As VB6OLEStartDragEventHandler
	Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
	Public Event OLEDragOver As VB6OLEDragOverEventHandler
	Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
	Public Event OLEDragDrop As VB6OLEDragDropEventHandler
	Public Event OLESetData As VB6OLESetDataEventHandler

	<Category("Behavior") _
	 , DefaultValue(GetType(VBRUN.OLEDragConstants), "0") _
	 , Localizable(True)> _
	Public Property OLEDragMode() As VBRUN.OLEDragConstants
		Get
			Return m_OLEDragMode
		End Get
		Set(ByVal value As VBRUN.OLEDragConstants)
			m_OLEDragMode = value
		End Set
	End Property

	<Category("Behavior") _
	 , DefaultValue(GetType(VBRUN.OLEDropConstants), "0") _
	 , Localizable(True)> _
	Public Property OLEDropMode() As VBRUN.OLEDropConstants
		Get
			Return m_OLEDropMode
		End Get
		Set(ByVal value As VBRUN.OLEDropConstants)
			m_OLEDropMode = value
			' AllowDrop is True for every mode except vbOLEDropNone.
			Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
		End Set
	End Property

	''' <summary>
	''' Runs in addition to the OnMouseMove override, which still dispatches the VB6 MouseMove
	''' event.
	''' </summary>
	Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
		' check whether this control should trigger the dragging
		If OLEDragMode <> VBRUN.OLEDragConstants.vbOLEDragAutomatic Then Exit Sub

		' don't initiate drag and drop if it ain't going to work
		If Not ClientRectangle.Contains(e.Location) AndAlso e.Button <> MouseButtons.None Then
			' The drag starts only when the pointer has left the client area with a button held
			' down.
			Dim data As New DataObject()
			AutomaticDragStart(data)
			' if there is no data to drag, give up
			If data.GetFormats.Length = 0 Then Exit Sub
			' prevent dropping the data onto ourselves
			Const none As DragDropEffects = DragDropEffects.Copy Or DragDropEffects.Move
			Dim oldAllowDrop As Boolean = AllowDrop
			' DoDragDrop does not return until the drag ends, so turning AllowDrop off for that
			' time stops this control from accepting its own data.
			AllowDrop = False
			' The drag offers Copy or Move; the effect chosen by the target decides whether
			' AutomaticDragEnd removes the item.
			Dim effect As DragDropEffects = DoDragDrop(data, none)
			AllowDrop = oldAllowDrop
			AutomaticDragEnd(effect)
		End If
	End Sub

	Public Sub OLEDrag()
		' Starts the drag through VB6Utils, independent of OLEDragMode.
		VB6Utils.StartOLEDragDrop(Me)
	End Sub

	Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragEnter(e)
		' Enter, Over and Leave all go through ProcessDragOver with their VB6 state constant.
		ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
	End Sub

	Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragOver(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
	End Sub

	Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
		MyBase.OnDragLeave(e)
		' build a fake DragEventArgs
		Dim de As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
		' DragLeave carries no drag data, so the handlers receive an args object with no data and
		' all effects allowed.
		ProcessDragOver(de, VBRUN.DragOverConstants.vbLeave)
	End Sub

	Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
		' In automatic mode VB6Utils.DispatchOLEDragOverEvent is not called, so no VB6 OLEDragOver
		' event is raised.
		If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
			AutomaticDragOver(e, state)
		Else
			VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
		End If
	End Sub

	Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
		' In automatic mode the base OnDragDrop is skipped, so neither the framework DragDrop nor
		' the VB6 OLEDragDrop event is raised.
		If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
			AutomaticDragDrop(e)
		Else
			MyBase.OnDragDrop(e)
			' Runs after the base handler, so VB6 handlers are called after any framework DragDrop
			' handlers.
			VB6Utils.DispatchOLEDragDropEvent(Me, e)
		End If
	End Sub

#End Region

#Region "Whidbey control drag-and-drop events and properties"

	<Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.") _
	 , VB6Annotation(WarningID:=VB6WarningID.DragIcon) _
	 , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Overloads Property DragIcon() As Drawing.Image
		Get
			' Always Nothing, whatever was assigned before.
			Return Nothing		' never used
		End Get
		Set(ByVal value As Drawing.Image)
			' Assigning Nothing is accepted and does nothing; any image goes to
			' VB6Errors.UnsupportedMember.
			If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
		End Set
	End Property

	<Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.") _
	 , VB6Annotation(WarningID:=VB6WarningID.DragMode) _
	 , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
	 , Browsable(False)> _
	Public Overloads Property DragMode() As VBRUN.DragModeConstants
		Get
			' always return 0 - vbManual because dragging is handled differently
			Return VBRUN.DragModeConstants.vbManual
		End Get
		Set(ByVal value As VBRUN.DragModeConstants)
			' OK if the caller attempts to set it to 0
			If value <> VBRUN.DragModeConstants.vbManual Then
				' Any mode other than vbManual goes to VB6Errors.UnsupportedMember.
				VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
			End If
		End Set
	End Property

	''' ----------------------------------------------------------------------------
	''' <include file='doc/DataCombo.xml' path='doc/member[@name="Drag"]/*' />
	''' ----------------------------------------------------------------------------
	<Obsolete("The Drag method isn't supported. Invoking this method throws an exception.") _
	 , VB6Annotation(WarningID:=VB6WarningID.Drag)> _
	Public Overloads Sub Drag(Optional ByVal action As Object = Nothing)
		' Every call goes to VB6Errors.UnsupportedMember, whatever action is passed.
		VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
	End Sub

	<Obsolete("DragDrop event isn't supported.") _
	 , VB6Annotation(WarningID:=VB6WarningID.DragDrop) _
	 , Browsable(False)> _
	Public Shadows Event DragDrop As VB6DragDropEventHandler

	<Obsolete("DragOver event isn't supported.") _
	 , VB6Annotation(WarningID:=VB6WarningID.DragOver) _
	 , Browsable(False)> _
	Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

#End Region

End Class
