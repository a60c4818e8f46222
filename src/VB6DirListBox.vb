' Shows a directory picker in the style of the VB6 DirListBox on top of a WinForms TreeView. The
' tree holds the chain of folders from the root of Path down to Path itself, with the visible
' subfolders of Path as children of the deepest node. Setting Path cleans up the value, rebuilds
' the tree through Refresh and raises Change. Double-clicking a node assigns that node's path back
' to Path. Each node's Tag holds a list index: ancestors count up from negative numbers to -1 for
' Path itself, and subfolders count up from 0. NodeIndices maps those indices back to nodes for
' List, ListIndex and TopIndex, while the remaining members route VB6 units, fonts, focus, help
' and OLE drag and drop through shared helpers.
Imports System.IO
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

<DefaultEvent("Change"),
 VB6Object("VB.DirListBox", DefaultMember:="Text")>
Partial Public Class VB6DirListBox
    Inherits TreeView
    Implements ISupportInitialize, IVB6Control

    ''' <summary>
    ''' Current directory. It stays empty until the first assignment, which happens in EndInit.
    ''' </summary>
    Private m_Path As String = ""

#Region "Additional events"

    ''' <summary>
    ''' Raised only by the Path setter, and only when the cleaned-up value differs from the stored
    ''' one.
    ''' </summary>
    Public Event Change As VB6EventHandler
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' MyBase is used here and below because the public ImageList, ShowLines, Indent and
        ' similar members are shadowed further down with fixed values and setters that do nothing.
        ' These base settings are the only ones that take effect, and the shadowed getters report
        ' the same values.
        MyBase.ImageList = ImageList1
        ' Node paths join with the system's separator, so a root such as "/" gives usable paths.
        MyBase.PathSeparator = IO.Path.DirectorySeparatorChar
        MyBase.ShowLines = False
        MyBase.ShowPlusMinus = False
        MyBase.ShowRootLines = False
        MyBase.Indent = 5
        MyBase.FullRowSelect = True
        MyBase.HideSelection = False

    End Sub
#End Region

#Region "ISupportInitialize methods"

    ''' <summary>
    ''' Does nothing; all setup happens in EndInit, after the designer has assigned every property.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    ''' <summary>
    ''' Assigning an empty string is never a no-op on a fresh control, because the setter swaps ""
    ''' for the assembly folder before comparing. As a result, the first tree is always built here
    ''' and Change is raised once.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' Initialize Path 
        Me.Path = ""
    End Sub

#End Region

#Region "IVB6Control Members"

#Region "IVB6Component members"

    ''' <summary>
    ''' Shadowed so the IVB6Component interface can expose the base Name.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Computed by the helper from the control's position among controls that share a name; it is
    ''' not stored here.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Reading and writing are both handled by VB6Utils, which moves the control when a new
    ''' container is assigned.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns what VB6Utils reports as the owning form, as an Object instead of the base
    ''' Control-typed Parent.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region

#End Region

#Region "Additional public properties"
    ''' <summary>
    ''' Hidden from the designer and not serialized, so it is set only at run time, starting with
    ''' EndInit. A value that is null, empty or truncated to empty falls back to the folder of the
    ''' calling assembly.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Path As String
        Get
            Return m_Path
        End Get
        Set(value As String)
            ' FixNullString turns Nothing into a string, so the IndexOfAny and Length calls below
            ' are applied to a string value.
            value = Functions.FixNullString(value)

            ' Make sure there are no invalid path characters
            Dim pos As Integer
            ' The value is cut at the first of these characters and trailing spaces are trimmed,
            ' so "C:\Temp [x]" becomes "C:\Temp". A value that starts with one of them ends up
            ' empty and takes the fallback below.
            Dim badCharacters As Char() = {"["c, "]"c, "{"c, "}"c, ","c}
            pos = value.IndexOfAny(badCharacters)
            If pos >= 0 Then
                value = value.Substring(0, pos).TrimEnd()
            End If

            ' Make sure a valid path is selected
            If value.Length = 0 Then
                ' GetCallingAssembly refers to the assembly whose code invoked this setter. When
                ' the call comes from EndInit, that is the assembly holding this class.
                value = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location)
            End If

            ' A bare drive such as "C:" becomes "C:\", so the tree starts at the drive root and
            ' Refresh's parent loop gets a root it can stop on.
            If value.Length = 2 AndAlso value(1) = ":"c Then
                value += "\"
            End If

            ' Assigning the same path again neither rebuilds the tree nor raises Change. m_Path is
            ' stored before Refresh because Refresh reads the Path property.
            If Not m_Path = value Then
                m_Path = value
                Refresh()
                VB6EventDispatcher.Raise(Me, "Change")
            End If
        End Set
    End Property
#End Region

#Region "DoubleClick event"
    ''' <summary>
    ''' Navigates to the double-clicked node, whether that is an ancestor, to go up, or a subfolder,
    ''' to go down. When the path actually changes, this rebuilds the tree and raises Change.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        If VB6Utils.IsDesignMode Then Exit Sub
        ' In VB "\\" is a literal pair of backslashes. FullPath joins the root text "C:\" to the
        ' next node with another separator, and this collapses the doubled separator back to one.
        Dim newPath As String = SelectedNode.FullPath.Replace("\\", "\")
        Me.Path = newPath
    End Sub
#End Region

#Region "Refresh method"

    ''' <summary>
    ''' Rebuilds every node from Path and resets NodeIndices, m_ListCount and m_SaveTopIndex. It
    ''' runs after the base repaint and is skipped in the designer, where NodeIndices is left as it
    ''' was.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        If DesignMode Then
            Exit Sub
        End If

        Try
            Dim Dirs() As String
            Dim curPath As String
            Dim stack As New Stack(Of String)
            Dim nodeIndex As Integer
            NodeIndices = New Dictionary(Of Integer, TreeNode)
            Dim LastNode, NewNode As TreeNode

            Dim DirList As New List(Of String)

            curPath = Path

            ' GetFileName returns "" once curPath is a root such as "C:\", which ends the climb.
            ' Each step pushes one folder, so the stack holds the chain with Path on top. A Path
            ' ending in a separator stops at once and becomes a single root node.
            While IO.Path.GetFileName(curPath) <> ""
                ' push the directory in the stack
                stack.Push(curPath)

                ' get the next parent
                curPath = IO.Path.GetDirectoryName(curPath)
            End While
            ' The root takes -(ancestors + 1), so the last pushed node, Path itself, lands on -1.
            ' For "C:\A\B" the stack holds two entries, giving "C:\" = -3, "A" = -2 and "B" = -1;
            ' for "C:\" alone the root is -1.
            nodeIndex = -(stack.Count + 1)
            ' Seeding the saved top index with the root index means a rebuild that shows the tree
            ' from its root does not raise Scroll when the selection is set below.
            m_SaveTopIndex = nodeIndex

            ' MyBase.Nodes is required because the public Nodes property is shadowed to return
            ' Nothing.
            MyBase.Nodes.Clear()
            LastNode = MyBase.Nodes.Add(curPath)
            LastNode.ImageIndex = 1
            LastNode.Tag = nodeIndex
            NodeIndices.Add(nodeIndex, LastNode)
            While stack.Count > 0
                ' Each child node shows only the last path segment; List and double-click rebuild
                ' full paths from FullPath.
                curPath = IO.Path.GetFileName(stack.Pop())
                LastNode = LastNode.Nodes.Add(curPath)
                LastNode.ImageIndex = 1
                LastNode.SelectedImageIndex = 1
                nodeIndex += 1
                LastNode.Tag = nodeIndex
                NodeIndices.Add(nodeIndex, LastNode)
            End While

            ' now add the subdirs contained in the Path property
            Dirs = IO.Directory.GetDirectories(Path)

            ' Subfolder indices restart at 0 and are incremented only for folders that get a node,
            ' so the indices stay contiguous even when hidden entries are skipped.
            nodeIndex = 0
            For Each d As String In Dirs
                Dim attr As FileAttributes = IO.File.GetAttributes(d)
                ' Folders carrying either the Hidden or the System attribute are left out of the
                ' list and out of ListCount.
                If ((attr And (FileAttributes.Hidden Or FileAttributes.System)) = 0) Then
                    NewNode = LastNode.Nodes.Add(IO.Path.GetFileName(d))
                    NewNode.ImageIndex = 0
                    NewNode.SelectedImageIndex = 0
                    NewNode.Tag = nodeIndex
                    NodeIndices.Add(nodeIndex, NewNode)
                    nodeIndex += 1
                End If
            Next
            ' ListCount counts only the subfolders shown under Path, not the ancestor nodes with
            ' negative indices.
            m_ListCount = nodeIndex

            ' set SelectedNode and ListIndex
            SelectedNode = LastNode
            LastNode.EnsureVisible()
            LastNode.Expand()

        Catch ex As IO.DirectoryNotFoundException
            VB6Errors.PathNotFound(Nothing)
        Catch ex As IO.IOException
            VB6Errors.DeviceUnavailable(Nothing)
        End Try
    End Sub
#End Region

#Region "List, ListCount, ListIndex properties"
    ''' <summary>
    ''' Index-to-node map built by Refresh: negative keys for the ancestor chain, 0 to ListCount - 1
    ''' for subfolders. It stays Nothing until the first rebuild outside design mode.
    ''' </summary>
    Private NodeIndices As Dictionary(Of Integer, TreeNode)
    Private m_ListCount As Integer

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public ReadOnly Property List(index As Integer) As String
        Get
            ' Default member, so dir(0) reads the first subfolder's full path and dir(-1) reads
            ' Path. An index with no node yields an empty string.
            Dim node As TreeNode = Nothing
            If NodeIndices.TryGetValue(index, node) Then
                ' FullPath joins node texts with the separator. The root text already ends in one,
                ' so "C:\" + "\" + "A" gives "C:\\A", and this collapses it back to "C:\A".
                Return node.FullPath.Replace(PathSeparator & PathSeparator, PathSeparator)
            End If
            Return ""
        End Get
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListCount As Short
        Get
            ' The value set by the last successful rebuild, narrowed to Short as VB6 expects.
            Return CShort(m_ListCount)
        End Get
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ListIndex As Short
        Get
            ' Returns the selected node's Tag, so -1 means the current directory is selected, not
            ' that nothing is selected. It returns -1 outright only when no node is selected.
            If SelectedNode IsNot Nothing Then
                Return CShort(SelectedNode.Tag)
            End If
            Return -1
        End Get
        Set(value As Short)
            ' Only moves the highlight; Path changes only on double-click or direct assignment. An
            ' index with no node is reported through VB6Errors and leaves the selection as it was.
            Dim node As TreeNode = Nothing
            If NodeIndices.TryGetValue(value, node) Then
                SelectedNode = node
            Else
                VB6Errors.InvalidPropertyArrayIndex(Nothing)
            End If
        End Set
    End Property
#End Region

#Region "AfterSelect event"
    ''' <summary>
    ''' Every selection change, whether by mouse, keyboard or code, raises Click. Scroll is checked
    ''' only here, so scrolling that does not go with a selection raises nothing.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        If VB6Utils.IsDesignMode Then Exit Sub
        VB6EventDispatcher.Raise(Me, "Click")

        ' Compares the index of the current top node with the last value seen, so Scroll fires
        ' once per change and the saved value follows.
        If TopIndex <> m_SaveTopIndex Then
            m_SaveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If

    End Sub
#End Region

#Region "Scroll event"
    ''' <summary>
    ''' Seeded by Refresh with the root's index and updated only in OnAfterSelect.
    ''' </summary>
    Private m_SaveTopIndex As Integer
    Public Event Scroll As VB6EventHandler
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TopIndex As Integer
        Get
            ' Reads the Tag of the first visible node, using the same index scheme as ListIndex.
            If TopNode IsNot Nothing Then
                Return CInt(TopNode.Tag)
            End If
            Return -1
        End Get
        Set(value As Integer)
            Dim node As TreeNode = Nothing
            ' Scrolls the given node to the top. An index with no node is reported as an invalid
            ' property value.
            If NodeIndices.TryGetValue(value, node) Then
                TopNode = node
            Else
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
        End Set
    End Property
#End Region

#Region "Unsupported TreeView default members"
    ''' <summary>
    ''' Returns Nothing, so callers cannot reach the node collection; the class itself builds nodes
    ''' through MyBase.Nodes.
    ''' </summary>
    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Nodes As TreeNodeCollection
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' This and the following shadowed properties report the values the constructor set on the base
    ''' control and ignore assignments, keeping the fixed look in place.
    ''' </summary>
    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Indent As Integer
        Get
            Return 5
        End Get
        Set(value As Integer)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ImageList As ImageList
        Get
            Return Nothing
        End Get
        Set(value As ImageList)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ImageIndex As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelectedImageIndex As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ShowRootLines As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ShowLines As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ShowPlusMinus As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property HideSelection As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    <Browsable(False),
     EditorBrowsable(EditorBrowsableState.Never),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FullRowSelect As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property
#End Region

#Region "Unsupported properties and events"
    ''' <summary>
    ''' Only the ThreeD value is accepted; any other value is reported through
    ''' VB6Errors.UnsupportedMember, and the getter always returns ThreeD.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     VB6Annotation(WarningID:=VB6WarningID.Appearance),
     Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
    Public Shadows Property Appearance As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised through VB6Utils.DispatchValidate from OnValidating, not by a direct RaiseEvent in
    ''' this class.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

#End Region

#Region "New Validating logic; disable real events"
    ''' <summary>
    ''' The base runs first, so .NET Validating handlers see the event before the VB6 Validate
    ''' handlers reached through the helper.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Location and size properties and methods"

    ''' <summary>
    ''' The four position and size properties convert between the form's VB6 units and pixels
    ''' through VB6Utils. The boolean is True for Width and Height and False for Left and Top, so
    ''' sizes and positions are handled apart.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an argument as omitted. An omitted value is read back through the
    ''' shadowed properties in VB6 units and converted again, so Move(100) changes only Left. All
    ''' four bounds are applied in one SetBounds call.
    ''' </summary>
    Sub Move(left As Single,
             Optional top As Single = Single.MinValue,
             Optional width As Single = Single.MinValue,
             Optional height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
                     VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Zero brings the control to the front; any other value sends it to the back.
    ''' </summary>
    Sub ZOrder(Optional ByVal position As Integer = 0)
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

#End Region

#Region "Font-related properties"

    ''' <summary>
    ''' Font objects cannot be changed in place, so each setter builds a new Font that keeps the
    ''' other two attributes. No new Font is built when the value is unchanged.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            If value <> FontName Then
                MyBase.Font = New Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Shadows Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                MyBase.Font = New Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The style flags go through VB6Utils.SetVB6FontStyle, which receives the single style to
    ''' switch on or off.
    ''' </summary>
    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False),
     System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, value)
        End Set
    End Property

#End Region

#Region "MousePointer, MouseIcon"
    ''' <summary>
    ''' Pointer and icon are stored apart, but each setter passes the other's current value to
    ''' SetMouseCursor, so the cursor always reflects both. The helper runs before the new value is
    ''' stored.
    ''' </summary>
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), System.ComponentModel.Browsable(False)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As Bitmap
    <DefaultValue(GetType(Bitmap), Nothing), Browsable(False),
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property
#End Region

#Region "MouseDown, MouseUp, MouseMove events"
    ''' <summary>
    ''' Click is raised both from a mouse click here and from OnAfterSelect, so a click that also
    ''' changes the selection goes through both paths.
    ''' </summary>
    Public Event Click As VB6EventHandler
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' The helper receives the raw pixel event args and the event name; the conversion to VB6 units
    ''' happens inside VB6Utils.
    ''' </summary>
    Public Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' convert pixels to Twips
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' convert pixels to Twips
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' convert pixels to Twips
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region

#Region "ToolTipText property"
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property
#End Region

#Region "KeyDown, KeyUp, KeyPress events"
    ''' <summary>
    ''' Only the key code is forwarded, as an Integer; modifier keys are left to DispatchKeyEvent to
    ''' work out.
    ''' </summary>
    Public Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Public Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Public Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region

#Region "hWnd, SetFocus, GotFocus, LostFocus"
    ''' <summary>
    ''' Reading Handle creates the window if it does not exist yet, and the pointer is narrowed to
    ''' 32 bits.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    ReadOnly Property hWnd As Integer
        Get
            Return Me.Handle.ToInt32()
        End Get
    End Property

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
#End Region

#Region "HelpContextID and WhatsThisHelpID properties and ShowWhatsThis method"
    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Passes both help IDs and the application help file to the helper, which chooses what to
    ''' show.
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The base handling, and so the .NET HelpRequested event, runs only when ShowHelp reports that
    ''' it did not show any help.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(hevent As System.Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(hevent)
        End If
    End Sub
#End Region

#Region "OLEDrag and OLEDrop methods"

    ' This code emulates drop in the target control using the native DoDragDrop method 
    ' and DragEnter, DragOver, DragDrop, and DragLeave events.

    ' By default, the simultaneous support for copy and move drop effect is used.

    ' These methods are common to all  controls
    Private Sub AutomaticDragStart(data As DataObject)
        ' If automatic support is requested, this method emulates the entire drag source 
        ' code of VB6. Otherwise, it does nothing and leave the job to the programmer
        ' (that upgraded the code using Window's native drag&drop logic, i.e. DoDragDrop)

        ' insert the text with full path in the DataObject.
        ' (In VB6 this happens even if there isn't an OLEStartDrag handler.)
        If SelectedNode IsNot Nothing Then data.SetData(DataFormats.Text, SelectedNode.FullPath.Replace(PathSeparator & PathSeparator, PathSeparator))

    End Sub

    ''' <summary>
    ''' Called with the result of DoDragDrop. A Move removes the selected node from the tree only,
    ''' not the folder on disk, and leaves NodeIndices and ListCount as they were.
    ''' </summary>
    Private Sub AutomaticDragEnd(effect As DragDropEffects)
        ' Emulate exactly drag source behavior in VB6.
        If effect = DragDropEffects.Move Then
            If SelectedNode IsNot Nothing Then SelectedNode.Remove()
        End If

    End Sub

    ''' <summary>
    ''' The state argument is accepted only so that this method matches ProcessDragOver's dispatch.
    ''' </summary>
    Private Sub AutomaticDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        ' do nothing! In VB6, a Drop event is always generated (assuming the 
        ' source control is contained in the same form), even outside the
        ' target control (in which case X and Y coordinates are wrong)
        ' On the contrary, the standard .NET behavior is preserved if the
        ' source control is contained in a different form.
    End Sub

    ''' <summary>
    ''' Reached only when OLEDropMode is automatic; in that mode OnDragDrop skips the base call and
    ''' the OLE event dispatch.
    ''' </summary>
    Private Sub AutomaticDragDrop(e As DragEventArgs)
        ' (do nothing)
        ' In VB6, the data associated with the drop is set in a custom GUID
        ' (passed as argument to OleSetData, a VB6-only function that doesn't
        ' exist in .NET framework), and the data it contains is retrieved
        ' in an OleGetData call.
        ' In .NET we simply skip this code, and we assume that an OLESetData
        ' event is raised instead at the beginning of OLEDragDrop event
    End Sub

    ' These events are common to all  controls
#Region "OLEDrag and OLEDrop events"
    ''' <summary>
    ''' These events are raised through the VB6Utils drag helpers, not by RaiseEvent in this class.
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
#End Region

    ' These properties and methods are common to all the controls
#Region "OLEDragMode and OLEDropMode properties"
    ''' <summary>
    ''' Defaults to manual; only the automatic mode lets Control_MouseMove start a drag on its own.
    ''' </summary>
    Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
    <DefaultValue(GetType(VBRUN.OLEDragConstants), "0"),
     Category("Behavior"), Localizable(True)>
    Public Property OLEDragMode As VBRUN.OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As VBRUN.OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to none. The setter keeps AllowDrop false whenever this is none, so the control
    ''' receives drag events only in the other modes.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"),
     Category("Behavior"), Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' keep AllowDrop in synch with this property
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    ''' <summary>
    ''' Starts an automatic drag only while a mouse button is held and the pointer has left the
    ''' client area. A drag is abandoned when AutomaticDragStart put no data in the object, which
    ''' happens when no node is selected.
    ''' </summary>
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If OLEDragMode = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then

            ' start the drag operation only if the cursor is outside the client rectangle
            If Not Me.ClientRectangle.Contains(e.Location) AndAlso _
                e.Button <> Windows.Forms.MouseButtons.None Then

                ' create a DataObject and give a chance to fill it
                ' (Don't initialize with starting value!)
                Dim data As New DataObject()
                ' The DataObject starts empty on purpose, so the format check below tells whether
                ' AutomaticDragStart actually added anything.
                AutomaticDragStart(data)

                ' only if the DataObject has been filled by the code, go on with drag
                If data.GetFormats().Length = 0 Then Exit Sub

                ' init drag source; the AllowDrop prop is temporarily set to False
                ' (to avoid having the drag source as target)
                Dim save As Boolean = AllowDrop
                ' DoDragDrop blocks until the drop ends. AllowDrop is switched off for that time
                ' so the control cannot be its own drop target, then restored before
                ' AutomaticDragEnd runs.
                AllowDrop = False
                ' start drag
                Dim effect As DragDropEffects = DoDragDrop(data,
                    DragDropEffects.Copy Or DragDropEffects.Move)

                ' notify the source about outcome and restore 'data origin' nature
                AllowDrop = save
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    ' force .NET control to use the automatic OLEDrop support
    Sub OLEDrag()
        ' Hands the whole drag start to VB6Utils, regardless of OLEDragMode.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    ' These events always dispatch their work to the ProcessDragOver helper routine
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        ' Enter, over and leave all pass through ProcessDragOver with a VB6 state value, so the
        ' automatic and manual paths are chosen in one place.
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no drag data, so an empty DragEventArgs with zero coordinates is
        ' built to keep ProcessDragOver's signature.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' Automatic mode ignores the event; any other mode forwards it with the VB6 state to the
    ''' OLEDragOver dispatcher.
    ''' </summary>
    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    ''' <summary>
    ''' In automatic mode MyBase.OnDragDrop is skipped, so .NET DragDrop handlers also do not run
    ''' for that drop.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            ' fire the OLESetData event before OLEDragDrop event
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

#End Region
#End Region

#Region "Unsupported members"

#Region "DragIcon property and Drag method and DragMode property"
    ''' <summary>
    ''' The getter always returns Nothing; only assigning Nothing passes without an
    ''' unsupported-member error.
    ''' </summary>
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception."),
     Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    Public Overloads Property DragIcon As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter always reports manual mode; only assigning vbManual passes without an
    ''' unsupported-member error.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode),
     Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception."),
     Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property DragMode As VBRUN.DragModeConstants
        Get
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(value As VBRUN.DragModeConstants)
            If value <> VBRUN.DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every call reports an unsupported member, whatever action is given.
    ''' </summary>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception."),
     VB6Annotation(WarningID:=VB6WarningID.Drag)>
    Public Overloads Sub Drag(Optional action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ' however, the old DragDrop event is not supported
    <Obsolete("DragDrop event isn't supported."),
     VB6Annotation(WarningID:=VB6WarningID.DragDrop),
     Browsable(False)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler
    ''' <summary>
    ''' Shadows the base DragOver event, so VB code written against this class binds to this
    ''' unsupported VB6 event; drag tracking uses the OLE events above instead.
    ''' </summary>
    <Obsolete("DragOver event isn't supported."),
     VB6Annotation(WarningID:=VB6WarningID.DragOver),
     Browsable(False)>
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

#End Region


End Class
