Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows.Forms

' NOTE Collections implemented in this file are used by class VB6ListView

''' <summary>Represents a collection of VB6ColumnHeader objects.</summary>
<VB6Object("MSComctlLib.ColumnHeaders", DefaultMember:="Item")>
Public Class VB6ColumnHeaders : Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ColumnHeader, ListView.ColumnHeaderCollection, ColumnHeader)

    ''' <summary>Creates a new VB6ColumnHeaders object. This constructor is called by VB6ListView.</summary>
    Friend Sub New(control As VB6ListView)
        ' The base index 1 makes Index values 1-based. Add subtracts it before inserting
        ' natively.
        MyBase.New(control, control.ListView.Columns, 1)
    End Sub

    ''' <summary>
    ''' Adds a VB6ColumnHeader object to this collection and returns a reference
    ''' to the newly created vb6ColumnHeader object.
    ''' </summary>
    ''' <param name="index">(optional) Specifies a value that, if < 0, inserts the new ColumnHeader
    ''' at the end, otherwise inserts it just before the existing ColumnHeader with that value as Index.</param>
    ''' <param name="key">(optional) Specifies a value that must follow the same rules as the Key
    ''' property of VB6ColumnHeader objects. If not specified, the new VB6ColumnHeader has no key.</param>
    ''' <param name="text">(optional) Specifies the text to be set in the Text property of the
    ''' new VB6ColumnHeader. If not specified, the new VB6ColumnHeader has no text.</param>
    ''' <param name="width">(optional) Specifies the width of the new column. If not specified, the new
    ''' VB6ColumnHeader may have no width, or an automatically computed one.</param>
    ''' <param name="alignment">(optional) Specifies one of the constants in the VB6ListColumnAlignmentConstants
    ''' enumeration used to specify the alignment for the column. If not specified, the new
    ''' VB6ColumnHeader has the default alignment.</param>
    Public Overloads Function Add(Optional index As Integer = -1, Optional key As String = Nothing, Optional text As String = Nothing,
                        Optional width As Single = -1, Optional alignment As Integer = 0, Optional icon As Object = 0) As VB6ColumnHeader

        ' Called before anything is inserted into the native collection.
        OnAddItem(index, key)
        ' The default 0 is passed through the conversion too. Only a non-Nothing result is
        ' assigned to Icon below.
        icon = VB6Utils.ConvertImageListIndex(icon, True)

        Dim item As New ColumnHeader()
        If index = -1 Then
            Collection.Add(item)
        Else
            ' BaseIndex is 1, so index 3 becomes native position 2 and the new column lands
            ' just before the column whose Index is 3. Only -1 takes the append path.
            Collection.Insert(index - BaseIndex, item)
        End If
        Dim result As New VB6ColumnHeader(item, Me)

        If text IsNot Nothing Then
            result.Text = text
        End If
        If key IsNot Nothing Then
            result.Key = key
        End If
        If icon IsNot Nothing Then
            result.Icon = icon
        End If

        ' alignment 0 is not a valid value for TextAlign. keep the default if it's not specified.
        If alignment > 0 Then
            result.Alignment = CType(alignment, MSComctlLib.ListColumnAlignmentConstants)
        End If

        ' don't set Width if not specified or -1. it will select AutoSize during form show otherwise.
        If width > 0 Then
            result.Width = width
        End If

        ' Registered only after the properties are set. ItemList keeps the order of Add calls,
        ' and ItemTable maps the native ColumnHeader back to this wrapper.
        ItemList.Add(result)
        ItemTable.Add(item, result)

        Return result
    End Function

    ''' <summary>
    ''' Adds a VB6ColumnHeader object to this collection, sets its underlying ColumnHeader object
    ''' and returns a reference to the newly created vb6ColumnHeader object.
    ''' </summary>
    Friend Overloads Function Add(item As ColumnHeader) As VB6ColumnHeader
        ' Wraps a ColumnHeader already present in the native collection. Nothing is inserted,
        ' and OnAddItem is not called.
        Dim result As New VB6ColumnHeader(item, Me)
        ItemList.Add(result)
        ItemTable.Add(item, result)
        Return result
    End Function

End Class

''' <summary>Represents a column in a VB6ListView control.</summary>
<VB6Object("MSComctlLib.ColumnHeader", DefaultMember:="Text")>
Public Class VB6ColumnHeader : Inherits VB6ControlItemBase(Of VB6ColumnHeaders, ColumnHeader)

    Private m_Width As Single

    ''' <summary>Creates a new VB6ColumnHeader object. This constructor is called by VB6ColumnHeaders.</summary>
    Friend Sub New(item As ColumnHeader, collection As VB6ColumnHeaders)
        MyBase.New(item, collection)

        ' extract VB6 things from the ColumnHeader's Tag property
        item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
    End Sub

    Private m_Key As String = ""
    ''' <summary>Returns or sets the string that uniquely identifies the column in the collection of columns.</summary>
    Public Overrides Property Key() As String
        Get
            Return m_Key
        End Get
        Set(value As String)
            ' Stores the key returned by ChangeItemKey rather than the raw value, so the field
            ' and the collection's key lookup stay in step.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    ''' <summary>Returns a value that can be used to reference the column object in the collection.</summary>
    Public Overrides ReadOnly Property Index() As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    ''' <summary>Returns or sets a value that specifies the index or the key of a column specific icon.</summary>
    Public Property Icon As Object
        Get
            ' A native ImageIndex of -1 means no index image, so the key is returned instead.
            ' Index 0 is reported as 1.
            If [Object].ImageIndex >= 0 Then
                Return [Object].ImageIndex + 1
            End If
            Return [Object].ImageKey
        End Get
        Set(value As Object)
            ' The third argument is False while the parent control is initializing.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.SmallIcons, value, Not Collection.ParentControl.ObjectIsInitializing())
            If TypeOf value Is String Then
                [Object].ImageKey = CType(value, String)
            Else
                ' 1-based on this side, so icon 2 becomes native ImageIndex 1.
                [Object].ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property

    ''' <summary>Returns or sets a value that specifies the index or the key of the column image from an ImageList control.</summary>
    Public Property ImageKey As String
        Get
            Return [Object].ImageKey
        End Get
        Set(value As String)
            [Object].ImageKey = value
        End Set
    End Property

    ''' <summary>Returns or sets a value that specifies the alignment of a ColumnHeader.</summary>
    Public Property Alignment As MSComctlLib.ListColumnAlignmentConstants
        Get
            ' TextAlign has only Left, Right and Center, so the Else branch covers Center.
            Select Case [Object].TextAlign
                Case HorizontalAlignment.Left : Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnLeft
                Case HorizontalAlignment.Right : Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnRight
                Case Else : Return MSComctlLib.ListColumnAlignmentConstants.lvwColumnCenter
            End Select
        End Get
        Set(value As MSComctlLib.ListColumnAlignmentConstants)
            Select Case value
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnLeft : [Object].TextAlign = HorizontalAlignment.Left
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnRight : [Object].TextAlign = HorizontalAlignment.Right
                Case MSComctlLib.ListColumnAlignmentConstants.lvwColumnCenter : [Object].TextAlign = HorizontalAlignment.Center
                ' Any other value, including 0, raises. This is why Add assigns alignment only
                ' when it is greater than 0.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>Returns or sets the text displayed in a column header.</summary>
    Public Property Text As String
        Get
            Return [Object].Text
        End Get
        Set(value As String)
            [Object].Text = value
        End Set
    End Property

    ''' <summary>Returns or sets an expression containing the data you want to associate with the column header.</summary>
    Public Property Tag As Object
        Get
            Return [Object].Tag
        End Get
        Set(value As Object)
            [Object].Tag = value
        End Set
    End Property

    ''' <summary>Indicates the position of the column header.</summary>
    Public Property Left As Single
        Get
            Dim result As Single = 0
            ' Widths are summed in Index order, not in display Position order, so reordered
            ' columns do not change the result.
            For i As Integer = 1 To Index - 1
                result += Collection(i).Width
            Next
            Return result
        End Get
        Set(value As Single)
            ' Left is computed from the widths of the preceding columns and cannot be
            ' assigned.
            VB6Errors.ReadOnlyProperty(Nothing)
        End Set
    End Property

    ''' <summary>Returns or sets a value that indicates the width of a column header.</summary>
    Public Property Width As Single
        Get
            ' The parent control's scale converts native pixels to the caller's units. The
            ' setter below performs the inverse conversion.
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Width, True)
        End Get
        Set(value As Single)
            [Object].Width = VB6Utils.ToPixelX(Collection.ParentControl, value, True)
        End Set
    End Property

    ''' <summary>Returns or sets the position of a column object.</summary>
    Public Property Position As Short
        Get
            ' DisplayIndex is 0-based, Position is 1-based: DisplayIndex 0 is reported as
            ' Position 1.
            Return CShort([Object].DisplayIndex + 1)
        End Get
        Set(value As Short)
            ' Position 1 becomes DisplayIndex 0.
            [Object].DisplayIndex = value - 1
        End Set
    End Property

    ''' <summary>For the first column, returns 0. For all other columns, returns the column index minus 1.</summary>
    Public ReadOnly Property SubItemIndex As Short
        Get
            ' A column with Index 1 gives 0, and Index 3 gives 2, which is the matching
            ' position in a list item's SubItems.
            Return CShort(Index - 1)
        End Get
    End Property

End Class

''' <summary>Represents a collection of VB6ListItem objects.</summary>
<VB6Object("MSComctlLib.ListItems", DefaultMember:="Item")>
Public Class VB6ListItems : Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ListItem, ListView.ListViewItemCollection, ListViewItem)

    ''' <summary>Creates a new VB6ListItems object. This constructor is called by VB6ListView.</summary>
    Friend Sub New(control As VB6ListView)
        ' The base index 1 makes list item indexes 1-based, as the Add index parameter
        ' expects.
        MyBase.New(control, control.ListView.Items, 1)
    End Sub

    ''' <summary>
    ''' Adds a VB6ListItem object to this collection and returns a reference
    ''' to the newly created VB6ListItem object.
    ''' </summary>
    ''' <param name="index">(optional) Specifies a value that, if < 0, inserts the new item
    ''' at the end, otherwise inserts it just before the existing item with that value as Index.</param>
    ''' <param name="key">(optional) Specifies the value of the Key property 
    ''' of the new VB6ListItem object.</param>
    ''' <param name="text">(optional) Specifies the value of the Text property
    ''' of the new VB6ListItem.</param>
    ''' <param name="icon">(optional) Specifies a value that sets the Object.ImageKey 
    ''' or Object.ImageIndex property of the new VB6ListItem.</param>
    ''' <param name="smallIcon">(optional) Specifies a value to associate a small icon 
    ''' to the new VB6ListItem. Same rules as in parameter "icon".</param>
    Public Function Add(Optional index As Integer = -1, Optional key As String = Nothing, Optional text As String = Nothing,
                        Optional icon As Object = 0, Optional smallIcon As Object = 0) As VB6ListItem

        ' Called before the image lists are touched and before any insertion.
        OnAddItem(index, key)

        ' assert the ImageLists have been set AFTER the ListView property assignments but BEFORE the new item is added to the collection
        ParentControl.Icons = ParentControl.Icons
        ParentControl.SmallIcons = ParentControl.SmallIcons
        ' Converted after the image lists are refreshed and before the item exists. A Nothing
        ' result leaves that icon unset.
        icon = VB6Utils.ConvertImageListIndex(icon, True)
        smallIcon = VB6Utils.ConvertImageListIndex(smallIcon, True)


        Dim item As New ListViewItem()
        If index = -1 Then
            Collection.Add(item)
        Else
            ' Same 1-based to 0-based conversion as for columns: index 1 inserts at the top of
            ' the list.
            Collection.Insert(index - BaseIndex, item)
        End If
        Dim result As New VB6ListItem(item, Me)

        If text IsNot Nothing Then
            result.Text = text
        End If
        If key IsNot Nothing Then
            result.Key = key
        End If
        If icon IsNot Nothing Then
            result.Icon = icon
        End If
        If smallIcon IsNot Nothing Then
            result.SmallIcon = smallIcon
        End If

        ' in VB6, if the first ListItem is added with the default behavior,
        ' the ListView.SelectedItem takes on what would be the default value
        ' for the first Listitem object to be added to the collection
        If Collection.Count = 1 Then
            ' Count is read after the insertion, so 1 means the list was empty before this
            ' call. The selection is set before the wrapper is registered in ItemList and
            ' ItemTable.
            ParentControl.SelectedItem = result
        End If

        ' ItemList keeps the order of Add calls, and ItemTable maps the native ListViewItem
        ' back to its wrapper.
        ItemList.Add(result)
        ItemTable.Add(item, result)

        Return result
    End Function

End Class

''' <summary>Represents a ListView Item in a ListView control.</summary>
<VB6Object("MSComctlLib.ListItem", DefaultMember:="Text")>
Public Class VB6ListItem : Inherits VB6ControlItemBase(Of VB6ListItems, ListViewItem)

    ''' <summary>Creates a new VB6ListItem object. This constructor is called by VB6ListItems.</summary>
    Friend Sub New(item As ListViewItem, collection As VB6ListItems)
        MyBase.New(item, collection)

        ' sub-items must keep their own styles, as in VB6,
        ' so UseItemStyleForSubItems is set to false.
        item.UseItemStyleForSubItems = False

        ' Created eagerly here. The lazy check in ListSubItems remains as a guard.
        m_ListSubItems = New VB6ListSubItems(Me)
    End Sub

    Private m_Key As String = ""
    ''' <summary>Returns or sets the string that uniquely identifies a member of the collection.</summary>
    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(value As String)
            ' The stored key is whatever ChangeItemKey returns, keeping it consistent with the
            ' collection's lookup.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    ''' <summary>Returns a value that indicates the item's index in the collection.</summary>
    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    ''' <summary>Returns or sets the object's text.</summary>
    Public Property Text As String
        Get
            Return [Object].Text
        End Get
        Set(value As String)
            [Object].Text = value
        End Set
    End Property

    ''' <summary>Returns or sets the state of a checkbox associated with a ListItem.</summary>
    Public Property Checked As Boolean
        Get
            Return [Object].Checked
        End Get
        Set(value As Boolean)
            [Object].Checked = value
        End Set
    End Property

    ''' <summary>Returns or sets a value indicating that an item is currently selected.</summary>
    Public Property Selected As Boolean
        Get
            Return [Object].Selected
        End Get
        Set(value As Boolean)
            [Object].Selected = value
        End Set
    End Property

    ''' <summary>Returns or sets an expression containing the data you want to associate with the object.</summary>
    Public Property Tag As Object
        Get
            Return [Object].Tag
        End Get
        Set(value As Object)
            [Object].Tag = value
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return [Object].ToolTipText
        End Get
        Set(value As String)
            [Object].ToolTipText = value
        End Set
    End Property

    ''' <summary>Gets or sets a value indicating whether the text appears in bold.</summary>
    Public Property Bold As Boolean
        Get
            Return GetFont().Bold
        End Get
        Set(value As Boolean)
            ' A new Font is built only when the bold state actually changes. The copy keeps
            ' the family, size and other style flags.
            If value <> Bold Then
                Dim font As Drawing.Font = GetFont()
                If value Then
                    [Object].Font = New Drawing.Font(font, font.Style Or Drawing.FontStyle.Bold)
                Else
                    [Object].Font = New Drawing.Font(font, font.Style And Not Drawing.FontStyle.Bold)
                End If
            End If
        End Set
    End Property
    Private Function GetFont() As Drawing.Font
        Dim currentSubItemFont As Drawing.Font = [Object].Font
        ' With no font of its own, the item reports the owning ListView's font. This requires
        ' the item to belong to a ListView.
        Return If(currentSubItemFont Is Nothing, [Object].ListView.Font, currentSubItemFont)
    End Function

    Public Property ForeColor As Drawing.Color
        Get
            Return [Object].ForeColor
        End Get
        Set(value As Drawing.Color)
            [Object].ForeColor = value
        End Set
    End Property

    ''' <summary>Indicates the position of the object.</summary>
    Public Property Left As Single
        Get
            ' Converted from native pixels using the parent control's horizontal scale.
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Position.X, False)
        End Get
        Set(value As Single)
            ' Only X changes. Y is kept from the current position.
            [Object].Position = New System.Drawing.Point(VB6Utils.ToPixelX(Collection.ParentControl, value, False), [Object].Position.Y)
        End Set
    End Property

    ''' <summary>Indicates the position of the object.</summary>
    Public Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Collection.ParentControl, [Object].Position.Y, False, False)
        End Get
        Set(value As Single)
            ' Only Y changes. X is kept from the current position.
            [Object].Position = New System.Drawing.Point([Object].Position.X, VB6Utils.ToPixelY(Collection.ParentControl, value, False, False))
        End Set
    End Property

    ''' <summary>Returns the width of the object's bounding rectangle.</summary>
    Public ReadOnly Property Width As Single
        Get
            ' Taken from the item's current bounds, so it changes with the view and the text,
            ' and it cannot be assigned.
            Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Bounds.Width, True)
        End Get
    End Property

    ''' <summary>Returns the height of the object's bounding rectangle.</summary>
    Public ReadOnly Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Collection.ParentControl, [Object].Bounds.Height, True, False)
        End Get
    End Property

    Private m_Icon As Object
    ''' <summary>Returns or sets a value that indicates the index or the key of an object's large icon.</summary>
    Public Property Icon As Object
        Get
            ' Returns the value exactly as it was assigned, so a key stays a String and an
            ' index stays 1-based. It is not read back from the native item.
            Return m_Icon
        End Get
        Set(value As Object)
            VB6ImageList.CheckImageIndex(Collection.ParentControl.Icons, value, Not Collection.ParentControl.ObjectIsInitializing())
            ' Stored before the native image is set, so the getter reports what the caller
            ' passed, not what the native item holds.
            m_Icon = value
            If TypeOf value Is String Then
                [Object].ImageKey = CType(value, String)
            Else
                ' Integer icons are 1-based here and 0-based natively: icon 3 becomes
                ' ImageIndex 2.
                [Object].ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property

    Private m_SmallIcon As Object
    ''' <summary>Returns or sets a value that indicates the index or the key associated with a smaller icon presently assigned to the object.</summary>
    Public Property SmallIcon As Object
        Get
            Return m_SmallIcon
        End Get
        Set(value As Object)
            ' Validated against SmallIcons, while Icon validates against Icons. The third
            ' argument is False while the parent control is initializing.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.SmallIcons, value, Not Collection.ParentControl.ObjectIsInitializing())
            m_SmallIcon = value
            If TypeOf value Is String Then
                [Object].ImageKey = CType(value, String)
            Else
                ' Same 1-based to 0-based conversion as Icon: small icon 1 becomes ImageIndex
                ' 0.
                [Object].ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property

    ''' <summary>Accesses a subitem by its index number.</summary>
    Default Public Property SubItems(index As Short) As String
        Get
            ' In the native collection, entry 0 is the item's own text, so SubItems(1) is the
            ' first extra column.
            Return [Object].SubItems(index).Text
        End Get
        Set(value As String)
            ' Only an index equal to the current SubItems count grows the list, by appending
            ' one sub-item through ListSubItems.Add. Any other index goes to the native
            ' indexer, which requires an existing entry.
            If [Object].SubItems.Count = index Then
                ListSubItems.Add(, , value)
            Else
                [Object].SubItems(index).Text = value
            End If
        End Set
    End Property

    Private m_ListSubItems As VB6ListSubItems
    ''' <summary>Returns a collection of VB6ListSubItem objects.</summary>
    Public ReadOnly Property ListSubItems As VB6ListSubItems
        Get
            ' Creates the collection on first access if the constructor has not done so.
            If m_ListSubItems Is Nothing Then
                m_ListSubItems = New VB6ListSubItems(Me)
            End If
            Return m_ListSubItems
        End Get
    End Property

    ''' <summary>This property isn't supported and always returns False. Assigning True to it throws an exception.</summary>
    <Obsolete("The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ListView_Ghosted)>
    Public Property Ghosted As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Assigning False is accepted silently, so code that only clears the flag keeps
            ' working.
            If value Then VB6Errors.UnsupportedMember("The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception.", Nothing)
        End Set
    End Property

    ''' <summary>Scrolls the object into view within the control.</summary>
    Public Sub EnsureVisible()
        [Object].EnsureVisible()
    End Sub

    ''' <summary>This method isn't supported and always throws an exception.</summary>
    <Obsolete("The CreateDrawImage method isn't supported. Invoking this method throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.TreeView_CreateDragImage)>
    Public Function CreateDragImage() As Drawing.Image
        VB6Errors.UnsupportedMember("The CreateDrawImage method isn't supported. Invoking this method throws an exception.", Nothing)
        Return Nothing
    End Function

End Class

''' <summary>Represents a sub-item in an object.</summary>
<VB6Object("MSComctlLib.ListSubItems", DefaultMember:="Item")>
Public Class VB6ListSubItems : Inherits VB6ControlItemCollectionBase(Of VB6ListItem, VB6ListSubItem, ListViewItem.ListViewSubItemCollection, ListViewItem.ListViewSubItem)

    ''' <summary>Creates a new VB6ListSubItems object. This constructor is called by VB6ListItem.</summary>
    Friend Sub New(control As VB6ListItem)
        ' The base index 1 applies to the wrapper collection. Entry 0 of the native SubItems
        ' is the item's own text.
        MyBase.New(control, control.Object.SubItems, 1)
    End Sub

    ''' <summary>Adds a ListSubItem to this collection and returns a reference to the newly created ListSubItem object.</summary>
    ''' <param name="index">(optional) Specifies a value that, if < 0, inserts the new ListItem
    ''' at the end, otherwise inserts it just before the existing ListItem with that value as Index.</param>
    ''' <param name="key">(optional) Specifies a value that must follow the same rules as the Key
    ''' property of VB6Items objects. If not specified, the new VB6Item has no key.</param>
    ''' <param name="text">(optional) Specifies the text to be set in the Text property of the
    ''' new VB6Item. If not specified, the new VB6Item has no text.</param>
    ''' <param name="reportIcon">(optional) Not supported. A non-Nothing value throws an exception.</param>
    ''' <param name="tooltipText">(optional, ignored) Specifies the value of the ToolTipText property
    ''' of the new ListSubItem.</param>
    Public Function Add(Optional index As Integer = -1, Optional key As String = Nothing, Optional text As String = Nothing,
                        Optional reportIcon As Object = Nothing, Optional tooltipText As String = Nothing) As VB6ListSubItem

        ' Called before the ReportIcon check and before any insertion.
        OnAddItem(index, key)
        ' Raises before the native sub-item is created, so an unsupported icon adds nothing.
        If reportIcon IsNot Nothing Then VB6Errors.UnsupportedMember("The ReportIcon property isn't supported", Nothing)

        Dim item As New Windows.Forms.ListViewItem.ListViewSubItem()
        If index = -1 Then
            Collection.Add(item)
        Else
            Collection.Insert(index, item)
        End If
        Dim result As New VB6ListSubItem(item, Me)

        If text IsNot Nothing Then
            result.Text = text
        End If
        If key IsNot Nothing Then
            result.Key = key
        End If

        ' Both lookups are filled together, keyed by the native ListViewSubItem.
        ItemList.Add(result)
        ItemTable.Add(item, result)

        Return result
    End Function

End Class

''' <summary>Represents a subitem in an object.</summary>
<VB6Object("MSComctlLib.ListSubItem", DefaultMember:="Text")>
Public Class VB6ListSubItem : Inherits VB6ControlItemBase(Of VB6ListSubItems, ListViewItem.ListViewSubItem)

    ''' <summary>Creates a new VB6ListSubItem object. This constructor is called by VB6ListSubItems.</summary>
    Friend Sub New(item As ListViewItem.ListViewSubItem, collection As VB6ListSubItems)
        MyBase.New(item, collection)
    End Sub

    Private m_Key As String = ""
    ''' <summary>Returns or sets the string that uniquely identifies a member of the collection.</summary>
    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(value As String)
            ' The stored key is whatever ChangeItemKey returns, keeping it consistent with the
            ' collection's lookup.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    ''' <summary>Returns a value that indicates the item's index in the collection.</summary>
    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    ''' <summary>Returns or sets the object's text.</summary>
    Public Property Text As String
        Get
            Return [Object].Text
        End Get
        Set(value As String)
            [Object].Text = value
        End Set
    End Property

    ''' <summary>Returns or sets an expression containing the data you want to associate with the object.</summary>
    Public Property Tag As Object
        Get
            Return [Object].Tag
        End Get
        Set(value As Object)
            [Object].Tag = value
        End Set
    End Property

    ''' <summary>
    ''' This property isn't supported and returns an empty string (as long as the Text property
    ''' is not empty). Assigning a non-empty string to it throws an exception.
    ''' </summary>
    <Obsolete("The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ToolTipText)>
    Public Property ToolTipText As String
        Get
            Return ""
        End Get
        Set(value As String)
            ' Nothing and "" are both accepted without error.
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember("The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception.", Nothing)
        End Set
    End Property

    ''' <summary>Returns or sets a value indicating whether the text appears in bold.</summary>
    Public Property Bold As Boolean
        Get
            Return GetFont().Bold
        End Get
        Set(value As Boolean)
            ' A new Font is built only when the bold state actually changes. Other style flags
            ' are preserved.
            If value <> Bold Then
                Dim font As Drawing.Font = GetFont()
                If value Then
                    [Object].Font = New Drawing.Font(font, font.Style Or Drawing.FontStyle.Bold)
                Else
                    [Object].Font = New Drawing.Font(font, font.Style And Not Drawing.FontStyle.Bold)
                End If
            End If
        End Set
    End Property
    Private Function GetFont() As Drawing.Font
        Dim currentSubItemFont As Drawing.Font = [Object].Font
        Return If(currentSubItemFont Is Nothing, [Object].Font, currentSubItemFont)
    End Function

    ''' <summary>Returns or sets the foreground color of a ListSubItem object.</summary>
    Public Property ForeColor As Drawing.Color
        Get
            Return [Object].ForeColor
        End Get
        Set(value As Drawing.Color)
            [Object].ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' This property isn't supported and the Get accessor always returns the Icon property of the parent VB6ListItem object.
    ''' Assigning a different, non-Nothing value to the property Set accessor throws an exception.
    ''' </summary>
    <Obsolete("The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ReportIcon)>
    Public Property ReportIcon As Object
        Get
            ' Always reflects the parent list item's current Icon.
            Return Collection.ParentControl.Icon
        End Get
        Set(value As Object)
            ' Nothing, or a value equal to the parent item's Icon, is accepted silently.
            ' Equals on boxed values also compares the type, so a Short 1 does not equal an
            ' Integer 1 and would raise.
            If value IsNot Nothing AndAlso Not value.Equals(Collection.ParentControl.Icon) Then VB6Errors.UnsupportedMember("The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception.", Nothing)
        End Set
    End Property
End Class

Namespace Events

    Public Class VB6ListItemEventDispatcher : Inherits VB6EventDispatcherBase

        ''' <summary>
        ''' The index is passed ByRef to match the signature used for control-array event handlers.
        ''' </summary>
        Public Shadows Delegate Sub ArrayEventHandler(ByRef index As Short, item As VB6ListItem)

        ''' <summary>
        ''' An index below 0 means the sender is not part of a control array, and the handler must
        ''' be a VB6ListItemEventHandler. Otherwise it must be an ArrayEventHandler. args(0) must
        ''' hold the VB6ListItem.
        ''' </summary>
        Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
            Dim obj As VB6ListItem = CType(args(0), VB6ListItem)
            If index < 0 Then
                CType(handler, VB6ListItemEventHandler).Invoke(obj)
            Else
                CType(handler, ArrayEventHandler).Invoke(index, obj)
            End If
        End Sub

        Public Sub EventHandler(item As VB6ListItem)
            Interceptor.DispatchEvent(item)
        End Sub

        Public Overloads Shared Sub Raise(sender As IVB6Component, eventName As String, item As VB6ListItem)
            VB6Utils.DispatchEvent(sender, eventName, item)
        End Sub

    End Class

    Public Class VB6ColumnHeaderEventDispatcher : Inherits VB6EventDispatcherBase

        Public Shadows Delegate Sub ArrayEventHandler(ByRef index As Short, header As VB6ColumnHeader)

        ''' <summary>
        ''' Same rule as the list item dispatcher: an index below 0 selects the single-control
        ''' handler type, anything else the array handler. args(0) must hold the VB6ColumnHeader.
        ''' </summary>
        Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
            Dim obj As VB6ColumnHeader = CType(args(0), VB6ColumnHeader)
            If index < 0 Then
                CType(handler, VB6ColumnHeaderEventHandler).Invoke(obj)
            Else
                CType(handler, ArrayEventHandler).Invoke(index, obj)
            End If
        End Sub

        Public Sub EventHandler(header As VB6ColumnHeader)
            Interceptor.DispatchEvent(header)
        End Sub

        Public Overloads Shared Sub Raise(sender As IVB6Component, eventName As String, header As VB6ColumnHeader)
            VB6Utils.DispatchEvent(sender, eventName, header)
        End Sub

    End Class

End Namespace
