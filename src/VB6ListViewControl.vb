Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' A .NET wrapper of the MSComctlLib ListView control: a WinForms ListView with the VB6
''' ListItems and ColumnHeaders collections, the Icons and SmallIcons image lists, and the
''' ItemClick and ColumnClick events.
''' </summary>
<VB6Object("MSComctlLib.ListView", AlternateName:="MSComctlLib.ListViewCtrl.2")>
<DefaultEvent("ItemClick")>
Public Class VB6ListView
    Inherits VB6ControlWrapper

    ''' <summary>
    ''' WithEvents links the Handles clauses at the end of the class to whatever ListView is
    ''' assigned, moving them when a new one replaces it.
    ''' </summary>
    Private WithEvents m_ListView As ListView
    Private m_ListItems As VB6ListItems
    Private m_ColumnHeaders As VB6ColumnHeaders
    Private m_Icons As VB6ImageList
    Private m_SmallIcons As VB6ImageList

    ''' <summary>
    ''' The wrapped ListView.
    ''' </summary>
    <Browsable(False)>
    Public Property ListView As ListView
        Get
            Return m_ListView
        End Get
        Set(ByVal value As ListView)
            MyBase.InnerControl = value
            ' A new ListView replaces both collections, so wrappers taken from the old collections
            ' are not in the new ones.
            m_ListView = value
            ' The collections wrap the items of the list they are built with.
            m_ListItems = New VB6ListItems(Me)
            m_ColumnHeaders = New VB6ColumnHeaders(Me)
        End Set
    End Property

    Public Overrides Sub EndInit()
        ' Runs only while the object is initializing; any other call returns at once.
        If Not ObjectIsInitializing() Then Exit Sub
        If ListView Is Nothing Then
            ' With Name "ListView1" and Index 0 the inner name is "ListView1_000_Control"; it
            ' starts in LargeIcon view, which is lvwIcon, the View default.
            ListView = New ListView With {.Name = $"{Name}_{Index:000}_Control", .View = System.Windows.Forms.View.LargeIcon, .HideSelection = True}
            ' Parent must be a Control here, or DirectCast throws.
            DirectCast(Parent, Control).Controls.Add(ListView)
        End If
        ' Columns and items already on a designer-built list are adopted.
        If ColumnHeaders.Count = 0 Then
            For Each header As ColumnHeader In ListView.Columns
                ColumnHeaders.Add(header)
            Next
        End If
        ' The base EndInit runs last, after the inner ListView is certain to exist.
        MyBase.EndInit()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListItems As VB6ListItems
        Get
            Return m_ListItems
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ColumnHeaders As VB6ColumnHeaders
        Get
            Return m_ColumnHeaders
        End Get
    End Property

    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property Icons As VB6ImageList
        Get
            Return m_Icons
        End Get
        Set(ByVal value As VB6ImageList)
            m_Icons = value
            ' LargeImageList serves lvwIcon view; SmallIcons feeds SmallImageList, which the other
            ' views use.
            If ListView IsNot Nothing Then ListView.LargeImageList = If(value Is Nothing, Nothing, value.ImageList)
        End Set
    End Property

    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property SmallIcons As VB6ImageList
        Get
            Return m_SmallIcons
        End Get
        Set(ByVal value As VB6ImageList)
            m_SmallIcons = value
            If ListView IsNot Nothing Then ListView.SmallImageList = If(value Is Nothing, Nothing, value.ImageList)
        End Set
    End Property

    ''' <summary>
    ''' lvwIcon, lvwSmallIcon, lvwList or lvwReport.
    ''' </summary>
    <DefaultValue(GetType(MSComctlLib.ListViewConstants), "0")>
    Public Property View As MSComctlLib.ListViewConstants
        Get
            ' Any view with no VB6 match, such as Tile, reads as lvwIcon.
            Select Case ListView.View
                Case System.Windows.Forms.View.SmallIcon : Return MSComctlLib.ListViewConstants.lvwSmallIcon
                Case System.Windows.Forms.View.List : Return MSComctlLib.ListViewConstants.lvwList
                Case System.Windows.Forms.View.Details : Return MSComctlLib.ListViewConstants.lvwReport
                Case Else : Return MSComctlLib.ListViewConstants.lvwIcon
            End Select
        End Get
        Set(ByVal value As MSComctlLib.ListViewConstants)
            Select Case value
                Case MSComctlLib.ListViewConstants.lvwIcon : ListView.View = System.Windows.Forms.View.LargeIcon
                Case MSComctlLib.ListViewConstants.lvwSmallIcon : ListView.View = System.Windows.Forms.View.SmallIcon
                Case MSComctlLib.ListViewConstants.lvwList : ListView.View = System.Windows.Forms.View.List
                Case MSComctlLib.ListViewConstants.lvwReport : ListView.View = System.Windows.Forms.View.Details
                ' Any other value raises the invalid-property-value error and leaves View as it
                ' was.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The selected item, or Nothing; setting it selects and focuses that item.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedItem As VB6ListItem
        Get
            ' With MultiSelect on, only the first selected item is returned.
            If ListView.SelectedItems.Count = 0 Then Return Nothing
            Return ListItems.FindVB6Item(ListView.SelectedItems(0))
        End Get
        Set(ByVal value As VB6ListItem)
            ' In single-select mode the old selection is cleared first; with MultiSelect the item
            ' is added to the selection, and Nothing leaves it as it is.
            If Not ListView.MultiSelect Then ListView.SelectedItems.Clear()
            If value IsNot Nothing Then
                ' value.Object is the wrapped ListViewItem, so selection happens on the inner
                ' list.
                value.Object.Selected = True
                value.Object.Focused = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The first item from index on whose text, one of its subitems or its tag is sz, or starts
    ''' with it for lvwPartial, without regard to case; Nothing where none is.
    ''' </summary>
    Public Function FindItem(ByVal sz As String, Optional ByVal where As MSComctlLib.ListFindItemWhereConstants = MSComctlLib.ListFindItemWhereConstants.lvwText, Optional ByVal index As Integer = 1, Optional ByVal fPartial As MSComctlLib.ListFindItemHowConstants = MSComctlLib.ListFindItemHowConstants.lvwWhole) As VB6ListItem
        ' index counts from 1, as ListItems does; an index above Count skips the loop and returns
        ' Nothing.
        For i As Integer = index To ListItems.Count
            Dim item As VB6ListItem = ListItems(i)
            Dim texts As IEnumerable(Of String) = {item.Text}
            ' Skip(1) leaves out SubItems(0), which is the item's own text.
            If where = MSComctlLib.ListFindItemWhereConstants.lvwSubItem Then texts = item.Object.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(s) s.Text)
            If where = MSComctlLib.ListFindItemWhereConstants.lvwTag Then texts = {CStr(item.Tag)}
            ' For sz "ab", lvwPartial matches "Abc" and lvwWhole matches only "AB" or "ab".
            If texts.Any(Function(t) If(fPartial = MSComctlLib.ListFindItemHowConstants.lvwPartial, t.StartsWith(sz, StringComparison.OrdinalIgnoreCase), String.Equals(t, sz, StringComparison.OrdinalIgnoreCase))) Then Return item
        Next
        Return Nothing
    End Function

    <DefaultValue(False)>
    Public Property MultiSelect As Boolean
        Get
            Return ListView.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            ListView.MultiSelect = value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property Checkboxes As Boolean
        Get
            Return ListView.CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            ListView.CheckBoxes = value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property FullRowSelect As Boolean
        Get
            Return ListView.FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            ListView.FullRowSelect = value
        End Set
    End Property

    <DefaultValue(False)>
    Public Property GridLines As Boolean
        Get
            Return ListView.GridLines
        End Get
        Set(ByVal value As Boolean)
            ListView.GridLines = value
        End Set
    End Property

    ''' <summary>
    ''' SortKey and SortOrder are stored even while Sorted is False, and they take effect once
    ''' sorting is switched on.
    ''' </summary>
    Private m_SortKey As Short
    Private m_SortOrder As MSComctlLib.ListSortOrderConstants
    Private m_Sorted As Boolean

    ''' <summary>
    ''' Sorts the items by the column SortKey (0 is the item's text) in SortOrder.
    ''' </summary>
    <DefaultValue(False)>
    Public Property Sorted As Boolean
        Get
            Return m_Sorted
        End Get
        Set(ByVal value As Boolean)
            m_Sorted = value
            ' Assigning a comparer to ListViewItemSorter sorts at once; setting it to Nothing
            ' leaves the items in their current order.
            ListView.ListViewItemSorter = If(value, New ItemComparer(Me), Nothing)
        End Set
    End Property

    <DefaultValue(CShort(0))>
    Public Property SortKey As Short
        Get
            Return m_SortKey
        End Get
        Set(ByVal value As Short)
            m_SortKey = value
            ' The list is re-sorted only while Sorted is True.
            If m_Sorted Then ListView.Sort()
        End Set
    End Property

    <DefaultValue(GetType(MSComctlLib.ListSortOrderConstants), "0")>
    Public Property SortOrder As MSComctlLib.ListSortOrderConstants
        Get
            Return m_SortOrder
        End Get
        Set(ByVal value As MSComctlLib.ListSortOrderConstants)
            m_SortOrder = value
            If m_Sorted Then ListView.Sort()
        End Set
    End Property

    Private Class ItemComparer
        Implements IComparer

        Private ReadOnly m_Owner As VB6ListView

        Public Sub New(ByVal owner As VB6ListView)
            m_Owner = owner
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' SortKey and SortOrder are read on every comparison, so one comparer keeps working
            ' after either of them changes.
            Dim column As Integer = m_Owner.SortKey
            Dim a As ListViewItem = CType(x, ListViewItem)
            Dim b As ListViewItem = CType(y, ListViewItem)
            ' Column 0 is SubItems(0), the item's text; an item without the column compares as "",
            ' so it comes first in ascending order.
            Dim textA As String = If(column < a.SubItems.Count, a.SubItems(column).Text, "")
            Dim textB As String = If(column < b.SubItems.Count, b.SubItems(column).Text, "")
            Dim result As Integer = String.Compare(textA, textB, StringComparison.CurrentCultureIgnoreCase)
            ' lvwDescending reverses the order by negating the result.
            Return If(m_Owner.SortOrder = MSComctlLib.ListSortOrderConstants.lvwDescending, -result, result)
        End Function
    End Class

    Public Event ItemClick As VB6ListItemEventHandler
    Public Event ColumnClick As VB6ColumnHeaderEventHandler
    Public Event ItemCheck As VB6ListItemEventHandler

    Private Sub m_ListView_ItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs) Handles m_ListView.ItemSelectionChanged
        Dim item As VB6ListItem = ListItems.FindVB6Item(e.Item)
        ' ItemClick is raised only when an item becomes selected, not when one is deselected, and
        ' also when the selection changes by keyboard or from code, such as through SelectedItem.
        If e.IsSelected AndAlso item IsNot Nothing Then VB6ListItemEventDispatcher.Raise(Me, "ItemClick", item)
    End Sub

    Private Sub m_ListView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles m_ListView.ColumnClick
        ' e.Column indexes ListView.Columns, and the header is then mapped back to its wrapper.
        Dim header As VB6ColumnHeader = ColumnHeaders.FindVB6Item(ListView.Columns(e.Column))
        If header IsNot Nothing Then VB6ColumnHeaderEventDispatcher.Raise(Me, "ColumnClick", header)
    End Sub

    Private Sub m_ListView_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles m_ListView.ItemChecked
        Dim item As VB6ListItem = ListItems.FindVB6Item(e.Item)
        ' ItemChecked fires after the check state has changed, including changes made from code.
        If item IsNot Nothing Then VB6ListItemEventDispatcher.Raise(Me, "ItemCheck", item)
    End Sub

End Class
