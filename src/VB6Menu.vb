Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Windows.Forms.ToolStripItem

''' <summary>
''' Menu item with the older properties: caption, visibility, shortcut, and a Click event raised
''' through the event dispatcher.
''' </summary>
<VB6Object("VB.Menu", DefaultMember:="Enabled", IgnoreMembers:="WindowList")> _
Public Class VB6Menu
    Inherits ToolStripMenuItem
    Implements IVB6Component

#Region "properties and methods"

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return GetMenuParent(Me)
        End Get
    End Property

    ' used with menus embedded inside other components (VB6ListItem and such)
    ' that don't func well with the standard mechanism of VB6Menu.GetContainer
    Private m_MenuParent As Object
    Friend Sub SetMenuParent(ByVal parent As Object)
        m_MenuParent = parent
    End Sub

    ''' <summary>
    ''' Climbs from the item through its owner items until it reaches a user control or a form.
    ''' Returns Nothing if neither is found.
    ''' </summary>
    Friend Overloads Shared Function GetMenuParent(ByVal item As ToolStripItem) As Object
        Dim parentMenu As Object = Nothing
        Do
            If item.Owner IsNot Nothing Then
                ' Checked before FindForm, because FindForm on a menu inside a user control would
                ' return the outer form.
                If TypeOf item.Owner.Parent Is VB6UserControl Then
                    Return item.Owner.Parent
                ElseIf item.Owner.FindForm IsNot Nothing Then
                    Return item.Owner.FindForm
                End If
            End If
            Dim menu As VB6Menu = TryCast(item, VB6Menu)
            If menu Is Nothing Then Exit Do
            ' don't refer to the site (but keep this code for consistency with the other Parent)
            If menu.m_MenuParent IsNot Nothing Then Return menu.m_MenuParent
            ' the standard case of Menu directly hosed
            If menu.DropDown IsNot Nothing AndAlso menu.DropDown.FindForm IsNot Nothing Then
                Return menu.DropDown.FindForm
            End If
            ' probe for parent menu (or separator)
            parentMenu = menu.OwnerItem
            ' An item replaced by its separator is no longer in any collection, so its place is
            ' taken from the separator's owner item.
            If parentMenu Is Nothing AndAlso menu.Separator IsNot Nothing Then
                parentMenu = menu.Separator.OwnerItem
            End If
            item = TryCast(parentMenu, ToolStripItem)
        Loop While item IsNot Nothing
        ' check whether the holding parent is a VB6MainMenu bar
        Dim menuBar As VB6MainMenu = TryCast(parentMenu, VB6MainMenu)
        ' Reached when the climb ends at the top level of a menu bar that had no form.
        If Not menuBar Is Nothing Then Return menuBar.FindForm

    End Function

    <Localizable(True), Category("Appearance")> _
   Public Shadows Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            ' The stored value keeps the requested state, because the base Visible reads False
            ' whenever the item is not currently displayed.
            m_Visible = value
            MyBase.Visible = value
            ' The separator copies this visibility so a hidden item stays hidden while it is shown
            ' as a separator.
            If Separator IsNot Nothing Then Separator.Visible = value
            ' tell the owning menu bar (if any) to check whether it should hide itself
            Dim menuBar As VB6MainMenu = TryCast(Me.Owner, VB6MainMenu)
            ' Only top-level items, whose owner is the menu bar, make the bar recheck whether it
            ' should hide itself.
            If Not menuBar Is Nothing Then menuBar.UpdateVisible()
        End Set
    End Property
    Private m_Visible As Boolean = True

    ' permit setting/getting captions of VB6Menu controls
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal newText As String)
            ' this manages "-" captions
            ProcessSeparatorItems(newText)
            ' Text is also set for "-" so that Caption still returns "-" while the separator is
            ' shown.
            Me.Text = newText
        End Set
    End Property

    ' replace this item with a separator when the caption is "-", and restore it otherwise
    Private Sub ProcessSeparatorItems(ByVal newText As String)
        If newText = "-" AndAlso Separator Is Nothing Then
            Separator = New ToolStripSeparator()
            ' Tag links the separator back to the item it stands in for.
            Separator.Tag = Me
            ' Requires the item to already belong to a ToolStrip, because its Owner's Items are
            ' used.
            ReplaceMenuItem(Me.Owner.Items, Me, Separator)
        ElseIf newText <> "-" AndAlso Separator IsNot Nothing Then
            ReplaceMenuItem(Separator.Owner.Items, Separator, Me)
            ' Disposed once the item is restored. A later "-" caption creates a new separator.
            Separator.Dispose()
            Separator = Nothing
        End If
    End Sub

    Private Sub ReplaceMenuItem(ByVal collection As ToolStripItemCollection, ByVal findItem As ToolStripItem, ByVal replaceItem As ToolStripItem)
        Dim itemIndex As Integer = collection.IndexOf(findItem)
        ' If the item is not in the collection, nothing changes.
        If itemIndex >= 0 Then
            ' Inserting before removing keeps the position. For an item at index 2, the new item
            ' goes to 2, the old one moves to 3 and is then removed.
            collection.Insert(itemIndex, replaceItem)
            collection.Remove(findItem)
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DefaultValue(0)> _
    Public Shadows Property Shortcut() As Keys
        Get
            ' Zero (Keys.None) means no shortcut.
            Return ShortcutKeys
        End Get
        Set(ByVal value As Keys)
            ShortcutKeys = value
        End Set
    End Property

    ' internal field used to support the NegotiatePosition property
    Private m_NegotiatePosition As Integer = 0
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The NegotiatePosition property isn't supported. " & _
        "Assigning any non-zero value to it throws an exception")> _
    <VB6Annotation(WarningID:=VB6WarningID.Menu_NegotiatePosition)> _
    Public Shadows Property NegotiatePosition() As Integer
        Get
            Return m_NegotiatePosition
        End Get
        Set(ByVal value As Integer)
            If value <> 0 Then
                m_NegotiatePosition = value
            End If
        End Set
    End Property

#End Region

#Region "Click event"

    ' the VB6-style Click event, raised through the event dispatcher
    Public Shadows Event Click As DorteTia.VB6Library.Events.VB6EventHandler

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' The flag suppresses exactly one OnClick, including the base call, after a drop down
        ' opens.
        If ignoreClickEvent Then
            ' this happens after the last hovering ocurred in an opened parent drop down
            ignoreClickEvent = False
            Return
        End If
        MyBase.OnClick(e)
        Call DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnDropDownOpened(ByVal e As System.EventArgs)
        ' if an item has a drop down the Click event is raised when the drop down is open
        MyBase.OnDropDownOpened(e)
        ' Items with a drop down raise Click here. The following OnClick for the same action is
        ' then skipped.
        Call DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
        ' tell the OnClick event to ignore the next Click event (see note above)
        ignoreClickEvent = True
    End Sub

    ' internal flag used  to prevent duplicate Click invoking when the parent menu
    ' is opened (it may be true if the submenu had the cursor on it when it was closed)
    Friend ignoreClickEvent As Boolean
    ' the separator that replaces this item when its caption is "-"
    Friend Separator As ToolStripSeparator

#End Region

#Region "Hidden form properties"

    <Localizable(True), DefaultValue(0), Category("Behavior")> _
    Public Shadows Property HelpContextID As Integer
        Get
            ' Always 0. Assigned values are discarded.
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

#End Region

End Class
