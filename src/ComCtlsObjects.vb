' Wraps a toolbar's ToolStrip items, and the drop-down items of its buttons, as one-based keyed
' collections of button and button-menu objects. Each wrapper is created over a strip item and is
' filed in both ItemList and ItemTable, keyed by that strip item. Its events are registered on the
' toolbar when it is added and unregistered before it leaves the collection. Button-menu events
' also go through the toolbar, reached from the menu through its button and the button collection.
' The event dispatchers hand a raised event to a single-control handler or to a control-array
' handler that also takes an index.
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.MSComctlLib
Imports DorteTia.VB6Library.Events


#Region "Button"

''' <summary>
''' Collection of toolbar buttons over the toolbar's ToolStrip.Items, with a base index of 1, so
''' public index 1 is strip position 0.
''' </summary>
<VB6Object("MSComctlLib.Buttons", DefaultMember:="Item")> _
Public Class VB6Buttons
   Inherits VB6ControlItemCollectionBase(Of VB6Toolbar, VB6Button, ToolStripItemCollection, ToolStripItem)

   Friend Sub New(ByVal toolbar As VB6Toolbar)
      MyBase.New(toolbar, toolbar.ToolStrip.Items, 1)
   End Sub

   ''' <summary>
   ''' Creates a strip item of the requested style and places it. It copies caption, key and image
   ''' onto the new wrapper, then sizes the item and, when needed, the strip. Only then does it file
   ''' and register the button, so events are hooked after the item is fully set up.
   ''' </summary>
   Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing, Optional ByVal style As ButtonStyleConstants = ButtonStyleConstants.tbrDefault, Optional ByVal image As Object = 0) As VB6Button
      OnAddItem(index, key)
      ParentControl.ImageList = ParentControl.ImageList
      image = VB6Utils.ConvertImageListIndex(image, True)
      Dim item As ToolStripItem = ParentControl.CreateToolStripItem(style)
      ' With index 3 and BaseIndex 1 the item goes to strip position 2; -1 appends.
      If index = -1 Then
         Collection.Add(item)
      Else
         Collection.Insert(index - BaseIndex, item)
      End If
      Dim button As New VB6Button(item, Me)
      If text IsNot Nothing Then button.Caption = text
      If key IsNot Nothing Then button.Key = key
      If image IsNot Nothing Then button.Image = image
      button.Style = style
      ' The toolbar's text alignment decides the layout that the size fit below measures.
      If ParentControl.TextAlignment = ToolbarTextAlignConstants.tbrTextAlignBottom Then
         item.TextImageRelation = TextImageRelation.ImageAboveText
         item.TextAlign = ContentAlignment.BottomCenter
      Else
         item.TextImageRelation = TextImageRelation.ImageBeforeText
         item.TextAlign = ContentAlignment.MiddleRight
      End If
      ' ButtonWidth and ButtonHeight are held in the toolbar's units and converted to pixels for
      ' the strip item; a button is never smaller than its picture and caption need.
      Dim textSize As Size = TextRenderer.MeasureText(item.Text, item.Font)
      Dim imageSize As Size = If(item.Image Is Nothing, Size.Empty, item.Image.Size)
      ' Adds padding of 8 by 6 to the content size. For example, text 40x15 with image 16x16
      ' stacked gives 48x37. Side by side, the same content gives 64x22.
      Dim fit As Size = New Size(8, 6) + If(item.TextImageRelation = TextImageRelation.ImageAboveText, New Size(Math.Max(textSize.Width, imageSize.Width), textSize.Height + imageSize.Height), New Size(textSize.Width + imageSize.Width, Math.Max(textSize.Height, imageSize.Height)))
      item.Width = Math.Max(VB6Utils.ToPixelX(ParentControl, ParentControl.ButtonWidth, True), fit.Width)
      item.Height = Math.Max(VB6Utils.ToPixelY(ParentControl, ParentControl.ButtonHeight, True), fit.Height)
      ' The toolbar grows to its tallest button.
      Dim strip As ToolStrip = ParentControl.ToolStrip
      ' If the strip shows 22 pixels and the item needs 37, AutoSize is turned off and the strip
      ' grows by 15.
      If strip.DisplayRectangle.Height < item.Height Then
         strip.AutoSize = False
         strip.Height += item.Height - strip.DisplayRectangle.Height
      End If
      ItemList.Add(button)
      ItemTable.Add(item, button)
      ParentControl.RegisterItemEvents(button, True)
      Return button
   End Function

   ''' <summary>
   ''' Wraps a strip item that the caller supplies, without inserting it into the strip. When the
   ''' image list uses a mask colour, that colour becomes the item's transparent colour.
   ''' </summary>
   Friend Function Add(ByVal item As ToolStripItem) As VB6Button
      Dim button As New VB6Button(item, Me)
      ItemList.Add(button)
      ItemTable.Add(item, button)
      If ParentControl.ImageList IsNot Nothing AndAlso ParentControl.ImageList.UseMaskColor Then
         item.ImageTransparentColor = ParentControl.ImageList.MaskColor
      End If
      ParentControl.RegisterItemEvents(button, True)
      Return button
   End Function

   ''' <summary>
   ''' Handlers are detached before the base call, while every button is still listed.
   ''' </summary>
   Public Overrides Sub Clear()
      For Each button As VB6Button In ItemList
         ParentControl.RegisterItemEvents(button, False)
      Next
      MyBase.Clear()
   End Sub

   Public Overrides Sub Remove(ByVal indexOrKey As Object)
      ' The wrapper is looked up and unregistered before the base removal runs.
      Dim button As VB6Button = FindItem(indexOrKey, False)
      ParentControl.RegisterItemEvents(button, False)
      MyBase.Remove(indexOrKey)
   End Sub

End Class

''' <summary>
''' Toolbar button over a ToolStripItem. Key, style and description are kept here, and most other
''' properties read and write the strip item directly.
''' </summary>
<VB6Object("MSComctlLib.Button", DefaultMember:="Text", IgnoreMembers:="NumButtonMenus|ToolTipText")> _
Public Class VB6Button
   Inherits VB6ControlItemBase(Of VB6Buttons, ToolStripItem)

   Private m_Key As String = ""
   Private m_Style As ButtonStyleConstants
   Private m_Description As String = ""
   Private m_ButtonMenus As VB6ButtonMenus

   Friend Sub New(ByVal item As ToolStripItem, ByVal collection As VB6Buttons)
      MyBase.New(item, collection)
      ' Only an item whose exact type is ToolStripDropDownButton gets its menu collection at once.
      ' Other items get one lazily from ButtonMenus.
      If item.GetType Is GetType(ToolStripDropDownButton) Then
         m_ButtonMenus = New VB6ButtonMenus(Me)
      End If
      item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
   End Sub

   Public Overrides Property Key As String
      Get
         Return m_Key
      End Get
      Set(ByVal Value As String)
         ' Stores the key returned by ChangeItemKey, not the raw value.
         m_Key = Collection.ChangeItemKey(Me, Value)
      End Set
   End Property

   Public Overrides ReadOnly Property Index As Short
      Get
         Return Collection.GetItemIndex(Me)
      End Get
   End Property

   Public Property Style As ButtonStyleConstants
      Get
         Return m_Style
      End Get
      Set(ByVal Value As ButtonStyleConstants)
         m_Style = Value
      End Set
   End Property

   ''' <summary>
   ''' Only a ToolStripButton holds a pressed state. Any other item type reads as unpressed, and
   ''' setting its value is ignored.
   ''' </summary>
   Public Property Value As ValueConstants
      Get
         Dim button As ToolStripButton = TryCast([Object], ToolStripButton)
         Return Functions.IIF(Of ValueConstants)(button IsNot Nothing AndAlso button.Checked, ValueConstants.tbrPressed, ValueConstants.tbrUnpressed)
      End Get
      Set(ByVal Value As ValueConstants)
         Dim button As ToolStripButton = TryCast([Object], ToolStripButton)
         If button IsNot Nothing Then
            button.Checked = (Value = ValueConstants.tbrPressed)
            If Me.Style = ButtonStyleConstants.tbrButtonGroup Then
               ' Pressing a group button unpresses its neighbours on both sides, stopping at the
               ' first non-group button each way. With buttons 1 default, 2-4 group and 5 default,
               ' pressing 3 unpresses 2 and 4. Those nested sets pass tbrUnpressed, so they do not
               ' walk the group again.
               If Value = ValueConstants.tbrPressed Then
                  ' unpress all buttons of this group
                  For i As Integer = Index - 1 To 1 Step -1
                     Dim tmp As VB6Button = Collection.Item(i)
                     If tmp.Style <> ButtonStyleConstants.tbrButtonGroup Then Exit For
                     tmp.Value = ValueConstants.tbrUnpressed
                  Next
                  For i As Integer = Index + 1 To Collection.Count
                     Dim tmp As VB6Button = Collection.Item(i)
                     If tmp.Style <> ButtonStyleConstants.tbrButtonGroup Then Exit For
                     tmp.Value = ValueConstants.tbrUnpressed
                  Next
               End If
            End If
         End If
      End Set
   End Property

   Public Property Caption As String
      Get
         Return [Object].Text
      End Get
      Set(ByVal Value As String)
         [Object].Text = Value
      End Set
   End Property

   Public Property Description As String
      Get
         Return m_Description
      End Get
      Set(ByVal Value As String)
         m_Description = Value
      End Set
   End Property

   Public Property Enabled As Boolean
      Get
         Return [Object].Enabled
      End Get
      Set(ByVal Value As Boolean)
         [Object].Enabled = Value
      End Set
   End Property

   ''' <summary>
   ''' Indeterminate check state is reported as mixed.
   ''' </summary>
   Public Property MixedState As Boolean
      Get
         Dim button As ToolStripButton = TryCast([Object], ToolStripButton)
         Return (button IsNot Nothing AndAlso button.CheckState = CheckState.Indeterminate)
      End Get
      Set(ByVal Value As Boolean)
         Dim button As ToolStripButton = TryCast([Object], ToolStripButton)
         If button IsNot Nothing Then
            If Value Then
               button.CheckState = CheckState.Indeterminate
            Else
               ' Clearing the mixed state goes back to Checked or Unchecked from the item's
               ' Checked flag.
               button.CheckState = Functions.IIF(Of CheckState)(button.Checked, CheckState.Checked, CheckState.Unchecked)
            End If
         End If
      End Set
   End Property

   Public Property Tag As Object
      Get
         Return [Object].Tag
      End Get
      Set(ByVal Value As Object)
         [Object].Tag = Value
      End Set
   End Property

   Public Property ToolTipText As String
      Get
         Return [Object].ToolTipText
      End Get
      Set(ByVal Value As String)
         [Object].ToolTipText = Value
      End Set
   End Property

   Public Property Visible As Boolean
      Get
         Return [Object].Visible
      End Get
      Set(ByVal Value As Boolean)
         [Object].Visible = Value
      End Set
   End Property

   ''' <summary>
   ''' Sums the Width of every earlier button, so Left is in toolbar units. Two earlier buttons of
   ''' width 345 give 690.
   ''' </summary>
   Public Property Left As Single
      Get
         Dim x As Single
         For i As Integer = 1 To Index - 1
            x += Collection.Item(i).Width
         Next
         Return x
      End Get
      Set(ByVal Value As Single)
         ' Left and Top can be read but not assigned; assigning raises the read-only error.
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   Public Property Top As Single
      Get
         ' A fixed value, returned for every button.
         Return 30.04735!
      End Get
      Set(ByVal Value As Single)
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   ''' <summary>
   ''' Pixel width converted back into the toolbar's units, the inverse of the sizing in Add.
   ''' </summary>
   Public ReadOnly Property Width As Single
      Get
         Return VB6Utils.FromPixelX(Collection.ParentControl, [Object].Width, True)
      End Get
   End Property

   Public ReadOnly Property Height As Single
      Get
         Return VB6Utils.FromPixelY(Collection.ParentControl, [Object].Height, True, False)
      End Get
   End Property

   ''' <summary>
   ''' A negative ImageIndex means a key is in use, so the key string is returned instead of a
   ''' number.
   ''' </summary>
   Public Property Image As Object
      Get
         If [Object].ImageIndex >= 0 Then
            Return [Object].ImageIndex + 1
         Else
            Return [Object].ImageKey
         End If
      End Get
      Set(ByVal Value As Object)
         ' The index is checked against the toolbar's image list. The last argument is False while
         ' the toolbar is still initializing.
         VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, Value, Not Collection.ParentControl.ObjectIsInitializing())
         If TypeOf Value Is String Then
            [Object].ImageKey = CStr(Value)
         Else
            ' A number is taken as one-based: image 3 becomes ImageIndex 2.
            [Object].ImageIndex = CInt(Value) - 1
         End If
      End Set
   End Property

   Public Property ImageKey As String
      Get
         Return [Object].ImageKey
      End Get
      Set(ByVal Value As String)
         [Object].ImageKey = Value
      End Set
   End Property

   Public ReadOnly Property ButtonMenus As VB6ButtonMenus
      Get
         ' Created on first access when the constructor did not create it.
         If m_ButtonMenus Is Nothing Then m_ButtonMenus = New VB6ButtonMenus(Me)
         Return m_ButtonMenus
      End Get
   End Property

End Class

Namespace Events

''' <summary>
''' Dispatches button events to either handler shape.
''' </summary>
Public Class VB6ButtonEventDispatcher
   Inherits VB6EventDispatcherBase

   ''' <summary>
   ''' Handler shape for control arrays, receiving the array index before the button.
   ''' </summary>
   Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal button As VB6Button)

   ''' <summary>
   ''' args(0) must be the VB6Button. A negative index selects the single-control handler, and any
   ''' other index selects the array handler.
   ''' </summary>
   Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      Dim button As VB6Button = CType(args(0), VB6Button)
      If index < 0 Then
         CType(handler, VB6ButtonEventHandler).Invoke(button)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, button)
      End If
   End Sub

   ''' <summary>
   ''' Forwards a button event to the interceptor's dispatch.
   ''' </summary>
   Public Sub EventHandler(ByVal button As VB6Button)
      Interceptor.DispatchEvent(button)
   End Sub

   ''' <summary>
   ''' Raises a named event on a component with the button as its only argument.
   ''' </summary>
   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal button As VB6Button)
      VB6Utils.DispatchEvent(sender, eventName, button)
   End Sub

End Class

End Namespace

#End Region

#Region "ButtonMenu"

''' <summary>
''' Collection of a button's drop-down menu items, with a base index of 1.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenus", DefaultMember:="Item")> _
Public Class VB6ButtonMenus
   Inherits VB6ControlItemCollectionBase(Of VB6Button, VB6ButtonMenu, ToolStripItemCollection, ToolStripMenuItem)

   ''' <summary>
   ''' Returns Nothing when the button is not a drop-down, so the collection then wraps no strip
   ''' items.
   ''' </summary>
   Private Shared Function GetObjectDropDownItems(ByVal obj As Object) As ToolStripItemCollection
      Dim item As ToolStripDropDownButton = TryCast(obj, ToolStripDropDownButton)
      If item IsNot Nothing Then Return item.DropDownItems
      Return Nothing
   End Function

   Friend Sub New(ByVal control As VB6Button)
      MyBase.New(control, GetObjectDropDownItems(control.Object), 1)
   End Sub

   ''' <summary>
   ''' Appends on -1, otherwise inserts at index - 1. Events are registered on the toolbar that owns
   ''' the parent button.
   ''' </summary>
   Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing) As VB6ButtonMenu
      OnAddItem(index, key)
      Dim item As New ToolStripMenuItem
      If index = -1 Then
         Collection.Add(item)
      Else
         Collection.Insert(index - BaseIndex, item)
      End If
      Dim buttonMenu As New VB6ButtonMenu(item, Me)
      If text IsNot Nothing Then buttonMenu.Text = text
      If key IsNot Nothing Then buttonMenu.Key = key
      ItemList.Add(buttonMenu)
      ItemTable.Add(item, buttonMenu)
      ParentControl.Collection.ParentControl.RegisterItemEvents(buttonMenu, True)
      Return buttonMenu
   End Function

   ''' <summary>
   ''' Wraps an existing menu item without inserting it into the drop-down.
   ''' </summary>
   Friend Sub Add(ByVal item As ToolStripMenuItem)
      Dim buttonMenu As New VB6ButtonMenu(item, Me)
      ItemList.Add(buttonMenu)
      ItemTable.Add(item, buttonMenu)
      ParentControl.Collection.ParentControl.RegisterItemEvents(buttonMenu, True)
   End Sub

   ''' <summary>
   ''' Handlers are detached before the base call, while every menu item is still listed.
   ''' </summary>
   Public Overrides Sub Clear()
      For Each buttonMenu As VB6ButtonMenu In ItemList
         ParentControl.Collection.ParentControl.RegisterItemEvents(buttonMenu, False)
      Next
      MyBase.Clear()
   End Sub

   Public Overrides Sub Remove(ByVal indexOrKey As Object)
      ' Unregisters before the base removal, as the button collection does.
      Dim buttonMenu As VB6ButtonMenu = FindItem(indexOrKey, False)
      ParentControl.Collection.ParentControl.RegisterItemEvents(buttonMenu, False)
      MyBase.Remove(indexOrKey)
   End Sub

End Class

''' <summary>
''' One drop-down menu entry of a toolbar button over a ToolStripMenuItem. Only its key is kept
''' here; the other properties go straight to the item.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenu", DefaultMember:="Text")> _
Public Class VB6ButtonMenu
   Inherits VB6ControlItemBase(Of VB6ButtonMenus, ToolStripMenuItem)

   Private m_Key As String = ""

   Friend Sub New(ByVal item As ToolStripMenuItem, ByVal collection As VB6ButtonMenus)
      MyBase.New(item, collection)
      item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
   End Sub

   Public Overrides Property Key As String
      Get
         Return m_Key
      End Get
      Set(ByVal Value As String)
         ' Keeps the key returned by ChangeItemKey.
         m_Key = Collection.ChangeItemKey(Me, Value)
      End Set
   End Property

   Public Overrides ReadOnly Property Index As Short
      Get
         Return Collection.GetItemIndex(Me)
      End Get
   End Property

   Public Property Text As String
      Get
         Return [Object].Text
      End Get
      Set(ByVal Value As String)
         [Object].Text = Value
      End Set
   End Property

   Public Property Tag As Object
      Get
         Return [Object].Tag
      End Get
      Set(ByVal Value As Object)
         [Object].Tag = Value
      End Set
   End Property

   Public Property Enabled As Boolean
      Get
         Return [Object].Enabled
      End Get
      Set(ByVal Value As Boolean)
         [Object].Enabled = Value
      End Set
   End Property

   Public Property Visible As Boolean
      Get
         Return [Object].Visible
      End Get
      Set(ByVal Value As Boolean)
         [Object].Visible = Value
      End Set
   End Property

   ''' <summary>
   ''' The button whose drop-down holds this entry.
   ''' </summary>
   Public ReadOnly Property Parent As VB6Button
      Get
         Return Collection.ParentControl
      End Get
   End Property

End Class

Namespace Events

''' <summary>
''' Dispatches button-menu events the same way the button dispatcher does.
''' </summary>
Public Class VB6ButtonMenuEventDispatcher
   Inherits VB6EventDispatcherBase

   Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal buttonMenu As VB6ButtonMenu)

   ''' <summary>
   ''' args(0) must be the VB6ButtonMenu. A negative index selects the single-control handler, and
   ''' any other index selects the array handler.
   ''' </summary>
   Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      Dim buttonMenu As VB6ButtonMenu = CType(args(0), VB6ButtonMenu)
      If index < 0 Then
         CType(handler, VB6ButtonMenuEventHandler).Invoke(buttonMenu)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, buttonMenu)
      End If
   End Sub

   Public Sub EventHandler(ByVal buttonMenu As VB6ButtonMenu)
      Interceptor.DispatchEvent(buttonMenu)
   End Sub

   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal buttonMenu As VB6ButtonMenu)
      VB6Utils.DispatchEvent(sender, eventName, buttonMenu)
   End Sub

End Class

End Namespace

#End Region ' ButtonMenu
