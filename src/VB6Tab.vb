' Wraps a Windows Forms TabPage so it behaves like a VB6 tab item. Caption, image, tag and tooltip
' are read and written on the wrapped page. Key and Index come from the owning VB6Tabs collection.
' Left, Top, Width and Height come from the parent strip's GetTabRect and are converted from
' pixels, and assigning any of them raises a read-only error.
Imports System.ComponentModel


<VB6Object("MSComctlLib.Tab", DefaultMember:="Text")> _
Public Class VB6Tab
   Inherits VB6ControlItemBase(Of VB6Tabs, TabPage)

   ''' <summary>
   ''' Holds the key that the collection accepted, so it is only changed through the Key setter.
   ''' </summary>
   Private m_Key As String = ""

   Friend Sub New(ByVal item As TabPage, ByVal collection As VB6Tabs)
      MyBase.New(item, collection)
      ' The page's Tag is replaced by what SplitAssignTagProperty returns for this item, before
      ' any caller can read Tag.
      item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
   End Sub

   Public Overrides Property Key() As String
      Get
         Return m_Key
      End Get
      Set(ByVal value As String)
         ' The collection receives the requested key and returns the key to store, so the
         ' collection's key lookup and this field stay in step.
         m_Key = Collection.ChangeItemKey(Me, value)
      End Set
   End Property

   Public Overrides ReadOnly Property Index() As Short
      Get
         Return Collection.GetItemIndex(Me)
      End Get
   End Property

   Public Property Image() As Object
      Get
         ' A set ImageIndex is zero-based and is returned one-based, so ImageIndex 2 reads back as
         ' 3; otherwise the ImageKey string is returned.
         If [Object].ImageIndex >= 0 Then
            Return [Object].ImageIndex + 1
         Else
            Return [Object].ImageKey
         End If
      End Get
      Set(ByVal value As Object)
         ' The value is checked against the parent's ImageList, with the last argument False while
         ' the parent is still initializing.
         VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, Not Collection.ParentControl.ObjectIsInitializing())
         If TypeOf value Is String Then
            [Object].ImageKey = CStr(value)
         Else
            ' A numeric value is one-based, so Image = 1 stores ImageIndex 0.
            [Object].ImageIndex = CInt(value) - 1
         End If
      End Set
   End Property

   Public Property ImageKey() As String
      Get
         Return [Object].ImageKey
      End Get
      Set(ByVal value As String)
         [Object].ImageKey = value
      End Set
   End Property

   Public Property Left() As Single
      Get
         Dim tabStrip As VB6TabStrip = Collection.ParentControl
         ' Index is one-based while GetTabRect is zero-based, hence Index - 1; the pixel offset is
         ' converted and added to the strip's own Left.
         Return tabStrip.Left + VB6Utils.FromPixelX(CType(tabStrip, IVB6Control), tabStrip.GetTabRect(Index - 1).Left, False)
      End Get
      Set(ByVal value As Single)
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   Public Property Top() As Single
      Get
         Dim tabStrip As VB6TabStrip = Collection.ParentControl
         Return tabStrip.Top + VB6Utils.FromPixelY(CType(tabStrip, IVB6Control), tabStrip.GetTabRect(Index - 1).Top, False, False)
      End Get
      Set(ByVal value As Single)
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   Public Property Width() As Single
      Get
         Dim tabStrip As VB6TabStrip = Collection.ParentControl
         ' The padding is added on both sides, so a 50-pixel rectangle with Padding.X of 6 gives
         ' 62 pixels before conversion.
         Return VB6Utils.FromPixelX(CType(tabStrip, IVB6Control), tabStrip.GetTabRect(Index - 1).Width + tabStrip.Padding.X * 2, False)
      End Get
      Set(ByVal value As Single)
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   Public Property Height() As Single
      Get
         Dim tabStrip As VB6TabStrip = Collection.ParentControl
         Return VB6Utils.FromPixelY(CType(tabStrip, IVB6Control), tabStrip.GetTabRect(Index - 1).Height + tabStrip.Padding.Y * 2, True, False)
      End Get
      Set(ByVal value As Single)
         VB6Errors.ReadOnlyProperty(Nothing)
      End Set
   End Property

   Public Property Selected() As Boolean
      Get
         Return Collection.ParentControl.SelectedItem Is Me
      End Get
      Set(ByVal value As Boolean)
         ' Assigning False does nothing, so a tab is deselected only by selecting another.
         If value Then Collection.ParentControl.SelectedItem = Me
      End Set
   End Property

   Public Property Caption() As String
      Get
         Return [Object].Text
      End Get
      Set(ByVal value As String)
         ' Ampersands are filtered only after the parent has finished initializing.
         If Not Collection.ParentControl.ObjectIsInitializing() Then
            value = Functions.FilterAmpersands(value)
         End If
         [Object].Text = value
      End Set
   End Property

   Public Property Tag() As Object
      Get
         Return [Object].Tag
      End Get
      Set(ByVal value As Object)
         [Object].Tag = value
      End Set
   End Property

   Public Property ToolTipText() As String
      Get
         Return [Object].ToolTipText
      End Get
      Set(ByVal value As String)
         [Object].ToolTipText = value
      End Set
   End Property

   <System.Obsolete("The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception.")> _
   <VB6Annotation(WarningID:=VB6WarningID.TabStrip_HighLighted)> _
   Public Property HighLighted() As Boolean
      Get
         Return False
      End Get
      Set(ByVal value As Boolean)
         ' Assigning False is accepted silently.
         If value Then VB6Errors.UnsupportedMember("The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception.", Nothing)
      End Set
   End Property

End Class
