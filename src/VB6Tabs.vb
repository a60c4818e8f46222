''' <summary>
''' Presents a VB6TabStrip's TabPages as a one-based collection of VB6Tab items. The public Add
''' creates a TabPage and places it in the page collection, then wraps it. The Friend Add wraps a
''' page that already exists. Both overloads then record the wrapper in ItemList and ItemTable and
''' register its events with the strip.
''' </summary>
<VB6Object("MSComctlLib.Tabs", DefaultMember:="Item")> _
Public Class VB6Tabs
   Inherits VB6ControlItemCollectionBase(Of VB6TabStrip, VB6Tab, TabControl.TabPageCollection, TabPage)

   Friend Sub New(ByVal control As VB6TabStrip)
      MyBase.New(control, control.TabPages, 1)
   End Sub

   Public Overloads Function Add( _
         Optional ByVal index As Integer = -1, _
         Optional ByVal key As String = Nothing, _
         Optional ByVal caption As String = Nothing, _
         Optional ByVal image As Object = 0) As VB6Tab

      Dim controlItem As VB6Tab

      ' OnAddItem receives the index and key before any page is created.
      OnAddItem(index, key)

      ParentControl.ImageList = ParentControl.ImageList
      image = VB6Utils.ConvertImageListIndex(image, True)

      Dim item As New TabPage()
      ' An index of -1 appends; any other index is one-based, so index 2 with BaseIndex 1 inserts
      ' at position 1.
      If index = -1 Then
         Collection.Add(item)

      Else
         Collection.Insert(index - BaseIndex, item)
      End If

      controlItem = New VB6Tab(item, Me)
      ' These are set through the wrapper after it exists, so the Caption, Key and Image setters
      ' of VB6Tab run on them.
      If caption IsNot Nothing Then controlItem.Caption = caption
      If key IsNot Nothing Then controlItem.Key = key
      If image IsNot Nothing Then controlItem.Image = image

      ItemList.Add(controlItem)
      ItemTable.Add(item, controlItem)
      ParentControl.RegisterItemEvents(controlItem, True)

      Return controlItem
   End Function

   Friend Overloads Function Add(ByVal item As TabPage) As VB6Tab
      Dim controlItem As New VB6Tab(item, Me)
      ItemList.Add(controlItem)
      ItemTable.Add(item, controlItem)
      ParentControl.RegisterItemEvents(controlItem, True)
      Return controlItem
   End Function

End Class
