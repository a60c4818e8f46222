Imports System.ComponentModel
Imports System.Drawing.Design
Imports DorteTia.VB6Library.Events

''' <summary>
''' Represents a Visual Basic 6 DataList control.
''' </summary>
''' <remarks>
''' This control supports the MousePointer properties and the WhatsThis Help feature
''' of Visual Basic 6.
''' </remarks>
<VB6Object("MSDataListLib.DataList", DefaultMember:="Text", IgnoreMembers:="Bindings", TranslateProperties:="Locked=Locked6")> _
<DefaultEvent("Click")> _
Public Class VB6DataList : Inherits ListBox : Implements IVB6Control : Implements IVB6BoundControl

    Private m_Appearance As MSDataListLib.AppearanceConstants = MSDataListLib.AppearanceConstants.dbl3D

    ' the name of the control
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ' the control index within a control array
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ' the control container
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(CType(Me, IVB6Control))
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ' the parent of this control, i.e. Me.Container
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' 3D appearance (mapped to BorderStyle)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Appearance As MSDataListLib.AppearanceConstants
        Get
            ' Any border other than Fixed3D, including None, reads back as dblFlat.
            If BorderStyle = BorderStyle.Fixed3D Then
                Return MSDataListLib.AppearanceConstants.dbl3D
            Else
                Return MSDataListLib.AppearanceConstants.dblFlat
            End If
        End Get
        Set(value As MSDataListLib.AppearanceConstants)
            ' Any value other than dbl3D gives a single-line border, never None.
            If value = MSDataListLib.AppearanceConstants.dbl3D Then
                BorderStyle = BorderStyle.Fixed3D
            Else
                BorderStyle = BorderStyle.FixedSingle
            End If
        End Set
    End Property

    ' the value to be stored in the control source referenced by the DataSource property
    <Category("Data"), DefaultValue("")>
    Public Property BoundColumn As String
        Get
            Return m_BoundColumn
        End Get
        Set(value As String)
            m_BoundColumn = value
            Refill()
        End Set
    End Property
    Private m_BoundColumn As String = ""

    ' the name of the column that will be displayed in the control
    <Category("Data"), DefaultValue("")>
    Public Property ListField As String
        Get
            Return m_ListField
        End Get
        Set(value As String)
            m_ListField = value
            Refill()
        End Set
    End Property
    Private m_ListField As String = ""

    ' Data tables list to show
    <Category("Data"), DefaultValue("")>
    Public Property RowMember As String
        Get
            Return m_RowMember
        End Get
        Set(value As String)
            m_RowMember = Functions.FixNullString(value)
            ' m_RowMember is stored first because RowMember is read back here to resolve the real
            ' row source.
            RealRowSource = VB6Utils.GetRealDataSource(RowSource, RowMember)
            Refill()
        End Set
    End Property
    Private m_RowMember As String = ""

    ' this stores the actual source for the List items
    Private WithEvents RealRowSource As IVB6DataSource = Nothing

    ' the data source(s) used to fill the lists
    <Category("Data"), DefaultValue("")>
    Public Property RowSource As Object
        Get
            Return m_RowSource
        End Get
        Set(value As Object)
            ' The real source is resolved from the incoming value before m_RowSource is stored, so
            ' the RowSource getter isn't needed yet; Refill runs only after both are set.
            RealRowSource = VB6Utils.GetRealDataSource(value, RowMember)
            m_RowSource = value
            Refill()
        End Set
    End Property
    Private m_RowSource As Object = Nothing

    ''' <summary>
    ''' Refill does nothing while no recordset is available, so the list is loaded here once the
    ''' source has opened.
    ''' </summary>
    Private Sub RealRowSource_DataSourceOpen(sender As Object, e As EventArgs) Handles RealRowSource.DataSourceOpen
        Refill()
    End Sub

    ' the behaviour when user hit a key in order to navigate to some list entry
    <Category("Behavior"), DefaultValue(GetType(MSDataListLib.MatchEntryConstants), "0"), Localizable(True)>
    Public Property MatchEntry As MSDataListLib.MatchEntryConstants
        Get
            Return m_MatchEntry
        End Get
        Set(value As MSDataListLib.MatchEntryConstants)
            m_MatchEntry = value
            ' reset the currently searched text
            SearchText = ""
        End Set
    End Property
    Private m_MatchEntry As MSDataListLib.MatchEntryConstants = MSDataListLib.MatchEntryConstants.dblBasicMatching

    ' text written so far, to allow navigating to the next items
    Private SearchText As String = ""

    ' True if we successfully handled a keypress
    Private KeyHasBeenProcessed As Boolean = False

    ' last time the user pressed a key
    Private LastKeyPress As DateTime

    Private m_BoundText As String = ""

    ' required to allow the user navigating to some item by searching it through the keyboard
    Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' basic matching is left to the standard list behaviour
        If MatchEntry = MSDataListLib.MatchEntryConstants.dblBasicMatching Then Return
        ' Reset string if it's a control key
        If Char.IsControl(e.KeyChar) Then
            SearchText = ""
            Return
        End If
        ' kill the event
        e.Handled = True
        ' if more than 4 seconds have elapsed between two keystrokes, reset the search text
        If SearchText.Length > 0 AndAlso Now.Subtract(LastKeyPress).TotalSeconds > 4 Then
            SearchText = ""
        End If
        ' add this character to the search buffer
        SearchText &= e.KeyChar
        ' This flag pairs with the KeyUp handler. Keys that raise no KeyPress, such as arrow keys,
        ' reach KeyUp with the flag still False, which clears the search buffer.
        KeyHasBeenProcessed = True
        LastKeyPress = Now
        ' search an item that begins with the string typed so far
        Dim matchIndex As Integer = FindMatchingItem(SearchText, False)
        ' When nothing matches, the selection is kept, but the character stays in the buffer.
        ' Later keys extend a prefix that can't match until the timeout or a control key clears
        ' it.
        If matchIndex >= 0 Then SelectedIndex = matchIndex
    End Sub

    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' reset search buffer in case of certain keystrokes
        If Not KeyHasBeenProcessed Then SearchText = ""
        KeyHasBeenProcessed = False
    End Sub

    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' reset search buffer when clicking the control
        SearchText = ""
    End Sub

    ' search the index of the item that begins with a given string (case insensitive)
    ' return -1 if not found
    Private Function FindMatchingItem(ByVal search As String, ByVal exactSearch As Boolean) As Integer
        Dim itemText As String
        '
        search = search.ToLower()
        For i As Integer = 0 To Items.Count - 1
            ' Every entry in Items is cast to DataListItem, so this relies on Refill being the
            ' code that adds the items.
            itemText = GetDataListItem(i).DisplayValue.ToLower
            If exactSearch Then
                If itemText = search Then Return i
            Else
                If itemText.StartsWith(search) Then Return i
            End If
        Next
        Return -1
    End Function

    Private Function GetDataListItem(itemIndex As Integer) As DataListItem
        ' A negative index yields Nothing; an index at or beyond Items.Count is passed to Items
        ' unchanged.
        If itemIndex >= 0 Then
            Return CType(Items.Item(itemIndex), DataListItem)
        Else
            Return Nothing
        End If
    End Function

    ' Returns the BoundColumn of the currently selected item.
    ' The property's value comes from the recordset if the BoundColumn was specified in the control.
    ' Otherwise, the string value comes from CStr(this.SelectedItem)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property BoundText As String
        Get
            Dim value As Object = BoundValue
            If value Is Nothing Then Return ""
            Return value.ToString()
        End Get
        Set(value As String)
            BoundValue = value
        End Set
    End Property

    ' Gets a value indicating whether there is a data value that matches the Text property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property MatchedWithList As Boolean
        Get
            Return (FindMatchingItem(Text, True) >= 0)
        End Get
    End Property

    ' Returns an object reference to the value of corresponding item in the Bookmarks collection
    ' (which corresponds to the current item in the ItemData collection)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property SelectedItem As Object
        Get
            ' This shadows ListBox.SelectedItem and returns the record bookmark, not the item. It
            ' is Nothing when nothing is selected and also when the recordset didn't support
            ' bookmarks during Refill.
            Dim item As DataListItem = CType(MyBase.SelectedItem, DataListItem)
            If item Is Nothing Then Return Nothing
            Return item.Bookmark
        End Get
    End Property

    ' visible count
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property VisibleCount As Short
        Get
            ' When the list is empty, the row height falls back to the font height plus one pixel.
            ' Partial rows are dropped: a client height of 135 with rows of 13 gives 10.
            Dim itemHeight As Integer = CInt(Font.GetHeight()) + 1
            If Items.Count > 0 Then itemHeight = GetItemHeight(0)
            Return CShort(ClientRectangle.Height \ itemHeight)
        End Get
    End Property

    ' this pseudo-array holds the list of visible items
    ' each item in this array is a bookmark
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public ReadOnly Property VisibleItems(index As Integer) As Object
        Get
            ' The index counts from TopIndex. With TopIndex 5, 10 visible rows and 12 items, index
            ' 6 maps to item 11, and index 7 would point past the last item.
            If index < 0 OrElse index >= VisibleCount OrElse TopIndex + index >= Items.Count Then
                ' raise error 380: "Invalid property value"
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            Return GetDataListItem(TopIndex + index).Bookmark
        End Get
    End Property

    ' refill the lists with the new data values
    Private Refilling As Boolean

    Public Sub Refill()
        ' Mono's Items.Clear refreshes the control, and Refresh refills it: the nested call
        ' returns at once.
        If Refilling Then Return
        Refilling = True
        Try
        ' Both early returns happen before Items.Clear, so a missing recordset or an empty
        ' ListField leaves the current items and selection as they are.
        Dim rs As ADODB.Recordset = VB6Utils.GetAdoRecordset(RealRowSource)
        If rs Is Nothing Then Return
        ' if there is no field name in listfield, then do nothing
        If String.IsNullOrEmpty(ListField) Then Return
        ' clear the current contents
        Items.Clear()
        ' assume a non-scrollable cursor
        Dim reopen As Boolean
        ' Items were already cleared above, so if the cursor can't be positioned the list stays
        ' empty instead of keeping the old rows.
        If Not VB6Utils.RecordsetMoveFirst(rs, reopen) Then Return
        ' loop on all records in the recordset
        Do Until rs.EOF
            ' for boundcolumn, use the same value as listfield if the property is empty
            Dim boundField As String = If(String.IsNullOrEmpty(Me.BoundColumn), ListField, Me.BoundColumn)
            ' create a new datalist item
            Dim item As New DataListItem(rs.Fields.Item(ListField).Value, rs.Fields.Item(boundField).Value, Nothing)
            ' store the bookmark of the record if possible
            If rs.Supports(ADODB.CursorOptionEnum.adBookmark) Then item.Bookmark = rs.Bookmark
            ' add the item to the datalist
            Items.Add(item)
            ' MoveNext must stay the last step of the loop body; without it rs.EOF never turns
            ' True and the loop never ends.
            rs.MoveNext()
        Loop
        ' close the recordset if it has been reopened
        If reopen Then rs.Close()

        ' notify the DataSource that we have done
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateBoundControl(Me)
        Finally
            Refilling = False
        End Try
    End Sub

    ''' <summary>
    ''' Every Refresh call also reloads the items from the row source, which rebuilds the whole
    ''' list.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Refill()
    End Sub

    ' locked (mapped to the Enabled property)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Locked As Boolean
        Get
            ' Locked is stored as the inverse of Enabled, so a locked list is also disabled and
            ' takes no mouse or keyboard input.
            Return Not Enabled
        End Get
        Set(value As Boolean)
            Enabled = Not value
        End Set
    End Property

    ''' <summary>
    ''' The VB6Object attribute translates Locked to this member, which only forwards to Locked.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Locked6 As Boolean
        Get
            Return Locked
        End Get
        Set(value As Boolean)
            Locked = value
        End Set
    End Property

    ' Data bindings
    ' Not supported
    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    Public ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    ' returns the window handle as an integer value
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' Reading Handle creates the window if it doesn't exist yet.
            Return Handle.ToInt32
        End Get
    End Property

    Public Event Validate As Events.VB6CancelEventHandler
    ''' <summary>
    ''' The base class runs first, so .NET Validating handlers see the event before the VB6 Validate
    ''' dispatch.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' dispatch the event to VB6 code (for compatibility reasons)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ' coordinates, in twips, relative to the container (Me.Container)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ' coordinates, in twips, relative to the container (Me.Container)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ' dimensions, in twips
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ' dimensions, in twips
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue means "keep the current value", so it can't be passed as a real coordinate.
    ''' SetBounds applies all four values at once instead of laying out the control four times.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, _
               Optional ByVal top As Single = Single.MinValue, _
               Optional ByVal width As Single = Single.MinValue, _
               Optional ByVal height As Single = Single.MinValue)

        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), _
             VB6Utils.ToPixelY(Me, top, False, False), _
             VB6Utils.ToPixelX(Me, width, True), _
             VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' change the ZOrder
    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Zero brings the control to the front; any other value sends it to the back.
        If position = 0 Then
            MyBase.BringToFront()
        Else
            MyBase.SendToBack()
        End If
    End Sub

    Public Event Click As Events.VB6EventHandler
    Public Event DblClick As Events.VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' don't raise DblClick event if over an empty area (to mimic VB6 behaviour)
        If Items.Count > 0 AndAlso TopIndex + e.Y \ ItemHeight < Items.Count Then
            VB6EventDispatcher.Raise(Me, "DblClick")
        End If
    End Sub

    Public Event MouseDown As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ' the tooltip text
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Event KeyDown As Events.VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub

    Public Event KeyUp As Events.VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub

    Public Event KeyPress As Events.VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ' sets the focus on this control
    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Event GotFocus As Events.VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub
    Public Event LostFocus As Events.VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ' true if the text is right-to-left
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Inherit reads as False, like No.
            Return (MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes)
        End Get
        Set(value As Boolean)
            MyBase.RightToLeft = Functions.IIF(value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property

    ' Not supported: use directly properties of Me
    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

#Region "Implementation of the IVB6Boundcontrol interface"

    ' True if the BoundValue changed value
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    ' the DataField property
    <Category("Data"), DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(value As String)
            m_DataField = Functions.FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    ' the DataFormat property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' The format object is created on first read, so the getter never returns Nothing,
            ' even after Nothing has been assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    ' the DataMember property
    <Category("Data"), DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(value As String)
            m_DataMember = Functions.FixNullString(value)
            ' DataMember and DataSource both re-resolve the binding from the current pair of
            ' values, so the order in which they are set doesn't matter.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    ' the datasource currently used
    Private m_RealDataSource As IVB6DataSource = Nothing
    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    ' the DataSource property
    <Category("Data"), DefaultValue(GetType(Object), Nothing)>
    <Editor(GetType(VB6Library.DataSourceEditor), GetType(UITypeEditor))>
    <TypeConverter(GetType(VB6Library.DataSourceConverter))>
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    ' the DataFormatValues property
    <Browsable(False), DefaultValue("")>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(value As String)
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

    ' the BoundValue property
    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' TryCast gives Nothing both when nothing is selected and when the selected entry
            ' isn't a DataListItem.
            Dim item As DataListItem = TryCast(MyBase.SelectedItem, DataListItem)
            If item Is Nothing Then
                Return Nothing
            Else
                Return item.BoundValue
            End If
        End Get
        Set(value As Object)
            ' The comparison is a case-insensitive match on ToString, and the first matching item
            ' is selected. When no item matches, the selection is cleared.
            Dim bound As String = value.ToString.ToLower()

            For i As Integer = 0 To Items.Count - 1
                If GetDataListItem(i).BoundValue.ToString.ToLower = bound Then
                    SelectedIndex = i
                    Return
                End If
            Next
            ' reset selected item if not found
            SelectedIndex = -1
        End Set
    End Property

    ' Raised when the selected item has changed
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' This runs for every selection change, including those made in code such as the
        ' BoundValue setter, not only for user clicks.
        DataChanged = True
    End Sub

    ''' <summary>
    ''' The selected value is written back to the data source only when focus leaves the control,
    ''' not on each selection change.
    ''' </summary>
    Private Sub BoundPropertyChanged(sender As System.Object, e As System.EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub
#End Region

    ' Mouse pointer
    <Browsable(False), DefaultValue(GetType(MSDataListLib.MousePointerConstants), "0")>
    Public Property MousePointer As MSDataListLib.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As MSDataListLib.MousePointerConstants)
            ' The helper gets the new pointer with the current icon, and the field is updated only
            ' after the call.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Dim m_MousePointer As MSDataListLib.MousePointerConstants = MSDataListLib.MousePointerConstants.dblDefault

    ' the MouseIcon property
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), Browsable(False), DefaultValue(GetType(Bitmap), Nothing)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(value As Bitmap)
            ' The helper gets the current pointer with the new icon.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Bitmap

    ' the value of the HelpContextID property used by the PopupMenu method
    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ' the value of the WhatsThisHelpID property
    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ' show the What'ThisHelp icon
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(hlpevent As HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when the VB6 help
        ' lookup didn't handle the request.
        Dim handled As Boolean = VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
        If Not handled Then MyBase.OnHelpRequested(hlpevent)
    End Sub

    ' Automatic OLE drag-drop implementation
    Private Sub AutomaticDragStart(data As DataObject)
        ' If some items are selected, then include all their text in the data to be dragged
        If SelectedIndices.Count > 0 Then
            ' AppendLine ends every item with a line break, including the last one.
            Dim sb As New System.Text.StringBuilder
            Dim itemIndex As Short
            Dim dlitem As DataListItem
            For Each itemIndex In SelectedIndices
                dlitem = CType(Items(itemIndex), DataListItem)
                sb.AppendLine(dlitem.DisplayValue)
            Next
            data.SetData(DataFormats.Text, sb.ToString)

        ElseIf SelectedIndex >= 0 Then
            ' Otherwise, include the text of the Text property (the current item)
            Dim item As DataListItem = CType(Items(SelectedIndex), DataListItem)
            ' Store the item's text as ToString format
            data.SetData(DataFormats.Text, item.DisplayValue)
        End If
    End Sub

    Private Sub AutomaticDragEnd(effect As DragDropEffects)
        ' if the user has moved the text from here to another dest, delete the selected
        ' items; otherwise, do nothing
        If effect = DragDropEffects.Move Then
            If SelectedIndices.Count > 0 Then
                ' Walking backward keeps the indices still to be visited valid; removing ascending
                ' would shift them. For example, with items 2 and 5 selected, deleting 2 first
                ' turns the old item 6 into index 5, and the wrong row would go.
                For i As Integer = Items.Count - 1 To 0 Step -1
                    ' Only the displayed items are removed, and the recordset is left untouched,
                    ' so the next Refill brings the moved rows back.
                    If GetSelected(i) Then Items.RemoveAt(i)
                Next
            ElseIf SelectedIndex >= 0 Then
                Items.RemoveAt(SelectedIndex)
            End If
        End If
    End Sub

    Private Sub AutomaticDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        ' do nothing
    End Sub

    Private Sub AutomaticDragDrop(e As DragEventArgs)
        ' don't let the control drop text because the item is populated
        ' with DataBinding
        ' do nothing
    End Sub

    Public Event OLEStartDrag As Events.VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As Events.VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As Events.VB6OLEDragDropEventHandler
    Public Event OLESetData As Events.VB6OLESetDataEventHandler

    ' automatic or manual drags?
    <Localizable(True), DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Category("Behavior")>
    Public Property OLEDragMode As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As VBRUN.OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

    ' automatic or manual drops?
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True), Category("Behavior")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone makes the control a drop target.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    ' required by the OLEDragMode Automatic implementation
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then

            ' An automatic drag starts only when the pointer leaves the client area with a button
            ' held, so dragging inside the list still moves the selection.
            If Not Me.ClientRectangle.Contains(e.Location) AndAlso e.Button <> Windows.Forms.MouseButtons.None Then

                Dim data As New DataObject
                ' customizes the data object to be dragged
                AutomaticDragStart(data)
                ' With no selection, AutomaticDragStart adds no format, and no drag starts.
                If data.GetFormats.Length = 0 Then Return
                ' temporarily disable the AllowDrop property
                Dim oldAllowDrop As Boolean = Me.AllowDrop
                ' With AllowDrop off, the control can't accept its own dragged data as a drop
                ' target.
                Me.AllowDrop = False
                ' DoDragDrop blocks until the drop finishes or is cancelled, so AllowDrop is
                ' restored and AutomaticDragEnd runs only after the outcome is known.
                Dim effect As DragDropEffects = Me.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                ' restore the AllowDrop property
                Me.AllowDrop = oldAllowDrop
                ' update the source component
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    ' start a manual drag
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' create a fake DragEventArgs instance in which nothing is allowed, if required
        Dim fakeArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(fakeArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ' handle dragging
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            ' automatic drop support
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' In automatic mode the base class isn't called, so the .NET DragDrop event isn't raised
        ' and the dropped data is ignored.
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    ' unsupported properties
    ' Drag Drop operations must be managed with OLE
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.DragIcon), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DragIcon As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(value As Drawing.Image)
            ' Nothing is accepted silently; only a non-Nothing image reaches UnsupportedMember.
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."),
    VB6Annotation(WarningID:=VB6WarningID.DragMode), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property DragMode As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' vbManual is accepted silently; any other mode reaches UnsupportedMember.
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."), VB6Annotation(WarningID:=VB6WarningID.Drag)>
    Public Shadows Sub Drag(Optional action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ''' <summary>
    ''' These declarations hide the base DragDrop and DragOver events; the .NET drag events are
    ''' still raised through the overrides above.
    ''' </summary>
    <Obsolete("DragDrop event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DragDrop), Browsable(False)>
    Public Shadows Event DragDrop As Events.VB6DragDropEventHandler
    <Obsolete("DragOver event isn't supported."), VB6Annotation(WarningID:=VB6WarningID.DragOver), Browsable(False)>
    Public Shadows Event DragOver As Events.VB6DragOverEventHandler

End Class
