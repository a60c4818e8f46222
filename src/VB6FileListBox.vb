' Wraps a WinForms ListBox so that it lists the files of one directory, filtered by one or more
' wildcard patterns and by file attribute flags, and exposes VB6-style properties, methods and
' events on top of it. Setting Path, Pattern or FileName calls Refresh. Refresh re-reads the
' directory with IO.Directory.GetFiles, drops files whose attributes are switched off, refills
' Items and reselects the remembered file name. Refresh does no listing until the control sits on
' a form outside design mode, so the files first appear at EndInit or at the next change after the
' control is parented. Overrides of the base WinForms handlers forward selection, mouse, key,
' focus, validation and drag activity to the VB6 events declared here, raised by name through
' VB6EventDispatcher or VB6Utils helpers.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Reflection
Imports DorteTia.VB6Library.Events
Imports VBRUN
''' <summary>
''' Many base members (Left, Width, BorderStyle, MultiSelect, the events) are shadowed with
''' VB6-typed versions. Code that holds this control as a ListBox or Control reaches the base
''' members instead of these. Click is the default event, matching the Click raised on every
''' selection change.
''' </summary>
<DefaultEvent("Click")> <VB6Object("VB.FileListBox", DefaultMember:="Text")> Public Class VB6FileListBox: Inherits ListBox
    Implements IVB6Control, ISupportInitialize
    ''' <summary>
    ''' Assigning an empty Path runs the Path setter, which replaces it with the directory of the
    ''' calling assembly. Because m_Path starts as "", that path normally differs, so the setter
    ''' stores it, calls Refresh and raises PathChange during construction. Refresh skips the
    ''' listing here because the new control has no form yet.
    ''' </summary>
    Public Sub New()
        Path = ""
    End Sub
    ''' <summary>
    ''' Needs no work, because Refresh already refuses to list files while the control has no form.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' do nothing
    End Sub
    ''' <summary>
    ''' Designer code calls this after it has set the properties and added the control to its
    ''' parent. This is the first point where Refresh can find a form and fill the list from Path
    ''' and Pattern together; the Refresh calls made by each property setter before it returned
    ''' early.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Refresh()
    End Sub
    ''' <summary>
    ''' The control counts as initializing while it is not inside a Form, which covers construction
    ''' and designer setup before parenting. A control whose top-level container is not a Form also
    ''' counts as initializing, so Refresh never lists files for it.
    ''' </summary>
    Protected Function ObjectIsInitializing() As Boolean
        Return FindForm() Is Nothing
    End Function
    ''' <summary>
    ''' Shadows the base Name only so that it can implement IVB6Component.Name; reads and writes
    ''' pass straight through to Control.Name.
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
    ''' The index is computed by VB6Utils.GetControlIndex on every read rather than stored. It is
    ''' hidden from the designer, so it is never serialized.
    ''' </summary>
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes are delegated to VB6Utils. Assigning a container goes through
    ''' VB6Utils.ChangeContainer rather than setting the base Parent directly.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> <Browsable(False)> Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property
    ''' <summary>
    ''' Read-only, and shadows Control.Parent with the value returned by VB6Utils.GetControlParent.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> <Browsable(False)> Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' Archive
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(True)>
    Public Property Archive As Boolean
        Get
            Return m_Archive
        End Get
        Set(ByVal Value As Boolean)
            ' Storing the flag does not re-list the files. The new value takes effect the next
            ' time Refresh runs, for example after a Path, Pattern or FileName change or an
            ' explicit Refresh call. The same holds for the other four attribute flags.
            m_Archive = Value
        End Set
    End Property
    ''' <summary>
    ''' True by default, so files carrying the Archive attribute are listed unless this is switched
    ''' off.
    ''' </summary>
    Private m_Archive As Boolean = True
    '-----------------------------------------------------------------------------
    ' Hidden
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(False)>
    Public Property Hidden As Boolean
        Get
            Return m_Hidden
        End Get
        Set(ByVal Value As Boolean)
            m_Hidden = Value
        End Set
    End Property
    ''' <summary>
    ''' False by default, so Refresh leaves out hidden files unless this is set.
    ''' </summary>
    Private m_Hidden As Boolean
    '-----------------------------------------------------------------------------
    ' Normal
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(True)>
    Public Property Normal As Boolean
        Get
            Return m_Normal
        End Get
        Set(ByVal Value As Boolean)
            m_Normal = Value
        End Set
    End Property
    ''' <summary>
    ''' True by default. FileAttributes.Normal is reported only for files that have no other
    ''' attribute, so this flag governs exactly those files.
    ''' </summary>
    Private m_Normal As Boolean = True
    '-----------------------------------------------------------------------------
    ' ReadOnly
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(True)>
    Public Overloads Property [ReadOnly] As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value
        End Set
    End Property
    ''' <summary>
    ''' True by default, so read-only files are listed unless this is cleared. The property name is
    ''' bracketed because ReadOnly is a Visual Basic keyword.
    ''' </summary>
    Private m_ReadOnly As Boolean = True
    '-----------------------------------------------------------------------------
    ' System
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(False)>
    Public Overloads Property System As Boolean
        Get
            Return m_System
        End Get
        Set(ByVal Value As Boolean)
            m_System = Value
        End Set
    End Property
    ''' <summary>
    ''' False by default, so system files are left out of the list.
    ''' </summary>
    Private m_System As Boolean
    '-----------------------------------------------------------------------------
    ' FileName
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FileName As String
        Get
            ' While no name has been assigned, the getter falls back to Text, which for a ListBox
            ' is the text of the selected item. Once a name is stored, that name is returned even
            ' if the user has since selected another item.
            If (m_FileName = "") Then Return Text
            Return m_FileName
        End Get
        Set(Value As String)
            ' An assignment is accepted while nothing is stored, or when the new value is
            ' non-empty. Once a name is set it cannot be cleared with "" or Nothing: after
            ' FileName = "a.txt", the assignment FileName = "" leaves "a.txt". Each accepted
            ' assignment, even of the same name, triggers a full directory re-read.
            If (m_FileName = "" OrElse Not String.IsNullOrEmpty(Value)) Then
                m_FileName = Value
                ' Because m_FileName is now non-empty, Refresh also selects the matching item
                ' after it rebuilds the list.
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts empty. VB string comparison treats Nothing as equal to "", so the emptiness checks in
    ''' the getter, the setter and Refresh behave the same if Nothing is ever stored.
    ''' </summary>
    Private m_FileName As String = ""
    '-----------------------------------------------------------------------------
    ' Path
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Path As String
        Get
            Return m_Path
        End Get
        Set(ByVal Value As String)
            ' An empty or Nothing path means the directory holding the assembly that called this
            ' setter, as reported by Assembly.GetCallingAssembly. When the constructor makes the
            ' call, that is the assembly containing this class.
            If (String.IsNullOrEmpty(Value)) Then
                Value = IO.Path.GetDirectoryName(Assembly.GetCallingAssembly.Location)
            End If
            ' Setting the same path again does nothing, so Refresh and PathChange run only when
            ' the text actually differs from the stored path.
            If (m_Path <> Value) Then
                m_Path = Value
                ' The list is rebuilt before PathChange is raised, so handlers already see the new
                ' files whenever Refresh is allowed to list them.
                Refresh()
                ' The string names the PathChange event declared in this class.
                VB6EventDispatcher.Raise(Me, "PathChange")
            End If
        End Set
    End Property
    Private m_Path As String = ""
    '-----------------------------------------------------------------------------
    ' Pattern
    '-----------------------------------------------------------------------------
    <DefaultValue("*.*")> <Category("Behavior")>
    Public Overloads Property Pattern As String
        Get
            Return m_Pattern
        End Get
        Set(ByVal Value As String)
            ' Empty or Nothing falls back to "*.*", which is also the initial value, so Pattern
            ' never holds an empty string.
            If (String.IsNullOrEmpty(Value)) Then
                Value = "*.*"
            End If
            ' As with Path, only a changed value re-lists the files and raises PatternChange, and
            ' the list is rebuilt before the event.
            If (m_Pattern <> Value) Then
                m_Pattern = Value
                Refresh()
                VB6EventDispatcher.Raise(Me, "PatternChange")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Several patterns can be joined with semicolons, as in "*.txt;*.log", and Refresh queries the
    ''' directory once for each piece.
    ''' </summary>
    Private m_Pattern As String = "*.*"
    '-----------------------------------------------------------------------------
    ' PathchangeEvent
    '-----------------------------------------------------------------------------
    Public Shadows Event PathChange As VB6EventHandler
    '-----------------------------------------------------------------------------
    ' PatternchangeEvent
    '-----------------------------------------------------------------------------
    Public Shadows Event PatternChange As VB6EventHandler
    '-----------------------------------------------------------------------------
    Public Overrides Sub Refresh()
        ' The base Refresh only repaints the control. The file listing below is skipped while the
        ' control has no form or the designer is active, which leaves Items as they were.
        MyBase.Refresh()
        If (ObjectIsInitializing() Or VB6Utils.IsDesignMode) Then Exit Sub
        Try
            ' All matches are gathered before Items is cleared. If GetFiles throws for a missing
            ' drive or directory, the previous list stays visible.
            Dim files As New List(Of String)
            ' For Pattern "*.txt;*.log" the list receives every .txt match followed by every .log
            ' match, each group in the order GetFiles returns it, unless the base Sorted property
            ' reorders the items.
            For Each newPattern In Pattern.Split(";"c)
                files.AddRange(IO.Directory.GetFiles(Path, newPattern))
            Next
            Items.Clear()
            For Each fullFile In files
                Dim include As Boolean = True
                ' Only the bare file name goes into the list; the full path is kept just long
                ' enough to read the attributes.
                Dim file As String = IO.Path.GetFileName(fullFile)
                ' Attributes are read from disk for each file. A file deleted between GetFiles and
                ' this call throws FileNotFoundException, which the Catch blocks below do not
                ' handle.
                Dim attrib As IO.FileAttributes = IO.File.GetAttributes(fullFile)
                'Microsoft files listbox doesn't consider IO.FileAttributes.Directory
                If (Not Archive) Then If ((attrib And IO.FileAttributes.Archive) <> 0) Then include = False
                ' Each flag that is switched off drops every file carrying that attribute,
                ' whatever the other flags say. With ReadOnly False and Hidden True, a file that
                ' is both hidden and read-only is dropped. A flag that is on never forces a file
                ' in.
                If (Not [ReadOnly]) Then If ((attrib And IO.FileAttributes.ReadOnly) <> 0) Then include = False
                If (Not Hidden) Then If ((attrib And IO.FileAttributes.Hidden) <> 0) Then include = False
                If (Not System) Then If ((attrib And IO.FileAttributes.System) <> 0) Then include = False
                ' Normal appears only on files with no other attribute, so clearing Normal hides
                ' exactly the attribute-less files.
                If (Not Normal) Then If ((attrib And IO.FileAttributes.Normal) <> 0) Then include = False
                If (include) Then Items.Add(file)
            Next
            ' The remembered name is reselected after every rebuild. FindStringExact ignores case
            ' and returns -1 when the name is absent, which clears the selection. Changing
            ' SelectedIndex here can raise Click through OnSelectedIndexChanged.
            If (m_FileName <> "") Then SelectedIndex = FindStringExact(m_FileName)
        Catch e1 As IO.DriveNotFoundException
            ' A missing drive or directory is reported through VB6Errors helpers. Any other
            ' exception, such as access denied or an invalid pattern, leaves Refresh and reaches
            ' its caller, including the Path and Pattern setters.
            VB6Errors.DeviceUnavailable(Nothing)
        Catch e2 As IO.DirectoryNotFoundException
            VB6Errors.PathNotFound(Nothing)
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    ' Appearance
    '-----------------------------------------------------------------------------
    <Localizable(True)> <Category("Appearance")> <DefaultValue(GetType(VB6AppearanceConstants), "1")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted. Anything else is reported through
            ' VB6Errors.InvalidPropertyValue before the value is compared and stored.
            If (Value <> VB6AppearanceConstants.Flat AndAlso Value <> VB6AppearanceConstants.ThreeD) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If (m_Appearance <> Value) Then
                m_Appearance = Value
                ' SetBorderStyle combines this value with BorderStyle. Changing Appearance
                ' therefore switches between a flat and a 3-D frame only while BorderStyle is
                ' FixedSingle.
                SetBorderStyle()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ThreeD together with the FixedSingle default below corresponds to the base ListBox's default
    ''' Fixed3D border, so SetBorderStyle need not run at construction.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    '-----------------------------------------------------------------------------
    ' BorderStyle
    '-----------------------------------------------------------------------------
    <DefaultValue(GetType(VB6BorderStyleConstants), "1")> <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are valid. This shadows the base BorderStyle, whose
            ' WinForms value is set only indirectly through SetBorderStyle.
            If (Value <> VB6BorderStyleConstants.None AndAlso Value <> VB6BorderStyleConstants.FixedSingle) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If (m_BorderStyle <> Value) Then
                m_BorderStyle = Value
                SetBorderStyle()
            End If
        End Set
    End Property
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    '-----------------------------------------------------------------------------
    ' SetBorderStyle
    '-----------------------------------------------------------------------------
    Private Sub SetBorderStyle()
        ' None gives no border, whatever Appearance is. FixedSingle with Flat gives a single line,
        ' and FixedSingle with ThreeD gives Fixed3D. For example, BorderStyle None followed by
        ' Appearance Flat still leaves no border.
        If (BorderStyle = VB6BorderStyleConstants.None) Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        Else
            If (Appearance = VB6AppearanceConstants.Flat) Then
                MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' MultiSelect
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property MultiSelect As MultiSelectConstants
        Get
            ' Both None and One read back as vbMultiSelectNone, so a SelectionMode of None set
            ' through the base property looks the same here as single selection.
            Select Case SelectionMode
                Case Windows.Forms.SelectionMode.None
                    Return MultiSelectConstants.vbMultiSelectNone
                Case Windows.Forms.SelectionMode.One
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
                    ' vbMultiSelectNone maps to One rather than None, so the user can still select
                    ' a single file; None would disable selection entirely.
                    SelectionMode = Windows.Forms.SelectionMode.One
                Case MultiSelectConstants.vbMultiSelectSimple
                    SelectionMode = Windows.Forms.SelectionMode.MultiSimple
                Case MultiSelectConstants.vbMultiSelectExtended
                    SelectionMode = Windows.Forms.SelectionMode.MultiExtended
                Case Else
                    ' Any other value is reported as an invalid property value, and this branch
                    ' leaves SelectionMode unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Selected
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public Overloads Property Selected(ByVal index As Integer) As Boolean
        Get
            ' Default indexed property: ctl(3) reads or writes whether item 3 is selected.
            ' GetSelected and SetSelected throw for an index outside 0 to ListCount - 1.
            Return GetSelected(index)
        End Get
        Set(ByVal Value As Boolean)
            SetSelected(index, Value)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' List
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property List(ByVal index As Integer) As String
        Get
            ' Items holds the bare file names added by Refresh, so each item converts directly to
            ' String. An out-of-range index throws from the Items collection.
            Return Items(index)
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' ListCount
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListCount As Integer
        Get
            ' Counts only the files that passed the attribute filter on the last successful
            ' Refresh.
            Return Items.Count
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' ListIndex
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ListIndex As Integer
        Get
            ' -1 means nothing is selected. Setting this changes SelectedIndex, which raises Click
            ' through OnSelectedIndexChanged.
            Return SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            SelectedIndex = Value
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' ScrollEvent
    '-----------------------------------------------------------------------------
    Public Shadows Event Scroll As VB6EventHandler
    ''' <summary>
    ''' TopIndex as seen at the last selection change. It starts at 0, matching an unscrolled list.
    ''' </summary>
    Private m_saveTopIndex As Integer = 0
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If (VB6Utils.IsDesignMode) Then Exit Sub
        ' Every selection change is reported as Click, whether it comes from the user, from
        ' ListIndex, or from Refresh reselecting FileName.
        VB6EventDispatcher.Raise(Me, "Click")
        ' Scroll is detected only here, by comparing TopIndex with the value saved at the previous
        ' selection change. Scrolling with the scroll bar alone raises nothing until the selection
        ' next changes. Example: saved 0, the user selects item 20 and the list scrolls to
        ' TopIndex 12, so Click then Scroll fire and 12 is saved.
        If (TopIndex <> m_saveTopIndex) Then
            m_saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' ValidateEvent
    '-----------------------------------------------------------------------------
    Public Shadows Event Validate As VB6CancelEventHandler
    '-----------------------------------------------------------------------------
    ' OnValidating
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' Base Validating handlers run first. The VB6 Validate event is then dispatched with the
        ' same CancelEventArgs, so any cancellation already set is visible to it.
        VB6Utils.DispatchValidate(Me, e)
    End Sub
    '-----------------------------------------------------------------------------
    ' Left
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Position and size are stored in pixels by the base control and converted to VB6
            ' units through VB6Utils. The position properties pass False where Width and Height
            ' pass True for the same argument.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Top
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            ' Top also passes a second False flag, which Height passes as well.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Width
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            ' Uses the same conversion as Left, but with True for the size flag.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Height
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Move
    '-----------------------------------------------------------------------------
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument. Omitted values are read from the current
        ' VB6-unit properties and converted back to pixels along with the given ones. For example,
        ' Move(120) keeps the current top, width and height and changes only the left edge.
        If (top = Single.MinValue) Then top = Me.Top
        If (width = Single.MinValue) Then width = Me.Width
        If (height = Single.MinValue) Then height = Me.Height
        ' A single SetBounds call applies all four values at once instead of separate moves and
        ' resizes.
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub
    '-----------------------------------------------------------------------------
    ' ZOrder
    '-----------------------------------------------------------------------------
    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' 0, the default, brings the control to the front. Any other value, such as 1, sends it to
        ' the back.
        If (position = 0) Then BringToFront() Else SendToBack()
    End Sub
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' A Font cannot be changed in place, so a new one is built with the current size and
            ' style. The equality check avoids creating a font when the name is unchanged.
            If (Value <> FontName) Then Font = New Font(Value, Font.Size, Font.Style)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Likewise, the size changes by building a new Font that keeps the name and style, and
            ' only when the value differs.
            If (Value <> FontSize) Then Font = New Font(Font.Name, Value, Font.Style)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' The style flag is switched on or off through VB6Utils.SetVB6FontStyle, which
            ' receives the flag and the requested state.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property
    <DefaultValue(GetType(MousePointerConstants), "0"), Browsable(False)>
    Public Shadows Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the stored icon before the field is
            ' updated. MouseIcon does the same with the stored pointer and the new icon, so
            ' setting the two in either order ends with both applied.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, Cursor)
            m_MousePointer = Value
        End Set
    End Property
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
    '-----------------------------------------------------------------------------
    Private m_MouseIcon As Bitmap
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> <DefaultValue(GetType(Bitmap), Nothing)> <Browsable(False)>
    Public Shadows Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(Value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, Value, Cursor)
            m_MouseIcon = Value
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Click
    '-----------------------------------------------------------------------------
    Public Shadows Event Click As VB6EventHandler
    '-----------------------------------------------------------------------------
    ' DblClick
    '-----------------------------------------------------------------------------
    Public Shadows Event DblClick As VB6EventHandler
    '-----------------------------------------------------------------------------
    ' OnMouseDoubleClick
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' DblClick is raised only when the click lands on an existing item. The row under the
        ' pointer is TopIndex plus e.Y \ ItemHeight. Example: TopIndex 3, ItemHeight 16 and e.Y 40
        ' give row 3 + 2 = 5, which counts only if at least 6 items exist. A double-click in the
        ' blank area below the last item raises nothing.
        If (Items.Count > 0) Then If (TopIndex + e.Y \ ItemHeight < Items.Count) Then VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub
    '-----------------------------------------------------------------------------
    ' MouseDown
    '-----------------------------------------------------------------------------
    Public Shadows Event MouseDown As VB6MouseEventHandler
    '-----------------------------------------------------------------------------
    ' OnMouseDown
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Base MouseDown handlers run first; then VB6Utils.DispatchMouseEvent raises the VB6 event
        ' named by the string.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub
    '-----------------------------------------------------------------------------
    ' MouseUp
    '-----------------------------------------------------------------------------
    Public Shadows Event MouseUp As VB6MouseEventHandler
    '-----------------------------------------------------------------------------
    ' OnMouseUp
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Same order as MouseDown: base handlers first, then the VB6 MouseUp.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub
    '-----------------------------------------------------------------------------
    ' MouseMove
    '-----------------------------------------------------------------------------
    Public Shadows Event MouseMove As VB6MouseEventHandler
    '-----------------------------------------------------------------------------
    ' OnMouseMove
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' MyBase.OnMouseMove raises the base MouseMove event, which runs Control_MouseMove,
        ' possibly through a whole blocking automatic drag, before the VB6 MouseMove is dispatched
        ' here.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
    '-----------------------------------------------------------------------------
    ' ToolTipText
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' KeyDown
    '-----------------------------------------------------------------------------
    Public Shadows Event KeyDown As VB6KeyEventHandler
    '-----------------------------------------------------------------------------
    ' OnKeyDown
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Only the key code is forwarded; modifier state is not passed separately here.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e.KeyCode)
    End Sub
    '-----------------------------------------------------------------------------
    ' KeyUp
    '-----------------------------------------------------------------------------
    Public Shadows Event KeyUp As VB6KeyEventHandler
    '-----------------------------------------------------------------------------
    ' OnKeyUp
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e.KeyCode)
    End Sub
    '-----------------------------------------------------------------------------
    ' KeyPress
    '-----------------------------------------------------------------------------
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    '-----------------------------------------------------------------------------
    ' OnKeyPress
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' Base handlers run before the VB6 KeyPress is dispatched with the same event arguments.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
    '-----------------------------------------------------------------------------
    ' hWnd
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' Reading Handle creates the window if it does not exist yet. The IntPtr is then
            ' narrowed to a 32-bit Integer.
            Return Handle.ToInt32
        End Get
    End Property
    '-----------------------------------------------------------------------------
    ' SetFocus
    '-----------------------------------------------------------------------------
    Public Shadows Sub SetFocus()
        ' Focus returns whether the control took focus; SetFocus discards that result.
        Focus()
    End Sub
    '-----------------------------------------------------------------------------
    ' Focus
    '-----------------------------------------------------------------------------
    Public Shadows Event GotFocus As VB6EventHandler
    '-----------------------------------------------------------------------------
    ' OnGotFocus
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' Raised after the base GotFocus handlers have run.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub
    '-----------------------------------------------------------------------------
    ' LostFocus
    '-----------------------------------------------------------------------------
    Public Shadows Event LostFocus As VB6EventHandler
    '-----------------------------------------------------------------------------
    ' OnLostFocus
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' Raised after the base LostFocus handlers have run.
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
    '-----------------------------------------------------------------------------
    ' RightToLeft
    '-----------------------------------------------------------------------------
    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Only RightToLeft.Yes reads as True; No and Inherit both read as False. Setting the
            ' value never produces Inherit.
            Return MyBase.RightToLeft = Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal Value As Boolean)
            MyBase.RightToLeft = IIF(Value, Windows.Forms.RightToLeft.Yes, Windows.Forms.RightToLeft.No)
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' HelpContextID
    '-----------------------------------------------------------------------------
    <Category("Help")> <Localizable(True)> <DefaultValue(0)>
    Public Shadows Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            ' Stored only. ShowWhatsThis and OnHelpRequested read it when help is requested.
            m_HelpContextID = Value
        End Set
    End Property
    Private m_HelpContextID As Integer
    '-----------------------------------------------------------------------------
    ' WhatsThisHelpID
    '-----------------------------------------------------------------------------
    <Category("Help")> <Localizable(True)> <DefaultValue(0)>
    Public Shadows Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            ' Stored only, and passed with HelpContextID to the VB6Utils help calls.
            m_WhatsThisHelpID = Value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer
    '-----------------------------------------------------------------------------
    ' ShowWhatsThis
    '-----------------------------------------------------------------------------
    Public Shadows Sub ShowWhatsThis()
        ' Passes the application help file from App6.HelpFile, the window handle and both help IDs
        ' to VB6Utils.ShowWhatsThisHelp.
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub
    '-----------------------------------------------------------------------------
    ' OnHelpRequested
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handling, which raises the base HelpRequested event, runs only when
        ' VB6Utils.ShowHelp returns False. Handlers attached to HelpRequested therefore do not run
        ' when VB6 help was shown.
        If (Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)) Then MyBase.OnHelpRequested(e)
    End Sub
    '-----------------------------------------------------------------------------
    ' AutomaticDragStart
    '-----------------------------------------------------------------------------
    Private Sub AutomaticDragStart(ByVal data As DataObject)
        ' With selected items, the drag text is every selected file name followed by a line break,
        ' so two selections give "a.txt" & vbCrLf & "b.txt" & vbCrLf. When nothing is set, the
        ' DataObject stays empty and Control_MouseMove abandons the drag.
        If (SelectedIndices.Count > 0) Then
            Dim text As New Text.StringBuilder
            For Each index As Short In SelectedIndices
                text.AppendLine(List(index))
            Next
            data.SetData(DataFormats.Text, text.ToString)
        ElseIf (ListIndex >= 0) Then
            data.SetData(DataFormats.Text, List(CShort(ListIndex)))
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' AutomaticDragEnd
    '-----------------------------------------------------------------------------
    Private Sub AutomaticDragEnd(ByVal effect As DragDropEffects)
        ' Only a Move result changes the list, by removing the dragged names from Items. Files on
        ' disk are not touched here, so the next Refresh lists them again.
        If (effect = DragDropEffects.Move) Then
            If (SelectedIndices.Count > 0) Then
                ' Walks backwards so that removing an item does not shift the indices still to be
                ' checked. With items 1 and 3 selected, 3 is removed first, then 1.
                For i = Items.Count - 1 To 0 Step -1
                    If (GetSelected(i)) Then Items.RemoveAt(i)
                Next
            ElseIf (SelectedIndex >= 0) Then
                Items.RemoveAt(SelectedIndex)
            End If
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' AutomaticDragOver
    '-----------------------------------------------------------------------------
    Private Sub AutomaticDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
        ' do nothing
    End Sub
    '-----------------------------------------------------------------------------
    ' AutomaticDragDrop
    '-----------------------------------------------------------------------------
    Private Sub AutomaticDragDrop(ByVal e As DragEventArgs)
    End Sub
    '-----------------------------------------------------------------------------
    ' OLEStartDrag
    '-----------------------------------------------------------------------------
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    '-----------------------------------------------------------------------------
    ' OLECompleteDrag
    '-----------------------------------------------------------------------------
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    '-----------------------------------------------------------------------------
    ' OLEDragOver
    '-----------------------------------------------------------------------------
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    '-----------------------------------------------------------------------------
    ' OLEGiveFeedback
    '-----------------------------------------------------------------------------
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    '-----------------------------------------------------------------------------
    ' OLEDragDrop
    '-----------------------------------------------------------------------------
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    '-----------------------------------------------------------------------------
    ' OLESetData
    '-----------------------------------------------------------------------------
    Public Event OLESetData As VB6OLESetDataEventHandler
    '-----------------------------------------------------------------------------
    ' OLEDragMode
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <Localizable(True)> <DefaultValue(GetType(OLEDragConstants), "0")>
    Public Overloads Property OLEDragMode As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As OLEDragConstants)
            m_OLEDragMode = Value
        End Set
    End Property
    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual
    '-----------------------------------------------------------------------------
    ' OLEDropMode
    '-----------------------------------------------------------------------------
    <Category("Behavior")> <DefaultValue(GetType(OLEDropConstants), "0")> <Localizable(True)>
    Public Overloads Property OLEDropMode As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            m_OLEDropMode = Value
            ' Any drop mode other than None turns on AllowDrop, so the base control receives drag
            ' events.
            AllowDrop = (Value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
    '-----------------------------------------------------------------------------
    ' Control_MouseMove
    '-----------------------------------------------------------------------------
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
        ' An automatic drag starts only when OLEDragMode is automatic, a mouse button is held and
        ' the pointer has moved outside the client area. Pressing and moving inside the list just
        ' changes the selection.
        If (OLEDragMode = OLEDragConstants.vbOLEDragAutomatic) Then
            If (Not ClientRectangle.Contains(e.Location)) Then
                If (e.Button <> Windows.Forms.MouseButtons.None) Then
                    ' Start automatic drag
                    Dim data As New DataObject()
                    AutomaticDragStart(data)
                    ' No text was gathered because nothing is selected, so no drag starts.
                    If (data.GetFormats().Length = 0) Then Exit Sub
                    Dim saveAllowDrop As Boolean = AllowDrop
                    ' Dropping is switched off during the drag, so the control cannot accept its
                    ' own data, and is restored afterwards.
                    AllowDrop = False
                    ' DoDragDrop blocks until the drop finishes or is cancelled. It returns the
                    ' effect the target chose, which AutomaticDragEnd uses to decide whether to
                    ' remove the dragged items.
                    Dim effect As DragDropEffects = DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                    AllowDrop = saveAllowDrop
                    ' End automatic drag
                    AutomaticDragEnd(effect)
                End If
            End If
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' OLEDrag
    '-----------------------------------------------------------------------------
    Public Shadows Sub OLEDrag()
        ' Starts a manual OLE drag through VB6Utils.StartOLEDragDrop, independent of the automatic
        ' path in Control_MouseMove.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub
    '-----------------------------------------------------------------------------
    ' OnDragEnter
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' The enter state is passed, so an OLEDragOver dispatch can tell entry apart from movement
        ' over the control.
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub
    '-----------------------------------------------------------------------------
    ' OnDragOver
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ' Called repeatedly while the pointer moves over the control, each time with the over
        ' state.
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub
    '-----------------------------------------------------------------------------
    ' OnDragLeave
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies only EventArgs, so a placeholder DragEventArgs is built with no data,
        ' position 0,0 and all effects allowed. This lets ProcessDragOver use the same signature
        ' for enter, over and leave.
        Dim ea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(ea, DragOverConstants.vbLeave)
    End Sub
    '-----------------------------------------------------------------------------
    ' ProcessDragOver
    '-----------------------------------------------------------------------------
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
        ' In automatic drop mode, drag-over goes to AutomaticDragOver, which does nothing, so no
        ' OLEDragOver event is raised. Other modes dispatch OLEDragOver with the state.
        If (OLEDropMode = OLEDropConstants.vbOLEDropAutomatic) Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' OnDragDrop
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        ' Automatic mode skips MyBase.OnDragDrop, so base DragDrop handlers do not run, and routes
        ' to AutomaticDragDrop. Manual mode runs the base handlers first and then dispatches
        ' OLEDragDrop.
        If (OLEDropMode = OLEDropConstants.vbOLEDropAutomatic) Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' Unsupported DragIcon property
    '-----------------------------------------------------------------------------
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property DragIcon As Image
        Get
            ' Always reads Nothing. Assigning Nothing is accepted silently, while any image is
            ' reported through VB6Errors.UnsupportedMember.
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If (Value IsNot Nothing) Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Unsupported DragMode property
    '-----------------------------------------------------------------------------
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property DragMode As DragModeConstants
        Get
            ' Always reads vbManual, and only assigning vbManual passes without an error report.
            Return DragModeConstants.vbManual
        End Get
        Set(ByVal Value As DragModeConstants)
            If (Value <> DragModeConstants.vbManual) Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property
    '-----------------------------------------------------------------------------
    ' Unsupported Drag method
    '-----------------------------------------------------------------------------
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    Public Sub Drag(Optional ByVal action As Object = Nothing)
        ' Every call is reported as unsupported, whatever action is passed.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub
    '-----------------------------------------------------------------------------
    ' Unsupported DragDrop event
    '-----------------------------------------------------------------------------
    <Obsolete("DragDrop event isn't supported.")>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> <Browsable(False)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler
    '-----------------------------------------------------------------------------
    ' Unsupported DragOver event
    '-----------------------------------------------------------------------------
    <Obsolete("DragOver event isn't supported.")> <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    Public Shadows Event DragOver As VB6DragOverEventHandler
    '-----------------------------------------------------------------------------
End Class
