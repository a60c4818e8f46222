' Wraps a Windows Forms StatusStrip so it behaves like a VB6 status bar, with each panel being a
' VB6Panel over a ToolStripStatusLabel held in a VB6Panels collection. Setting StatusStrip
' rebuilds Panels, so a strip must be in place before Panels or Style are used; EndInit and
' CopyFrom both ensure this. Style switches between the panel layout and one spring-sized
' simple-text label by saving and restoring panel state. A one-second timer, kept only while some
' panel is not plain text, refreshes key-state, time and date panels. Panel clicks and
' inner-control drag events are forwarded as VB6-style events.
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' This class implements a .NET wrapper of VB6 MSComctlLib StatusBar control
''' </summary>
<VB6Object("MSComctlLib.StatusBar", AlternateName:="MSComctlLib.SBarCtrl.2",
           IgnoreMembers:="(?!(HelpContextID|MousePointer|MouseIcon|PanelKeys|PanelStyles|SimpleText|Style|OLEDropMode|WhatsThisHelpID)).+")>
<System.ComponentModel.DefaultEvent("PanelClick")>
Public Class VB6StatusBar
    Inherits VB6ControlWrapper
    Implements IVB6CopyProperties

    ''' <summary>
    ''' Returns and sets the wrapped control.
    ''' </summary>
    ''' <remarks>This property can be used dynamically to modify attributes and invoke methods
    ''' supported by the language but not exposed by the VB6 wrapper object.</remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property StatusStrip As StatusStrip
        Get
            Return DirectCast(MyBase.InnerControl, StatusStrip)
        End Get
        Set(ByVal value As StatusStrip)
            ' Setting the strip also builds a new VB6Panels over the new strip's Items, so
            ' VB6Panel objects from an earlier strip no longer belong to this control.
            MyBase.InnerControl = value
            m_StatusStrip = value
            m_Panels = New VB6Panels(Me)
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
     System.ComponentModel.Browsable(False)>
    Public Property Align As VBRUN.AlignConstants
        Get
            ' DockStyle.Fill reads back as vbAlignNone, the same as None, so Fill cannot be set
            ' back through this property.
            Select Case StatusStrip.Dock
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
        Set(ByVal value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone
                    StatusStrip.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignLeft
                    StatusStrip.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    StatusStrip.Dock = DockStyle.Right
                Case VBRUN.AlignConstants.vbAlignTop
                    StatusStrip.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    StatusStrip.Dock = DockStyle.Bottom
                Case Else
                    ' A value outside the five AlignConstants is reported through
                    ' VB6Errors.InvalidPropertyValue, and Dock is not assigned.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
     System.ComponentModel.Browsable(False)>
    Public Property ShowTips As Boolean
        Get
            Return StatusStrip.ShowItemToolTips
        End Get
        Set(ByVal value As Boolean)
            StatusStrip.ShowItemToolTips = value
        End Set
    End Property

    Public Overrides Sub EndInit()
        ' Runs only while initialization is in progress; calls made afterwards return at once.
        If Not ObjectIsInitializing() Then Exit Sub

        ' A strip not supplied by the designer is created here and named from Name and Index, so
        ' Name StatusBar1 with Index 3 gives StatusBar1_003_Control. It is added to Parent, which
        ' must be a Control.
        If StatusStrip Is Nothing Then
            StatusStrip = New StatusStrip
            StatusStrip.Name = $"{Name}_{Index:000}_Control"
            StatusStrip.ShowItemToolTips = True
            DirectCast(Parent, Control).Controls.Add(StatusStrip)
        End If

        ' Labels already on the strip are adopted only when no panels exist yet. Every item must
        ' be a ToolStripStatusLabel, or the loop's cast fails.
        If Panels.Count = 0 Then
            For Each panel As ToolStripStatusLabel In StatusStrip.Items
                Dim item As VB6Panel = Panels.Add(panel)
            Next
        End If
        MyBase.EndInit()
        ' The Style setter skips its layout work while ObjectIsInitializing() is true, so
        ' reassigning the stored value after MyBase.EndInit applies it to the strip.
        Style = Style
        StatusStrip.BackColor = SystemColors.Control
    End Sub

    Private Sub IVB6CopyProperties_CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim ctl As VB6StatusBar = DirectCast(control, VB6StatusBar)
        If ctl Is Nothing Then Exit Sub

        ' A new strip, sized like the source's, is placed in the source control's parent.
        ' MyBase.EndInit is called directly, so the strip creation and label adoption in this
        ' class's EndInit do not run.
        StatusStrip = New StatusStrip
        StatusStrip.Size = ctl.StatusStrip.Size
        DirectCast(ctl, System.Windows.Forms.Control).Parent.Controls.Add(StatusStrip)
        MyBase.EndInit()
        ' Width and Height are excluded because the strip size was already copied above.
        VB6Utils.CopyProperties(ctl, Me, "Width", "Height")


        ' Each source panel is recreated through Add, so it gets a new label with handlers
        ' attached. Key, Text and Style pass through Add and are therefore excluded from the
        ' generic copy, while Picture is assigned on its own.
        For Each source As VB6Panel In ctl.Panels
            Dim dest As VB6Panel = Panels.Add(key:=source.Key, text:=source.Text, style:=source.Style)
            VB6Utils.CopyProperties(source, dest, "Key", "Text", "Style")
            dest.Picture = source.Picture
        Next
    End Sub

    ''' <summary>
    ''' Keeps a one-second refresh timer only while a panel needs it; in design mode nothing is
    ''' created or removed.
    ''' </summary>
    Friend Sub CheckTimer()
        If VB6Utils.IsDesignMode Then Exit Sub

        Dim needTimer As Boolean
        ' Once needTimer becomes True it stays True, so the result is True exactly when at least
        ' one panel is not sbrText. With no panels it stays False; Text, Text, Caps gives True.
        For Each item As VB6Panel In Panels
            If Not needTimer AndAlso item.Style = MSComctlLib.PanelStyleConstants.sbrText Then
                needTimer = False
            Else
                needTimer = True
            End If
        Next
        If Not needTimer Then
            ' The old timer is stopped and disposed before the reference is dropped.
            If InnerTimer IsNot Nothing Then
                InnerTimer.Enabled = False
                InnerTimer.Dispose()
            End If
            InnerTimer = Nothing
        ElseIf InnerTimer Is Nothing Then
            InnerTimer = New Timer
            InnerTimer.Interval = 1000
            InnerTimer.Enabled = True
        End If
    End Sub

    Private WithEvents InnerTimer As Timer
    Private Sub InnerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles InnerTimer.Tick
        UpdatePanels()
    End Sub

    ''' <summary>
    ''' Refreshes key-state panels by colour and time/date panels by text; called on every timer
    ''' tick.
    ''' </summary>
    Friend Sub UpdatePanels()
        For Each item As VB6Panel In Panels
            ' A panel counts as enabled when its label's ForeColor is WindowText. sbrText, sbrTime
            ' and sbrDate leave enabled equal to current, so this method never recolours them.
            Dim enabled As Boolean = item.Object.ForeColor = SystemColors.WindowText
            Dim current As Boolean = enabled
            Select Case item.Style
                Case MSComctlLib.PanelStyleConstants.sbrText
                Case MSComctlLib.PanelStyleConstants.sbrCaps
                    enabled = My.Computer.Keyboard.CapsLock
                Case MSComctlLib.PanelStyleConstants.sbrNum
                    enabled = My.Computer.Keyboard.NumLock
                Case MSComctlLib.PanelStyleConstants.sbrIns
                    enabled = APIWrappers.GetInsKeyState()
                Case MSComctlLib.PanelStyleConstants.sbrScrl
                    enabled = My.Computer.Keyboard.ScrollLock
                Case MSComctlLib.PanelStyleConstants.sbrTime
                    Dim value As String = Now.ToShortTimeString
                    ' Text is assigned only when the formatted value differs, so once-a-second
                    ' ticks do not rewrite an unchanged string.
                    If item.Text <> value Then item.Text = value
                Case MSComctlLib.PanelStyleConstants.sbrDate
                    Dim value As String = Today.ToShortDateString
                    If item.Text <> value Then item.Text = value
            End Select
            ' Colour is written only on a change. For example, a Caps panel drawn in GrayText with
            ' CapsLock now on gives enabled True and current False, so it turns WindowText.
            If enabled <> current Then
                If enabled Then
                    item.Object.ForeColor = SystemColors.WindowText
                Else
                    item.Object.ForeColor = SystemColors.GrayText
                End If
            End If
        Next
    End Sub

    Private WithEvents m_StatusStrip As StatusStrip = Nothing
    Private m_Panels As VB6Panels

    ''' <summary>
    ''' TextPanel is the single label shown in sbrSimple style and is not part of Panels. SimpleText
    ''' reads and writes it whatever the Style, so text set in Normal style shows once Simple is
    ''' chosen.
    ''' </summary>
    Private TextPanel As New ToolStripStatusLabel
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden),
     System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Panels As VB6Panels
        Get
            Return m_Panels
        End Get
    End Property

    <System.ComponentModel.DefaultValue(""),
     System.ComponentModel.Localizable(True),
     System.ComponentModel.Category("Appearance")>
    Public Property SimpleText As String
        Get
            Return TextPanel.Text
        End Get
        Set(ByVal value As String)
            TextPanel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' panelVisible is Nothing in the normal layout and holds each strip position's saved
    ''' visibility while the simple layout is applied (index 0 is never used). Because it doubles as
    ''' a flag, each Style branch does its work only once per switch. savePanelWidth keeps the first
    ''' item's width.
    ''' </summary>
    Private panelVisible() As Boolean
    Private savePanelWidth As Integer

    Private m_Style As MSComctlLib.SbarStyleConstants = MSComctlLib.SbarStyleConstants.sbrNormal
    <System.ComponentModel.DefaultValue(GetType(MSComctlLib.SbarStyleConstants), "0"),
     System.ComponentModel.Category("Appearance")>
    Public Property Style As MSComctlLib.SbarStyleConstants
        Get
            Return m_Style
        End Get
        Set(ByVal value As MSComctlLib.SbarStyleConstants)
            ' The value is stored even while initializing, so EndInit can apply it later.
            m_Style = value
            If ObjectIsInitializing() Then Exit Property

            Select Case value
                Case MSComctlLib.SbarStyleConstants.sbrSimple
                    If panelVisible Is Nothing Then
                        Dim count As Integer = StatusStrip.Items.Count
                        ' With no items this creates an empty array, which still marks the simple
                        ' layout as applied.
                        ReDim panelVisible(StatusStrip.Items.Count - 1)
                        If count > 0 Then
                            ' Items after the first are hidden, while the first stays visible but
                            ' is squeezed to width 1. For example, three panels give panelVisible
                            ' {False, v1, v2} with items 1 and 2 hidden and item 0 at width 1,
                            ' then TextPanel becomes item 3.
                            For i As Integer = 1 To StatusStrip.Items.Count - 1
                                Dim item As ToolStripItem = StatusStrip.Items(i)
                                panelVisible(i) = item.Visible
                                item.Visible = False
                            Next
                            savePanelWidth = StatusStrip.Items(0).Width
                            StatusStrip.Items(0).Width = 1
                        End If
                        ' Spring with AutoSize off lets TextPanel fill the strip's remaining
                        ' width.
                        TextPanel.AutoSize = False
                        TextPanel.Spring = True
                        TextPanel.DoubleClickEnabled = True
                        TextPanel.TextAlign = ContentAlignment.MiddleLeft
                        TextPanel.AutoToolTip = False

                        ' TextPanel is appended last. The sbrNormal branch removes it by
                        ' reference.
                        StatusStrip.Items.Add(TextPanel)
                    End If
                Case MSComctlLib.SbarStyleConstants.sbrNormal
                    If panelVisible IsNot Nothing Then
                        ' TextPanel is taken out before the saved widths and visibilities are
                        ' put back by position.
                        StatusStrip.Items.Remove(TextPanel)
                        ' Continuing the example, count is 3 after the removal, so items 1 and 2
                        ' are restored. Math.Min keeps the loop inside panelVisible when the item
                        ' count changed while in simple style.
                        Dim count As Integer = StatusStrip.Items.Count
                        If count > 0 Then
                            StatusStrip.Items(0).Width = savePanelWidth
                            For i As Integer = 1 To Math.Min(count, panelVisible.Length) - 1
                                Dim item As ToolStripItem = StatusStrip.Items(i)
                                item.Visible = panelVisible(i)
                            Next
                        End If
                        ' Clearing the array lets a later switch to Simple save the layout afresh.
                        panelVisible = Nothing
                    End If
            End Select
        End Set
    End Property

    Public Event PanelClick As VB6PanelEventHandler

    Private Sub Panel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender label is mapped back to its VB6Panel, and a label with no VB6Panel raises
        ' nothing. The event is raised by name through VB6PanelEventDispatcher.
        Dim item As VB6Panel = Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
        If item IsNot Nothing Then VB6PanelEventDispatcher.Raise(Me, "PanelClick", item)
    End Sub

    Public Event PanelDblClick As VB6PanelEventHandler

    Private Sub Panel_DblClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As VB6Panel = Panels.FindVB6Item(DirectCast(sender, ToolStripStatusLabel))
        If item IsNot Nothing Then VB6PanelEventDispatcher.Raise(Me, "PanelDblClick", item)
    End Sub

    ''' <summary>
    ''' Called by VB6Panels when panels are added, removed or cleared. Removal uses the same
    ''' AddressOf targets, so it detaches what registration attached.
    ''' </summary>
    Friend Sub RegisterItemEvents(ByVal item As VB6Panel, ByVal register As Boolean)
        If register Then
            AddHandler item.Object.Click, AddressOf Panel_Click
            AddHandler item.Object.DoubleClick, AddressOf Panel_DblClick
        Else
            RemoveHandler item.Object.Click, AddressOf Panel_Click
            RemoveHandler item.Object.DoubleClick, AddressOf Panel_DblClick
        End If
    End Sub


    Protected Overrides Sub OnHelpRequested(hlpevent As HelpEventArgs)
        Dim form As VB6Form = VB6Utils.GetFormContainer(Me)
        ' Help goes through the containing form's What's This settings, using the application help
        ' file and this control's IDs; otherwise the base handling runs.
        If form IsNot Nothing AndAlso form.WhatsThisHelp Then
            APIWrappers.ShowHelp(Me.Handle, VB6Methods.App6.HelpFile, Me.HelpContextID, Me.WhatsThisHelpID, form.WhatsThisHelp)
        Else
            MyBase.OnHelpRequested(hlpevent)
        End If
    End Sub


    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Dim m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <System.ComponentModel.Localizable(True),
     System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0"),
     System.ComponentModel.Category("Behavior")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, and the mode itself is kept
            ' only in m_OLEDropMode.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub


    ''' <summary>
    ''' Inner-control drag events are forwarded with the matching VB6 state constant.
    ''' </summary>
    Protected Overridable Sub Control_DragEnter(sender As Object, e As DragEventArgs) Handles InnerControl.DragEnter
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overridable Sub Control_DragOver(sender As Object, e As DragEventArgs) Handles InnerControl.DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overridable Sub Control_DragLeave(sender As Object, e As EventArgs) Handles InnerControl.DragLeave
        ' DragLeave supplies no drag data, so a DragEventArgs with no data, zero key state and
        ' position, and All effects is built for the shared dispatcher.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overridable Sub Control_DragDrop(sender As Object, e As DragEventArgs) Handles InnerControl.DragDrop
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
End Class

''' <summary>
''' Holds the VB6Panel wrappers of a status bar and keeps them in step with the strip's labels and
''' the control's click handlers.
''' </summary>
<VB6Object("MSComctlLib.Panels",
            DefaultMember:="Item")>
Public Class VB6Panels
    Inherits VB6ControlItemCollectionBase(Of VB6StatusBar, VB6Panel, ToolStripItemCollection, ToolStripStatusLabel)

    Friend Sub New(ByVal control As VB6StatusBar)
        ' The collection works over the strip's Items, so it can only be built after StatusStrip
        ' is set.
        MyBase.New(control, control.StatusStrip.Items, 1)
    End Sub


    Public Overloads Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing,
                                                                        Optional ByVal style As MSComctlLib.PanelStyleConstants = MSComctlLib.PanelStyleConstants.sbrText,
                                                                        Optional ByVal picture As Image = Nothing) As VB6Panel
        ' OnAddItem runs before any label is created, receiving the requested index and key.
        OnAddItem(index, key)

        Dim label As New ToolStripStatusLabel With {.DoubleClickEnabled = True}
        ' An index of -1 appends. Otherwise the panel index is shifted by BaseIndex, so with
        ' BaseIndex 1 an index of 1 inserts at position 0.
        If index = -1 Then
            Collection.Add(label)
        Else
            Collection.Insert(index - BaseIndex, label)
        End If

        Dim item As New VB6Panel(label, Me)
        If text IsNot Nothing Then item.Text = text
        If key IsNot Nothing Then item.Key = key
        If picture IsNot Nothing Then item.Picture = picture
        item.Style = style
        ' Every panel created here starts with an inset bevel and the given style, sbrText by
        ' default.
        item.Bevel = MSComctlLib.PanelBevelConstants.sbrInset

        ' Handlers are attached before the panel is recorded in ItemList and in ItemTable, which
        ' is keyed by label.
        ParentControl.RegisterItemEvents(item, True)
        ItemList.Add(item)
        ItemTable.Add(label, item)
        Return item
    End Function

    ''' <summary>
    ''' Wraps a label already on the strip without inserting it or setting Style or Bevel; EndInit
    ''' uses this to adopt existing labels.
    ''' </summary>
    Friend Overloads Function Add(ByVal panel As ToolStripStatusLabel) As VB6Panel
        Dim item As New VB6Panel(panel, Me)
        ItemList.Add(item)
        ItemTable.Add(panel, item)
        ParentControl.RegisterItemEvents(item, True)
        Return item
    End Function


    Public Overrides Sub Clear()
        ' Handlers are detached from every panel before the base class empties the collection.
        For Each item As VB6Panel In ItemList
            ParentControl.RegisterItemEvents(item, False)
        Next
        MyBase.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        ' The panel is looked up by index or key before removal so its handlers can be detached
        ' first.
        Dim item As VB6Panel = FindItem(indexOrKey, False)
        ParentControl.RegisterItemEvents(item, False)
        MyBase.Remove(indexOrKey)
    End Sub

End Class
