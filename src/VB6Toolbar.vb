' Wraps a WinForms ToolStrip so it behaves like a VB6 toolbar. EndInit creates the ToolStrip, or
' CopyFrom builds one from another toolbar. Assigning the ToolStrip makes it the inner control and
' rebuilds the VB6Buttons collection. RegisterItemEvents hooks each item's Click, so Button_Click
' and ButtonMenu_Click can map a WinForms item back to its VB6Button or VB6ButtonMenu and raise
' ButtonClick or ButtonMenuClick through the dispatchers. ImageList and TextAlignment only store
' their value while initializing and push it to the ToolStrip later, whereas Align,
' AllowCustomize, Wrappable and ShowTips read and write the ToolStrip directly and so need it to
' exist. Drag events from the inner control are passed on as OLE drag events.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.MSComctlLib
Imports VBRUN

''' <exclude />
<VB6Object("MSComctlLib.Toolbar", IgnoreMembers:="(?!(ButtonHeight|ButtonWidth|HelpContextID|HelpFile|ImageList|MousePointer|MouseIcon|OLEDropMode|TextAlignment|WhatsThisHelpID)).+")>
<System.ComponentModel.DefaultEvent("ButtonClick")>
Partial Public Class VB6Toolbar
    Inherits VB6ControlWrapper
    Implements IVB6CopyProperties

#Region " EndInit "

    ''' <summary>
    ''' Works only while the object is initializing; outside initialization the first line returns
    ''' at once. It makes sure a ToolStrip exists, imports any items already on it as VB6 buttons,
    ''' and only then lets the base class finish.
    ''' </summary>
    Public Overrides Sub EndInit()
        If Not ObjectIsInitializing() Then Exit Sub
        If ToolStrip Is Nothing Then
            ToolStrip = New ToolStrip
            ' Builds the name from the toolbar's Name and Index padded to three digits, so Name
            ' "Toolbar1" with Index 2 gives "Toolbar1_002_Control". Parent must already be a
            ' Control here, otherwise the DirectCast throws.
            ToolStrip.Name = $"{Name}_{Index:000}_Control"
            DirectCast(Parent, Control).Controls.Add(ToolStrip)
            ToolStrip.ShowItemToolTips = True
        End If
        ' Assigning ToolStrip above replaces m_Buttons with an empty collection. A toolbar whose
        ' ToolStrip was just created, or was set by the designer, therefore gets one VB6Button per
        ' existing item, and an already populated collection is left alone.
        If Buttons.Count = 0 Then
            For Each item As ToolStripItem In ToolStrip.Items
                Dim vb6Button As VB6Button = Buttons.Add(item)
                If TypeOf item Is ToolStripDropDownButton Then
                    ' Only the drop-down entries of a ToolStripDropDownButton become ButtonMenus
                    ' of the matching VB6Button; plain buttons get none.
                    For Each dropDownMenu As ToolStripMenuItem In DirectCast(item, ToolStripDropDownButton).DropDownItems
                        vb6Button.ButtonMenus.Add(dropDownMenu)
                    Next
                End If
            Next
        End If
        ' Runs last, so the base initialization sees the ToolStrip as InnerControl and a filled
        ' Buttons collection.
        MyBase.EndInit()
    End Sub

#End Region

#Region " IVB6CopyProperties "

    ''' <summary>
    ''' Rebuilds this toolbar as a copy of another VB6Toolbar and does nothing for any other kind of
    ''' object. It skips this class's EndInit and calls the base one directly, so the designer-item
    ''' import never runs. Buttons and menus are re-created from the source's collections instead.
    ''' </summary>
    Private Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom

        Dim sourceToolbar = TryCast(control, VB6Toolbar)
        If sourceToolbar Is Nothing Then Exit Sub

        ' The new ToolStrip takes the source's size and is added to the source's parent, so both
        ' toolbars end up in the same container.
        ToolStrip = New ToolStrip
        ToolStrip.Size = sourceToolbar.ToolStrip.Size
        DirectCast(sourceToolbar, Control).Parent.Controls.Add(ToolStrip)

        MyBase.EndInit()

        ' Width and Height are excluded because the size was already taken from the source
        ' ToolStrip.
        VB6Utils.CopyProperties(sourceToolbar, Me, "Width", "Height")
        ImageList = sourceToolbar.ImageList
        For Each sourceButton As VB6Button In sourceToolbar.Buttons
            ' Each button is created with index -1, the source's Key, Caption and Style, and image
            ' 0. The properties passed to Add, plus position and size, are then kept out of the
            ' general property copy.
            Dim targetButton As VB6Button = Buttons.Add(-1, sourceButton.Key, sourceButton.Caption, sourceButton.Style, 0)
            VB6Utils.CopyProperties(sourceButton, targetButton, "Key", "Caption", "Style", "Left", "Top", "Width", "Height")
            targetButton.Image = sourceButton.Image
            ' Item size is copied separately because every item is created with AutoSize off, so
            ' its size never follows its content.
            targetButton.Object.Size = sourceButton.Object.Size
            For Each sourceButtonMenu As VB6ButtonMenu In sourceButton.ButtonMenus
                ' Menus are added the same way, then their remaining properties are copied,
                ' leaving out the Key and Text already given to Add.
                Dim targetButtonMenu As VB6ButtonMenu = targetButton.ButtonMenus.Add(-1, sourceButtonMenu.Key, sourceButtonMenu.Text)
                VB6Utils.CopyProperties(sourceButtonMenu, targetButtonMenu, "Key", "Text")
            Next
        Next
    End Sub

#End Region

#Region " ToolStrip "

    ''' <summary>
    ''' WithEvents lets the class handle events of whichever ToolStrip is currently assigned.
    ''' </summary>
    Private WithEvents m_ToolStrip As ToolStrip = Nothing

    Public Property ToolStrip As ToolStrip
        Get
            Return m_ToolStrip
        End Get
        Set(value As ToolStrip)
            ' Any assignment also makes the strip the inner control and discards the previous
            ' VB6Buttons collection. Buttons added before a later assignment are no longer
            ' reachable through Buttons.
            m_ToolStrip = value
            InnerControl = value
            m_Buttons = New VB6Buttons(Me)
        End Set
    End Property

#End Region

#Region " Buttons "

    ''' <summary>
    ''' Stays Nothing until a ToolStrip is first assigned, which is why TextAlignment checks Buttons
    ''' for Nothing.
    ''' </summary>
    Private m_Buttons As VB6Buttons

    ''' <exclude />
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Buttons As VB6Buttons
        Get
            Return m_Buttons
        End Get
    End Property

#End Region

#Region " ImageList "

    Private m_ImageList As VB6ImageList

    ''' <exclude />
    <Browsable(False)>
    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property ImageList As VB6ImageList
        Get
            Return m_ImageList
        End Get
        Set(value As VB6ImageList)
            ' The value is always stored, but it reaches the ToolStrip only after initialization
            ' and only once a ToolStrip exists. Nothing clears the strip's list; otherwise it gets
            ' the WinForms ImageList wrapped by the VB6ImageList.
            m_ImageList = value
            If ObjectIsInitializing() Then Exit Property
            If ToolStrip Is Nothing Then Exit Property
            If value Is Nothing Then
                ToolStrip.ImageList = Nothing
            Else
                ToolStrip.ImageList = value.ImageList
            End If
        End Set
    End Property

    ''' <exclude />
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DisabledImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_DisabledImageList)>
    Public Property DisabledImageList As VB6ImageList
        Get
            ' Returns the normal ImageList, so disabled images look the same as enabled ones.
            Return ImageList
        End Get
        Set
            VB6Errors.UnsupportedMember(Me, "The DisabledImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception.")
        End Set
    End Property

    ''' <exclude />
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The HotImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_HotImageList)>
    Public Property HotImageList As VB6ImageList
        Get
            ' Returns the normal ImageList, so hot-tracked images look the same as normal ones.
            Return ImageList
        End Get
        Set
            VB6Errors.UnsupportedMember(Me, "The HotImageList property isn't supported. It always return the value of the ImageList property. Assignments throw an exception.")
        End Set
    End Property

#End Region

#Region " ButtonHeight "

    Private m_ButtonHeight As Single

    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(0F)>
    Public Property ButtonHeight As Single
        Get
            Return m_ButtonHeight
        End Get
        Set(value As Single)
            ' Accepted only while initializing; later assignments are silently ignored. Nothing in
            ' this class applies the value to the ToolStrip.
            If ObjectIsInitializing() Then
                m_ButtonHeight = value
            End If
        End Set
    End Property

#End Region

#Region " ButtonWidth "

    Private m_ButtonWidth As Single

    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(0F)>
    Public Property ButtonWidth As Single
        Get
            Return m_ButtonWidth
        End Get
        Set(value As Single)
            ' Same rule as ButtonHeight: set once during initialization, then read-only in
            ' practice.
            If ObjectIsInitializing() Then
                m_ButtonWidth = value
            End If
        End Set
    End Property

#End Region

#Region " Align "

    ''' <exclude />
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Align As VBRUN.AlignConstants
        Get
            ' Maps the strip's Dock to VB6 alignment. Fill falls through to Case Else and reads
            ' back as vbAlignNone. Reading this property needs a ToolStrip.
            Select Case ToolStrip.Dock
                Case DockStyle.Left
                    Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return VBRUN.AlignConstants.vbAlignRight
                Case DockStyle.Top
                    Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return VBRUN.AlignConstants.vbAlignBottom
                Case Else
                    Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set
            ' Each of the five VB6 constants maps to one DockStyle; any other value is passed to
            ' VB6Errors.InvalidPropertyValue and leaves Dock unchanged.
            Select Case Value
                Case VBRUN.AlignConstants.vbAlignNone
                    ToolStrip.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignLeft
                    ToolStrip.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    ToolStrip.Dock = DockStyle.Right
                Case VBRUN.AlignConstants.vbAlignTop
                    ToolStrip.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    ToolStrip.Dock = DockStyle.Bottom
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

#End Region

#Region " AllowCustomize "

    ''' <exclude />
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property AllowCustomize As Boolean
        Get
            ' Customizing is reduced to letting the user drag items into a new order on the strip.
            Return ToolStrip.AllowItemReorder
        End Get
        Set
            ToolStrip.AllowItemReorder = Value
        End Set
    End Property

#End Region

#Region " Wrappable "

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Wrappable As Boolean
        Get
            ' Maps to CanOverflow: items that don't fit go into the overflow menu instead of
            ' wrapping onto extra rows.
            Return ToolStrip.CanOverflow
        End Get
        Set
            ToolStrip.CanOverflow = Value
        End Set
    End Property

#End Region

#Region " ShowTips "

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ShowTips As Boolean
        Get
            Return ToolStrip.ShowItemToolTips
        End Get
        Set
            ToolStrip.ShowItemToolTips = Value
        End Set
    End Property

#End Region

#Region " TextAlignment "

    ''' <summary>
    ''' Starts as tbrTextAlignBottom, the value the DefaultValue attribute gives as "0".
    ''' </summary>
    Private m_TextAlignment As ToolbarTextAlignConstants = ToolbarTextAlignConstants.tbrTextAlignBottom

    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(ToolbarTextAlignConstants), "0")>
    Public Property TextAlignment As ToolbarTextAlignConstants
        Get
            Return m_TextAlignment
        End Get
        Set(value As ToolbarTextAlignConstants)
            ' Stored at once but applied to the buttons only after initialization, and only when a
            ' Buttons collection exists.
            m_TextAlignment = value
            If ObjectIsInitializing() Then Exit Property
            If Buttons Is Nothing Then Exit Property
            For Each button As VB6Button In Buttons
                ' Bottom places the text centred under the image; Right places it after the image,
                ' vertically centred. Any other value leaves every button unchanged.
                If value = ToolbarTextAlignConstants.tbrTextAlignBottom Then
                    button.Object.TextAlign = Drawing.ContentAlignment.BottomCenter
                    button.Object.TextImageRelation = TextImageRelation.ImageAboveText
                ElseIf value = ToolbarTextAlignConstants.tbrTextAlignRight Then
                    button.Object.TextAlign = Drawing.ContentAlignment.MiddleRight
                    button.Object.TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            Next
        End Set
    End Property

#End Region

#Region " BorderStyle "

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <Obsolete("The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_BorderStyle)>
    Public Property BorderStyle As Integer
        Get
            Return 0
        End Get
        Set
            ' Assigning 0 is accepted silently; only a non-zero value goes to
            ' VB6Errors.UnsupportedMember.
            If Value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. It always returns 0=None, assignments to it throw an exception.")
            End If
        End Set
    End Property

#End Region

#Region " Controls (ToolBar)"

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <Obsolete("The Controls property isn't supported. It always returns an empty collection.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Controls)>
    Public Shadows ReadOnly Property Controls As Control.ControlCollection
        Get
            ' Each read returns a new collection owned by this control, so it starts empty and
            ' shows none of the control's real children.
            Return New Control.ControlCollection(Me)
        End Get
    End Property

#End Region

#Region " Style "

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <Obsolete("The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Style)>
    Public Property Style As Integer
        Get
            Return ToolbarStyleConstants.tbrStandard
        End Get
        Set
            ' Same pattern as BorderStyle: 0 (tbrStandard) is accepted, and any other value goes
            ' to UnsupportedMember.
            If Value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "The Style property isn't supported. It always returns 0=tbrStandard, assignments to it throw an exception.")
            End If
        End Set
    End Property

#End Region

#Region " ButtonClick "

    Public Event ButtonClick As VB6ButtonEventHandler

    Private Sub Button_Click(sender As Object, e As EventArgs)
        ' The sender is the ToolStripItem whose Click was hooked in RegisterItemEvents;
        ' FindVB6Item maps it back to its VB6Button.
        Dim vb6Button As VB6Button = Buttons.FindVB6Item(DirectCast(sender, ToolStripItem))
        ' CheckOnClick has already toggled a check button, so only a group button is set here.
        If vb6Button.Style = ButtonStyleConstants.tbrButtonGroup Then
            ' A group button is a CheckOnClick item, and the click sets it to pressed.
            vb6Button.Value = ValueConstants.tbrPressed
        End If
        If vb6Button IsNot Nothing Then
            ' The event is raised by name through the dispatcher, with the VB6Button as its
            ' argument.
            VB6ButtonEventDispatcher.Raise(Me, "ButtonClick", vb6Button)
        End If
    End Sub

#End Region

#Region " ButtonDropDown "

    Public Event ButtonDropDown As VB6ButtonEventHandler

    Private Sub Button_DropDown(sender As Object, e As EventArgs)
        ' Same lookup as Button_Click, without changing the button's state.
        Dim vb6Button As VB6Button = Buttons.FindVB6Item(DirectCast(sender, ToolStripItem))
        If vb6Button IsNot Nothing Then
            VB6ButtonEventDispatcher.Raise(Me, "ButtonDropDown", vb6Button)
        End If
    End Sub

#End Region

#Region " ButtonMenuClick "

    Public Event ButtonMenuClick As VB6ButtonMenuEventHandler

    Private Sub ButtonMenu_Click(sender As Object, e As EventArgs)
        Dim dropDownMenu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' The menu item's OwnerItem is the drop-down button hosting it. The VB6Button is looked up
        ' from that button, and the menu from that button's ButtonMenus.
        Dim button As ToolStripItem = dropDownMenu.OwnerItem
        Dim vb6Button As VB6Button = Buttons.FindVB6Item(button)
        If vb6Button IsNot Nothing Then
            Dim vb6ButtonMenu As VB6ButtonMenu = vb6Button.ButtonMenus.FindVB6Item(dropDownMenu)
            VB6ButtonMenuEventDispatcher.Raise(Me, "ButtonMenuClick", vb6ButtonMenu)
        End If
    End Sub

#End Region

#Region " RegisterItemEvents "

    ''' <summary>
    ''' Attaches or detaches Button_Click on the item's Click. Registering the same item twice
    ''' attaches the handler twice and raises ButtonClick twice per click, so calls must be paired.
    ''' </summary>
    Friend Sub RegisterItemEvents(vb6item As VB6Button, register As Boolean)
        Dim item As ToolStripItem = vb6item.Object
        If register Then
            AddHandler item.Click, AddressOf Button_Click
        Else
            RemoveHandler item.Click, AddressOf Button_Click
        End If
    End Sub

    ''' <summary>
    ''' The menu counterpart: it hooks the ToolStripMenuItem's Click to ButtonMenu_Click under the
    ''' same pairing rule.
    ''' </summary>
    Friend Sub RegisterItemEvents(vb6item As VB6ButtonMenu, register As Boolean)
        Dim dropDownMenu As ToolStripMenuItem = vb6item.Object
        If register Then
            AddHandler dropDownMenu.Click, AddressOf ButtonMenu_Click
        Else
            RemoveHandler dropDownMenu.Click, AddressOf ButtonMenu_Click
        End If
    End Sub

#End Region

#Region " Change "

    <Obsolete("The Change event isn't supported, because toolbars can't be customized.")>
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Change)>
    Public Event Change As VB6EventHandler

#End Region

#Region " CreateToolStripItem "

    ''' <summary>
    ''' Maps a VB6 button style to a ToolStrip item type. Check and group buttons are both
    ''' CheckOnClick ToolStripButtons; the group behaviour comes from Button_Click. A placeholder is
    ''' an empty, unsized label that only holds space.
    ''' </summary>
    Friend Function CreateToolStripItem(style As ButtonStyleConstants) As ToolStripItem
        Dim item As ToolStripItem = Nothing
        Select Case style
            Case ButtonStyleConstants.tbrDefault
                item = New ToolStripButton
            Case ButtonStyleConstants.tbrCheck
                item = New ToolStripButton
                DirectCast(item, ToolStripButton).CheckOnClick = True
            Case ButtonStyleConstants.tbrButtonGroup
                item = New ToolStripButton
                DirectCast(item, ToolStripButton).CheckOnClick = True
            Case ButtonStyleConstants.tbrDropdown
                item = New ToolStripDropDownButton
            Case ButtonStyleConstants.tbrPlaceholder
                item = New ToolStripLabel
                item.AutoSize = False
                item.Text = ""
            Case ButtonStyleConstants.tbrSeparator
                item = New ToolStripSeparator
        End Select
        ' Every item gets AutoSize off, so its size comes from explicit assignments such as the
        ' one in CopyFrom.
        item.AutoSize = False
        Return item
    End Function

#End Region

#Region " Customize "

    ''' <exclude />
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_Customize)>
    <Obsolete("The Customize method isn't supported. Invoking it throws an exception.")>
    Public Sub Customize()
        ' Passes a message and Nothing to VB6Errors.UnsupportedMember instead of Me, unlike the
        ' property setters.
        VB6Errors.UnsupportedMember("The Customize method isn't supported. Invoking it throws an exception.", Nothing)
    End Sub

#End Region

#Region " RestoreToolbar "

    ''' <exclude />
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_SaveToolbar)>
    <Obsolete("The RestoreToolbar method isn't supported. Invoking it throws an exception.")>
    Public Sub RestoreToolbar(key As String, subkey As String, value As String)
        ' Same handling as Customize; the arguments are not used.
        VB6Errors.UnsupportedMember("The RestoreToolbar method isn't supported. Invoking it throws an exception.", Nothing)
    End Sub

#End Region

#Region " SaveToolbar "

    ''' <exclude />
    <VB6Annotation(WarningID:=VB6WarningID.ToolBar_RestoreToolbar)>
    <Obsolete("The SaveToolbar method isn't supported. Invoking it throws an exception.")>
    Public Sub SaveToolbar(key As String, subkey As String, value As String)
        ' Same handling as Customize; the arguments are not used.
        VB6Errors.UnsupportedMember("The SaveToolbar method isn't supported. Invoking it throws an exception.", Nothing)
    End Sub

#End Region

#Region " Appearance "

    ''' <exclude />
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    Public Shadows Property Appearance As MSComctlLib.AppearanceConstants
        Get
            ' Always reports cc3D.
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set
            ' Assigning cc3D is accepted silently; any other value goes to UnsupportedMember.
            If Value <> MSComctlLib.AppearanceConstants.cc3D Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
            End If
        End Set
    End Property

#End Region

#Region " DataBindings "

    ''' <exclude />
    <Browsable(False)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    Public Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            ' Shadows the base DataBindings and returns Nothing, so callers must check for Nothing
            ' before using it.
            Return Nothing
        End Get
    End Property

#End Region

#Region " HelpFile "

    Private m_HelpFile As String = ""

    <Category("Help")>
    <Localizable(True)>
    <DefaultValue("")>
    Public Property HelpFile As String
        Get
            Return m_HelpFile
        End Get
        Set(value As String)
            m_HelpFile = value
        End Set
    End Property

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' A null or empty HelpFile falls back to the application's help file. The base handler
        ' runs only when VB6Utils.ShowHelp returns False.
        Dim helpFileFullPath As String = Functions.IIF(Of String)(String.IsNullOrEmpty(HelpFile), VB6Methods.App6.HelpFile, HelpFile)
        If Not VB6Utils.ShowHelp(Me, helpFileFullPath, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region " OLEStartDrag "

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

#End Region

#Region " OLECompleteDrag "

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

#End Region

#Region " OLEDragOver "

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

#End Region

#Region " OLEGiveFeedback "

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

#End Region

#Region " OLEDragDrop "

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

#End Region

#Region " OLESetData "

    Public Event OLESetData As VB6OLESetDataEventHandler

#End Region

#Region " OLEDropMode "

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <Category("Behavior")>
    <Localizable(True)>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns AllowDrop on, so drop events can reach the
            ' handlers below.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    ''' <summary>
    ''' Handles InnerControl, so the drag handlers follow whatever control the ToolStrip setter last
    ''' made the inner control.
    ''' </summary>
    Protected Overridable Sub Control_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragEnter
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overridable Sub Control_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overridable Sub Control_DragLeave(ByVal sender As Object, ByVal e As EventArgs) Handles InnerControl.DragLeave
        ' DragLeave supplies no DragEventArgs, so one is built with no data, key state 0, position
        ' (0,0) and All effects, giving the dispatcher the same shape of argument as the other
        ' drag events.
        Dim args As DragEventArgs = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overridable Sub Control_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles InnerControl.DragDrop
        ' A drop goes to the separate drag-drop dispatcher instead of the drag-over one.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

End Class
