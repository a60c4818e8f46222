' Presents a WinForms TabControl through the VB6 TabStrip object model. Most properties translate
' between MSComctlLib constants or VB6 coordinates and the matching base members, converting
' through the VB6Utils pixel helpers. A VB6Tabs collection wraps each TabPage in a VB6Tab, and
' SelectedItem and CopyFrom move between the two levels. Overridden WinForms event handlers call
' the base first, then raise the VB6-named event through a dispatcher. Fixed tab sizes are held in
' fields until the control sits on a form, and EndInit re-applies them. Members the control cannot
' honour return a fixed value and report an error only when given a non-default value.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' This class replaces the TabStrip available as TabStrip.Net native component.
''' </summary>
<VB6Object("MSComctlLib.TabStrip", IgnoreMembers:="Tabs\..+", _
    TranslateProperties:="HotTracking=HotTrack,MultiRow=MultiLine,ShowTips=ShowToolTips")> _
<System.ComponentModel.DefaultEvent("Click")>
Public Class VB6TabStrip
  Inherits TabControl
  Implements IVB6Control
  Implements ISupportInitialize
  Implements IVB6CopyProperties

  ''' <summary>
  ''' The base defaults are changed to match VB6. FillToRight is what the TabWidthStyle getter
  ''' reports as tabJustified.
  ''' </summary>
  Public Sub New()
    ' VB6 default is TabWidthStyle = tabJustified
    SizeMode = TabSizeMode.FillToRight

    ' VB6 defaults to ShowToolTips=True
    ShowToolTips = True
  End Sub

#Region "Shadow Properties"
  ''' <summary>
  ''' This is the VB6 wrapper the caller assigned. The base ImageList only ever receives the
  ''' wrapper's inner ImageList, through the ImageList setter.
  ''' </summary>
  Private m_ImageList As VB6ImageList
  ''' <summary>
  ''' The field initializer runs before the constructor body, so the collection already points at
  ''' this control when the constructor runs. The Tabs property returns this same instance, so the
  ''' collection lives and dies with the control.
  ''' </summary>
  Private m_Tabs As New VB6Tabs(Me)
  ''' <summary>
  ''' This field holds the last assigned TabFixedWidth. The getter returns it only while
  ''' ObjectIsInitializing is True. Once the control is on a form, the getter reads ItemSize
  ''' instead.
  ''' </summary>
  Private m_TabFixedWidth As Short           ' default at RT = 0
  ''' <summary>
  ''' This is the height counterpart of m_TabFixedWidth, used in the same way by TabFixedHeight
  ''' while no form hosts the control.
  ''' </summary>
  Private m_TabFixedHeight As Short          ' default at RT = 0
#End Region

#Region "Behaviour"
#Region "ISupportInitialize Interface"
  ''' <summary>
  ''' Some properties can only be applied when Tabs.Count > 0, i.e. inside
  ''' the EndInit method.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    ' nop
  End Sub

  ''' <summary>
  ''' At run time, EndInit wraps any pages that were added straight to TabPages. It then replays the
  ''' fixed tab sizes so that a value stored earlier can reach ItemSize.
  ''' </summary>
  Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    ' In design mode nothing below runs, so no pages are wrapped and ItemSize is left to the
    ' designer.
    If VB6Utils.IsDesignMode Then Exit Sub

    ' Pages are wrapped only when the collection is still empty. If even one VB6Tab exists, pages
    ' in TabPages that have no wrapper stay unwrapped.
    If Tabs.Count = 0 Then
      ' aggiungere automaticamente in Tabs gli eventuali TabPages presenti
      Dim stdPage As System.Windows.Forms.TabPage
      Dim vb6Tab As VB6Tab
      For Each stdPage In Me.TabPages
        ' Each wrapper is created in TabPages order, so the collection's order follows the page
        ' order at this moment.
        vb6Tab = Tabs.Add(stdPage)
      Next
    End If

    ' questo serve per attivare le proprietà che non possono essere applicate
    ' prima di EndInit quando Tabs.Count = 0
    TabFixedWidth = TabFixedWidth
    ' Each self-assignment runs the getter and then the setter. If the control is already on a
    ' form, the getter returns the width or height converted from ItemSize, and the setter writes
    ' that value back to ItemSize. If the control is not yet on a form, the stored field is read
    ' and stored again, and ItemSize is not touched.
    TabFixedHeight = TabFixedHeight
  End Sub

  ''' <summary>
  ''' Hosting on a form is the only test used, so a control inside a container that is not on a form
  ''' counts as initializing. The same applies after the control is removed from its form.
  ''' TabFixedWidth and TabFixedHeight rely on this test.
  ''' </summary>
  Protected Friend Function ObjectIsInitializing() As Boolean
    ' the control is considered under construction
    ' until it is hosted on a form
    Return Me.FindForm Is Nothing
  End Function
#End Region

#Region "IVB6CopyProperties Interface"
  ''' <summary>
  ''' Copies another VB6TabStrip's settings and tabs onto this one. Tabs already on this control are
  ''' kept, and the copies are appended after them.
  ''' </summary>
  Public Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
    ' CType of Nothing gives Nothing, which the next line turns into a silent no-op.
    Dim other As VB6TabStrip = CType(control, VB6TabStrip)
    If other Is Nothing Then Exit Sub

    ' copy base properties
    VB6Utils.CopyProperties(other, Me)

    ' copy VB6 properties
    Me.ImageList = other.ImageList

    ' create new myTabs items
    Dim newItem As VB6Tab
    ' Tabs are copied in the source collection's order, one new VB6Tab each.
    For Each vb6I As VB6Tab In other.Tabs
      ' Key and Caption are given at creation. That is why they, and the size members handled
      ' below, are left out of the generic copy.
      newItem = Me.Tabs.Add(, vb6I.Key, vb6I.Caption)

      ' Width and Height are skipped here because the page size is copied as a whole through
      ' Object.Size two lines below.
      VB6Utils.CopyProperties(vb6I, newItem, "Key", "Caption", "Width", "Height")

      newItem.Image = vb6I.Image

      ' Object is the underlying TabPage, so this copies the page's pixel size directly without
      ' any unit conversion.
      newItem.Object.Size = vb6I.Object.Size
    Next
  End Sub
#End Region

  ''' <summary>
  ''' The name of the control.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Shadows Property Name() As String Implements IVB6Component.Name
    Get
      ' Shadows the base Name so that the IVB6Component interface sees it. It reads and writes the
      ' same value as the base.
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  ''' <summary>
  ''' the Index is the control order into the container
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Index() As Int16 Implements IVB6Component.Index
    Get
      ' The index is worked out on every read rather than stored, so it follows any change in the
      ' container's control order.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ''' <summary>
  ''' returns or sets the container of the control
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Container() As Object Implements IVB6Control.Container
    Get
      ' The cast to IVB6Control selects the helper overload that takes the VB6 interface.
      Return VB6Utils.GetControlContainer(DirectCast(Me, IVB6Control))
    End Get
    Set(ByVal value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  ''' <summary>
  ''' returns the parent of the control
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      ' The shadowed Parent returns whatever the helper reports, typed as Object instead of
      ' Control.
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.Category("Behavior"), _
   System.ComponentModel.Localizable(True), _
   System.ComponentModel.DefaultValue(GetType(VB6ImageList), Nothing)> _
  Public Shadows Property ImageList() As VB6ImageList
    Get
      ' This returns the wrapper, not the base ImageList, which holds only the wrapper's inner
      ' list.
      Return m_ImageList
    End Get
    Set(ByVal value As VB6ImageList)
      ' The wrapper is stored before the base list is changed, so the getter reflects the new
      ' value even if setting the base list fails.
      m_ImageList = value

      If value IsNot Nothing Then
        ' Tab images are drawn from the base ImageList, so this line is what makes the wrapper's
        ' images visible.
        MyBase.ImageList = value.ImageList
      Else
        ' Assigning Nothing clears both the wrapper field and the base list.
        MyBase.ImageList = Nothing
      End If
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property Tabs() As VB6Tabs
    Get
      ' This is the same collection instance for the whole life of the control. It is hidden from
      ' the designer, so it is filled at run time or by EndInit rather than serialized.
      Return m_Tabs
    End Get
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.Appearance property.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property Style() As MSComctlLib.TabStyleConstants
    Get
      ' Normal, and any other appearance the base may report, falls to tabTabs through Case Else.
      Select Case MyBase.Appearance
        Case TabAppearance.Buttons
          Return MSComctlLib.TabStyleConstants.tabButtons
        Case TabAppearance.FlatButtons
          Return MSComctlLib.TabStyleConstants.tabFlatButtons
        Case Else
          Return MSComctlLib.TabStyleConstants.tabTabs
      End Select
    End Get
    Set(ByVal value As MSComctlLib.TabStyleConstants)
      ' The three MSComctlLib styles map one-to-one onto TabAppearance. Any other value is handed
      ' to InvalidPropertyValue and the appearance is left unchanged.
      Select Case value
        Case MSComctlLib.TabStyleConstants.tabTabs
          MyBase.Appearance = TabAppearance.Normal
        Case MSComctlLib.TabStyleConstants.tabButtons
          MyBase.Appearance = TabAppearance.Buttons
        Case MSComctlLib.TabStyleConstants.tabFlatButtons
          MyBase.Appearance = TabAppearance.FlatButtons
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.HotTrack property.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property HotTracking() As Boolean
    Get
      ' This is a straight pass-through. The VB6Object attribute's TranslateProperties also pairs
      ' HotTracking with HotTrack.
      Return MyBase.HotTrack
    End Get
    Set(ByVal value As Boolean)
      MyBase.HotTrack = value
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.Multiline property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property MultiRow() As Boolean
    Get
      ' Multiline wraps tabs onto extra rows instead of scrolling them. The base property is used
      ' unchanged.
      Return MyBase.Multiline
    End Get
    Set(ByVal value As Boolean)
      MyBase.Multiline = value
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.Alignment property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property Placement() As MSComctlLib.PlacementConstants
    Get
      ' Each of the four TabAlignment values has its own case, so every alignment the base allows
      ' maps to a VB6 placement.
      Select Case MyBase.Alignment
        Case TabAlignment.Top : Return MSComctlLib.PlacementConstants.tabPlacementTop
        Case TabAlignment.Bottom : Return MSComctlLib.PlacementConstants.tabPlacementBottom
        Case TabAlignment.Left : Return MSComctlLib.PlacementConstants.tabPlacementLeft
        Case TabAlignment.Right : Return MSComctlLib.PlacementConstants.tabPlacementRight
      End Select
    End Get
    Set(ByVal value As MSComctlLib.PlacementConstants)
      ' Any placement outside the four known constants is reported through InvalidPropertyValue,
      ' and Alignment keeps its previous value.
      Select Case value
        Case MSComctlLib.PlacementConstants.tabPlacementTop : MyBase.Alignment = TabAlignment.Top
        Case MSComctlLib.PlacementConstants.tabPlacementBottom : MyBase.Alignment = TabAlignment.Bottom
        Case MSComctlLib.PlacementConstants.tabPlacementLeft : MyBase.Alignment = TabAlignment.Left
        Case MSComctlLib.PlacementConstants.tabPlacementRight : MyBase.Alignment = TabAlignment.Right
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.ShowToolTips.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Shadows Property ShowTips() As Boolean
    Get
      ' Shadows ShowToolTips under its VB6 name. The constructor sets it to True, so a new control
      ' reports True here.
      Return MyBase.ShowToolTips
    End Get
    Set(ByVal value As Boolean)
      MyBase.ShowToolTips = value
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' Maps to the TabStrip.Sizemode.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property TabWidthStyle() As MSComctlLib.TabWidthStyleConstants
    Get
      ' Each of the three TabSizeMode values has a case. FillToRight, the constructor's default,
      ' reads back as tabJustified.
      Select Case SizeMode
        Case TabSizeMode.Normal : Return MSComctlLib.TabWidthStyleConstants.tabNonJustified
        Case TabSizeMode.FillToRight : Return MSComctlLib.TabWidthStyleConstants.tabJustified
        Case TabSizeMode.Fixed : Return MSComctlLib.TabWidthStyleConstants.tabFixed
      End Select
    End Get
    Set(ByVal value As MSComctlLib.TabWidthStyleConstants)
      ' tabFixed only switches the base to fixed sizing. The actual size comes from TabFixedWidth
      ' and TabFixedHeight through ItemSize.
      Select Case value
        Case MSComctlLib.TabWidthStyleConstants.tabFixed : MyBase.SizeMode = TabSizeMode.Fixed
        Case MSComctlLib.TabWidthStyleConstants.tabJustified : MyBase.SizeMode = TabSizeMode.FillToRight
        Case MSComctlLib.TabWidthStyleConstants.tabNonJustified : MyBase.SizeMode = TabSizeMode.Normal
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property. This property is read-only.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Shadows Property ClientLeft() As Single
    Get
      ' The result is this control's Left, already in VB6 units through the shadowed Left, plus
      ' the display area's left offset in the same units. It is therefore a position in the
      ' container's coordinates, not in the control's own.
      Return Me.Left + VB6Utils.FromPixelX(Me, DisplayRectangle.Left, True)
    End Get
    Set(ByVal value As Single)
      ' The setter exists only to match the VB6 property shape. Any assignment is reported as
      ' read-only.
      VB6Errors.ReadOnlyProperty("ClientLeft property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property. This property is read-only.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Shadows Property ClientTop() As Single
    Get
      ' The result is Top plus the display area's top offset, converted with the same extra
      ' arguments that the shadowed Top uses.
      Return Me.Top + VB6Utils.FromPixelY(Me, DisplayRectangle.Top, True, False)
    End Get
    Set(ByVal value As Single)
      VB6Errors.ReadOnlyProperty("ClientTop property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property. This property is read-only.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Shadows Property ClientWidth() As Single
    Get
      ' Only the display area's width is converted, and the control's position is not added,
      ' because this is a size.
      Return VB6Utils.FromPixelX(Me, DisplayRectangle.Width, True)
    End Get
    Set(ByVal value As Single)
      VB6Errors.ReadOnlyProperty("ClientWidth property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property. This property is read-only.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Shadows Property ClientHeight() As Single
    Get
      ' This is the height of the display area below or beside the tabs, not the full control
      ' height.
      Return VB6Utils.FromPixelY(Me, DisplayRectangle.Height, True, False)
    End Get
    Set(ByVal value As Single)
      VB6Errors.ReadOnlyProperty("ClientHeight property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property TabFixedWidth() As Short
    Get
      ' While no form hosts the control, the last assigned value is returned unchanged. After
      ' that, the value is derived from the base ItemSize, so it reflects what the base really
      ' uses.
      If ObjectIsInitializing() Then Return m_TabFixedWidth

      ' The converted width is narrowed with CShort. A converted value outside the Short range
      ' makes CShort raise an overflow error.
      Return CShort(VB6Utils.FromPixelX(Me, MyBase.ItemSize.Width, True))
    End Get
    Set(ByVal value As Short)
      ' The field is always updated first, so EndInit can replay the value later even when it
      ' cannot be applied now.
      m_TabFixedWidth = value

      If ObjectIsInitializing() Then Exit Property

      Dim pixValue As Int32 = VB6Utils.ToPixelX(Me, value, True)
      ' Only the width of ItemSize changes, and the current height is kept.
      MyBase.ItemSize = New Size(pixValue, MyBase.ItemSize.Height)
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property TabFixedHeight() As Short
    Get
      ' This mirrors TabFixedWidth: the stored field is returned before hosting, and the converted
      ' ItemSize height is returned after.
      If ObjectIsInitializing() Then Return m_TabFixedHeight

      Return CShort(VB6Utils.FromPixelY(Me, MyBase.ItemSize.Height, True, False))
    End Get
    Set(ByVal value As Short)
      m_TabFixedHeight = value

      If ObjectIsInitializing() Then Exit Property

      Dim pixValue As Int32 = VB6Utils.ToPixelY(Me, value, True, False)
      ' Only the height of ItemSize changes, and the current width is kept.
      MyBase.ItemSize = New Size(MyBase.ItemSize.Width, pixValue)
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property SelectedItem() As VB6Tab
    Get
      ' With no pages, or no selection, the result is Nothing before any lookup is done.
      If MyBase.SelectedTab Is Nothing Then Return Nothing

      ' The base selection is a TabPage, so the collection is searched for the VB6Tab that wraps
      ' that page.
      Return Me.Tabs.FindVB6Item(MyBase.SelectedTab)
    End Get
    Set(ByVal value As VB6Tab)
      If value Is Nothing Then
        ' Setting Nothing passes Nothing straight to the base SelectedTab.
        MyBase.SelectedTab = Nothing
      Else
        ' Selection goes through the wrapped TabPage, so the tab must belong to this control's
        ' pages for the selection to change.
        MyBase.SelectedTab = value.Object
      End If
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <Obsolete("The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.TabStrip_MultiSelect), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property MultiSelect() As Boolean
    Get
      ' A constant value is returned. Assigning False is accepted and ignored, and only True is
      ' reported as unsupported.
      Return False
    End Get
    Set(ByVal value As Boolean)
      If value Then
        VB6Errors.UnsupportedMember("The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception.", Nothing)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <Obsolete("The Separators property isn't supported. It always returns True, assigning True to it throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.TabStrip_Separators), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property Separators() As Boolean
    Get
      ' The getter always returns True. Assigning False passes silently, and assigning True is
      ' reported as unsupported.
      Return True
    End Get
    Set(ByVal value As Boolean)
      If value Then
        VB6Errors.UnsupportedMember("The Separators property isn't supported. It always returns True, assigning True to it throws an exception.", Nothing)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.Browsable(False), _
    Obsolete("The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabMinWidth), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property TabMinWidth() As Single
    Get
      ' Zero is returned always. Assigning zero is a no-op, and any other value is reported.
      Return 0
    End Get
    Set(ByVal value As Single)
      If value <> 0 Then
        VB6Errors.UnsupportedMember("The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception.", Nothing)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Maps the corresponding MSComctlLib.TabStrip property.
  ''' </summary>
  ''' <remarks></remarks>
  <Obsolete("The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception."), _
    VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabStyle), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)>
  Public Property TabStyle() As MSComctlLib.TabSelStyleConstants
    Get
      ' tabTabStandard is returned always. Only other values trigger UnsupportedMember.
      Return MSComctlLib.TabSelStyleConstants.tabTabStandard
    End Get
    Set(ByVal value As MSComctlLib.TabSelStyleConstants)
      If value <> MSComctlLib.TabSelStyleConstants.tabTabStandard Then
        VB6Errors.UnsupportedMember("The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception.", Nothing)
      End If
    End Set
  End Property
#End Region


  ''' <summary>
  ''' Maps to the corresponding MSComctlLib.TabStrip method.
  ''' </summary>
  ''' <remarks></remarks>
  <Obsolete("The DeselectAll method isn't supported. Executing it has no effect whatsoever."), VB6Annotation(WarningID:=VB6WarningID.TabStrip_DeselectAll)>
  Public Sub DeselectAll()
    ' nop
  End Sub


#Region "Events"

  ''' <summary>
  ''' Raised before the selected Tab changes. Maps to the corresponding MSComctlLib.TabStrip event.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event BeforeClick As DorteTia.VB6Library.Events.VB6ByrefShortEventHandler
  ''' <summary>
  ''' Raised after the selected Tab has changed from a previous value
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event Click As DorteTia.VB6Library.Events.VB6EventHandler

  ''' <summary>
  ''' Maps the WinForms deselecting step onto the VB6 BeforeClick event, where a non-zero Cancel
  ''' stops the selection change.
  ''' </summary>
  Protected Overrides Sub OnDeselecting(e As TabControlCancelEventArgs)
    ' The base runs first, so its own Deselecting handlers can already have set e.Cancel before
    ' the VB6 handler sees it.
    MyBase.OnDeselecting(e)

    ' VB6 BeforeClick(Cancel As Integer)
    Dim Cancel As Short = CShort(e.Cancel)

    ' Cancel is passed by reference, so a VB6 handler can change it. CShort(True) is -1, so an
    ' already-cancelled change starts at -1 and a normal one starts at 0. Keep the event name
    ' string in step with the BeforeClick declaration.
    DorteTia.VB6Library.Events.VB6ByrefShortEventDispatcher.Raise(Me, "BeforeClick", Cancel)
    ' This step can only turn cancellation on. For example, if the base set e.Cancel and a handler
    ' then resets Cancel to 0, e.Cancel is left True and the change is still blocked.
    If Cancel <> 0 Then e.Cancel = True
  End Sub

  ''' <summary>
  ''' Click is raised after the selection has really changed, which pairs it with BeforeClick on
  ''' OnDeselecting.
  ''' </summary>
  Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
    MyBase.OnSelectedIndexChanged(e)
    ' In design mode the base still updates the selection, but VB6 Click handlers are not run.
    If VB6Utils.IsDesignMode Then Exit Sub

    ' VB6 Click()
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")
  End Sub
#End Region

  ''' <summary>
  ''' Called for a VB6Tab item of this VB6TabStrip.Tabs collection.
  ''' </summary>
  ''' <param name="vb6Item">the VB6Tab item</param>
  ''' <param name="register">true when registering</param>
  ''' <remarks></remarks>
  Friend Sub RegisterItemEvents(ByVal vb6Item As VB6Tab, ByVal register As Boolean)
    Dim tp As System.Windows.Forms.TabPage = vb6Item.Object

    If register Then
    End If
  End Sub

#Region "Geometry"
  ''' <summary>
  ''' Left, Top, Width and Height shadow the pixel members with Single values in VB6 units. The
  ''' third helper argument is False for positions and True for sizes, the same pairing Move uses.
  ''' </summary>
  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Left() As Single
    Get
      ' The base pixel Left is converted on every read, so no copy of the VB6 value is stored.
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal value As Single)
      ' The VB6 value is converted back to pixels before it is stored, so a read after a write may
      ' not return exactly the number written.
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Top() As Single
    Get
      ' The extra False argument matches the one used for Top in ClientTop and in Move.
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Width() As Single
    Get
      ' Widths pass True as the third argument, unlike Left, so that positions and sizes are
      ' converted differently.
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      ' The converted integer becomes the base pixel width and fires the usual base resize.
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Height() As Single
    Get
      ' The height reading uses the same arguments as ClientHeight and TabFixedHeight.
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      ' The height is converted with the size flag set, as Move uses for its height argument.
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' maps the VB6 Move method
  ''' </summary>
  ''' <param name="Left"></param>
  ''' <param name="Top"></param>
  ''' <param name="Width"></param>
  ''' <param name="Height"></param>
  ''' <remarks></remarks>
  Public Shadows Sub Move(ByVal left As Single, _
      Optional ByVal top As Single = System.Single.MinValue, _
      Optional ByVal width As Single = System.Single.MinValue, _
      Optional ByVal height As Single = Single.MinValue)

    ' initialize defaults
    If top = System.Single.MinValue Then top = Me.Top
    ' Single.MinValue is the sentinel for an omitted argument. For example, Move(120) keeps the
    ' current Top, Width and Height in VB6 units and changes only Left. Passing Single.MinValue
    ' explicitly has the same effect as leaving the argument out.
    If width = System.Single.MinValue Then width = Me.Width
    ' The defaults are read through the shadowed properties, so they are already in VB6 units
    ' before being converted back below.
    If height = System.Single.MinValue Then height = Me.Height

    ' mapping is straightforward
    MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
        VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ' ZOrder method
  Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
    ' 0 brings the control to front, any other value sends it to back
    If position = 0 Then MyBase.BringToFront() Else MyBase.SendToBack()
  End Sub
#End Region

#Region "Apperance"
  ''' <summary>
  ''' This property defines the mouse pointer and is translated to the .Net cursor.
  ''' </summary>
  ''' <remarks></remarks>
  <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0"), _
  System.ComponentModel.Browsable(False)> _
  Public Overloads Property MousePointer() As MSComctlLib.MousePointerConstants
    Get
      ' This returns the stored VB6 constant. The actual Cursor is set by the setter and is not
      ' read back from the base.
      Return m_MousePointer
    End Get
    Set(ByVal value As MSComctlLib.MousePointerConstants)
      ' The helper is called with the new pointer and the current icon before the field changes.
      ' If it raises an error, m_MousePointer keeps its old value.
      VB6Utils.SetMouseCursor(CInt(value), m_MouseIcon, MyBase.Cursor)
      ' The field defaults to ccDefault through its initializer below.
      m_MousePointer = value
    End Set
  End Property
  ''' <summary>
  ''' The initializer gives the getter a defined value before any assignment and matches the
  ''' DefaultValue of 0.
  ''' </summary>
  Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

  ''' <summary>
  ''' The binary-property attribute marks how the icon is persisted. The getter returns the stored
  ''' Bitmap as it was assigned.
  ''' </summary>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1),
  Browsable(False), _
  DefaultValue(GetType(Bitmap), Nothing)> _
  Public Overloads Property MouseIcon() As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      ' The icon is applied together with the current pointer constant, so the cursor is rebuilt
      ' from the pair each time either member changes.
      VB6Utils.SetMouseCursor(CInt(m_MousePointer), value, MyBase.Cursor)
      m_MouseIcon = value
    End Set
  End Property
  ''' <summary>
  ''' This field is shared by both setters: MousePointer reads it and MouseIcon writes it.
  ''' </summary>
  Private m_MouseIcon As Bitmap
#End Region

#Region "Mouse Actions"
  ' DblClick() event
  Public Shadows Event DblClick As DorteTia.VB6Library.Events.VB6EventHandler

  ''' <summary>
  ''' Each mouse override calls the base first, so normal WinForms handlers run before the VB6-style
  ''' event is raised.
  ''' </summary>
  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    ' No button or position data is passed, only the control and the event name.
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  ' MouseDown(Button As Integer, Shift As Integer, X As Single, Y As Single)
  Public Shadows Event MouseDown As DorteTia.VB6Library.Events.VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' The WinForms MouseEventArgs is handed to the helper along with the VB6 event name.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ' MouseUp(Button As Integer, Shift As Integer, X As Single, Y As Single)
  Public Shadows Event MouseUp As DorteTia.VB6Library.Events.VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    ' MouseUp follows the same pattern as MouseDown but uses its own event name string.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub


  ' MouseMove(Button As Integer, Shift As Integer, X As Single, Y As Single)
  Public Shadows Event MouseMove As DorteTia.VB6Library.Events.VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    ' This runs on every mouse move over the control, so any work done in the helper is repeated
    ' often.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub
#End Region

  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property hWnd As Integer
    Get
      ' Reading Handle creates the native window if it does not exist yet, so this getter can
      ' force handle creation.
      Return Me.Handle.ToInt32
    End Get
  End Property
  <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property ToolTipText As String
    Get
      ' The tooltip text is kept by the helper, not in a field of this control.
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(value As String)
      ' Both get and set go through VB6Utils, so the two accessors must stay paired with the same
      ' helper.
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

#Region "Keyboard Events"
  ' KeyDown(Keycode As Integer, Shift As Integer)
  Public Shadows Event KeyDown As DorteTia.VB6Library.Events.VB6KeyEventHandler

  Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Only the key code is passed as an Integer. The Shift argument named in the VB6 signature is
    ' not taken from e here.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", CType(e.KeyCode, Integer))
  End Sub

  ' KeyUp(Keycode As Integer, Shift As Integer)
  Public Shadows Event KeyUp As DorteTia.VB6Library.Events.VB6KeyEventHandler

  Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyUp(e)
    ' KeyUp uses the same conversion as KeyDown, with its own event name.
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", CType(e.KeyCode, Integer))
  End Sub

  ' KeyPress(Keyascii As Integer)
  Public Shadows Event KeyPress As DorteTia.VB6Library.Events.VB6KeyPressEventHandler

  Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    ' The whole KeyPressEventArgs is passed, so the helper receives the character as well as the
    ' Handled flag.
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub
#End Region

  Public Sub SetFocus()
    ' The focus result is discarded, so SetFocus gives no sign of whether the control actually
    ' received focus.
    Me.Focus()
  End Sub

  Public Shadows Event GotFocus As DorteTia.VB6Library.Events.VB6EventHandler

  Protected Overrides Sub OnGotFocus(e As System.EventArgs)
    MyBase.OnGotFocus(e)
    ' GotFocus is raised after the base handling, with no arguments.
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  Public Shadows Event LostFocus As DorteTia.VB6Library.Events.VB6EventHandler

  Protected Overrides Sub OnLostFocus(e As System.EventArgs)
    MyBase.OnLostFocus(e)
    ' LostFocus follows the same order as GotFocus.
    DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

  ''' <summary>
  ''' Raised when the control is being validated
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event Validate As DorteTia.VB6Library.Events.VB6CancelEventHandler

  ''' <summary>
  ''' Maps WinForms validation onto the VB6 Validate event.
  ''' </summary>
  Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
    MyBase.OnValidating(e)

    ' The same CancelEventArgs is passed on, so whatever the helper sets in e.Cancel is what
    ' WinForms uses to keep or release focus.
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#Region "List"
  ''' <summary>
  ''' Obsolete: returns a reference to the control.
  ''' </summary>
  ''' <remarks></remarks>
  <System.ComponentModel.Browsable(False), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.Object), _
  Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
  Public ReadOnly Property [Object]() As Object
    Get
      ' This returns the control itself, not a separate object.
      Return Me
    End Get
  End Property

  <System.ComponentModel.Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DataBindings), _
  Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
  Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
    Get
      ' Data bindings are not exposed. Callers always get Nothing, even though the base still
      ' keeps its own bindings.
      Return Nothing
    End Get
  End Property

#End Region

#Region "What's this help"
  ''' <summary>
  '''  Gets or sets a tokenized constant used to retrieve pop-up help.
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Category("Help"), Localizable(True), DefaultValue(0)>
  Public Overloads Property HelpContextID() As Integer
    Get
      ' The value is only stored here. ShowWhatsThis and OnHelpRequested pass it to the help
      ' helpers.
      Return m_HelpContextID
    End Get
    Set(ByVal value As Integer)
      m_HelpContextID = value
    End Set
  End Property
  Private m_HelpContextID As Integer

  ''' <summary>
  ''' Shows What's This help using the application help file, the window handle and both stored help
  ''' IDs.
  ''' </summary>
  Public Sub ShowWhatsThis()
    ' Reading Me.Handle here creates the window if needed before the helper receives it.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub


  ''' <summary>
  ''' Gets or sets the What's This help topic of the control.
  ''' </summary>
  ''' <remarks></remarks>
  <Category("Help"), Localizable(True), DefaultValue(0)>
  Public Property WhatsThisHelpID() As Integer
    Get
      ' This is stored the same way as HelpContextID and consumed only by the two help calls in
      ' this region.
      Return m_WhatsThisHelpID
    End Get
    Set(ByVal value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property
  Private m_WhatsThisHelpID As Integer

  ''' <summary>
  ''' The base help handling runs only when ShowHelp returns False, so VB6-style help, when shown,
  ''' replaces the WinForms HelpRequested handlers.
  ''' </summary>
  Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub
#End Region

#Region "Drag And Drop"

  ''' <summary>
  ''' OLE drag-and-drop events.
  ''' </summary>
  Public Shadows Event OLEStartDrag As DorteTia.VB6Library.Events.VB6OLEStartDragEventHandler
  Public Shadows Event OLECompleteDrag As DorteTia.VB6Library.Events.VB6OLECompleteDragEventHandler
  Public Shadows Event OLEDragOver As DorteTia.VB6Library.Events.VB6OLEDragOverEventHandler
  Public Shadows Event OLEGiveFeedback As DorteTia.VB6Library.Events.VB6OLEGiveFeedbackEventHandler
  Public Shadows Event OLEDragDrop As DorteTia.VB6Library.Events.VB6OLEDragDropEventHandler
  Public Shadows Event OLESetData As DorteTia.VB6Library.Events.VB6OLESetDataEventHandler

  ''' <summary>
  ''' The default of vbOLEDropNone matches the base AllowDrop being False on a new control.
  ''' </summary>
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  Public Sub OLEDrag()
    ' Starts a drag with this control as the source. The OLE events above are declared here, but
    ' the drag work is left to the helper.
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  Protected Overrides Sub OnDragEnter(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(drgevent)
    ' Entering and moving both go to the same helper and differ only in the state constant,
    ' vbEnter or vbOver.
    VB6Utils.DispatchOLEDragOverEvent(Me, drgevent, VBRUN.DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(drgevent)
    ' The base runs first, as in every override here, before the VB6 OLEDragOver is dispatched
    ' with the vbOver state.
    VB6Utils.DispatchOLEDragOverEvent(Me, drgevent, VBRUN.DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(e As System.EventArgs)
    MyBase.OnDragLeave(e)
    ' fake an event to get State
    Dim De As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, De, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(drgevent)
    ' Drops reach this point only when AllowDrop is True, which OLEDropMode sets for any mode
    ' other than none.
    VB6Utils.DispatchOLEDragDropEvent(Me, drgevent)
  End Sub

  <Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
  <Category("Behavior")>
  Public Property OLEDropMode As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(value As VBRUN.OLEDropConstants)
      m_OLEDropMode = value
      ' Any mode other than vbOLEDropNone turns on the base AllowDrop. Switching back to none
      ' turns it off.
      MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
    End Set
  End Property

  <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
  <Browsable(False)>
  <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
  Public Shadows Property DragIcon As Image
    Get
      ' No icon is ever returned. Assigning Nothing is accepted, and any image is reported as
      ' unsupported.
      Return Nothing
    End Get
    Set(value As Image)
      If value IsNot Nothing Then
        VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
      End If
    End Set
  End Property

  <Browsable(False)>
  <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
  <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Shadows Property DragMode As VBRUN.DragModeConstants
    Get
      ' vbManual is returned always. Only other modes are reported through UnsupportedMember.
      Return VBRUN.DragModeConstants.vbManual
    End Get
    Set(value As VBRUN.DragModeConstants)
      If value <> VBRUN.DragModeConstants.vbManual Then
        VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
      End If
    End Set
  End Property

  <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.Drag)>
  Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
    ' Every call is reported as unsupported, whatever action is passed.
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>
  ''' These VB6 drag events are declared so that code referring to them compiles. They carry
  ''' Obsolete and VB6Annotation markers instead.
  ''' </summary>
  <Obsolete("DragDrop event isn't supported.")>
  <Browsable(False)>
  <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
  Public Shadows Event DragDrop As DorteTia.VB6Library.Events.VB6DragDropEventHandler

  <Browsable(False)>
  <Obsolete("DragOver event isn't supported.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
  Public Shadows Event DragOver As DorteTia.VB6Library.Events.VB6DragOverEventHandler

#End Region

End Class
