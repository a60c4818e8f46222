Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

<VB6Object("MSComctlLib.ImageList", AlternateName:="MSComctlLib.ImageListCtrl.2",
IgnoreMembers:="Left|Top|ImageWidth|ImageHeight|Images\..+")>
Public Class VB6ImageList
    Inherits VB6Component
    Implements ISupportInitialize, IVB6CopyProperties

    Private m_ImageList As ImageList = New ImageList()
    Private m_ImageWidth As Short = 0
    Private m_ImageHeight As Short = 0
    Private m_BackColor As Color = SystemColors.Window
    ''' <summary>
    ''' This default must match the value used in ResetMaskColor and ShouldSerializeMaskColor,
    ''' or the designer will serialize a color it treats as changed.
    ''' </summary>
    Private m_MaskColor As Color = Color.FromArgb(&HC0C0C0)
    Private m_UseMaskColor As Boolean = True
    Private m_ListImages As VB6ListImages = New VB6ListImages(Me)

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' nothing to do
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' force the reading of the content
        ImageList.ImageStream = ImageList.ImageStream

        If VB6Utils.IsDesignMode Then Return

        ' initialize the Key property of the images in the Images collection
        '  and the ListImages property
        Dim props = VB6Utils.SplitTagProperty(Tag)

        Dim tagValue As String = Nothing
        props.TryGetValue("Tag", tagValue)
        ' When the packed Tag has no "Tag" entry, the control's Tag becomes Nothing.
        Tag = tagValue

        Dim imageIndex As Integer = 0
        For Each img As Image In ImageList.Images
            ' The counter is one-based, so the first image reads "Key1" and "Tag1" and the
            ' third reads "Key3" and "Tag3".
            imageIndex += 1

            ' get the key
            Dim key As String = Nothing
            props.TryGetValue("Key" & imageIndex.ToString(), key)
            ' The Friend Add overload is used because these images are already in
            ' ImageList.Images and must not be added a second time.
            Dim li As New VB6ListImage(img, Me.ListImages, key)

            ' get the tag
            Dim itemTag As String = Nothing
            If props.TryGetValue("Tag" & imageIndex.ToString(), itemTag) Then li.Tag = itemTag

            ' add the item to the collection
            Me.ListImages.Add(li)
        Next
    End Sub

    Public Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim old = TryCast(control, VB6ImageList)
        If old Is Nothing Then Return

        ' copy all the properties of the old control
        m_ImageList = old.ImageList
        VB6Utils.CopyProperties(old, Me)

        ' copy the content of the ListImages
        For Each otherItem As VB6ListImage In old.ListImages
            ' The items are rebuilt so they belong to this ListImages, while each one keeps
            ' the same Picture object.
            Dim item As New VB6ListImage(otherItem.Picture, Me.ListImages, otherItem.Key)
            item.Tag = otherItem.Tag
            Me.ListImages.Add(item)
        Next
    End Sub

    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ImageList As ImageList
        Get
            Return m_ImageList
        End Get
    End Property

    <Browsable(False)>
    Public Property ImageStream As ImageListStreamer
        Get
            Return ImageList.ImageStream
        End Get
        Set(ByVal value As ImageListStreamer)
            ImageList.ImageStream = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hImageList As Integer
        Get
            ' IntPtr.ToInt32 throws OverflowException in a 64-bit process when the handle
            ' value does not fit in 32 bits.
            Return ImageList.Handle.ToInt32()
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ImageWidth As Short
        Get
            ' This reports the ImageList's actual size, not the last stored value.
            Return If(ImageList IsNot Nothing, CShort(ImageList.ImageSize.Width), m_ImageWidth)
        End Get
        Set(ByVal value As Short)
            m_ImageWidth = value
            SetImageSize()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ImageHeight As Short
        Get
            Return If(ImageList IsNot Nothing, CShort(ImageList.ImageSize.Height), m_ImageHeight)
        End Get
        Set(ByVal value As Short)
            m_ImageHeight = value
            SetImageSize()
        End Set
    End Property

    Private Sub SetImageSize()
        ' The size is applied only when both sides are positive. Setting ImageWidth to 32
        ' while ImageHeight is still 0 leaves the list's size unchanged until the height is
        ' set.
        If m_ImageWidth > 0 And m_ImageHeight > 0 AndAlso ImageList IsNot Nothing Then
            ImageList.ImageSize = New Size(m_ImageWidth, m_ImageHeight)
        End If
    End Sub

    <Localizable(True), Category("Appearance")>
    Public Property BackColor As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ResetBackColor()
        BackColor = SystemColors.Window
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeBackColor() As Boolean
        Return Not BackColor.Equals(SystemColors.Window)
    End Function

    <Localizable(True), Category("Appearance")>
    Public Property MaskColor As Color
        Get
            ' With masking on, the value is read back from ImageList.TransparentColor, which
            ' the setter keeps equal to m_MaskColor.
            Return If(Not UseMaskColor, m_MaskColor, ImageList.TransparentColor)
        End Get
        Set(ByVal value As Color)
            m_MaskColor = value
            If UseMaskColor Then
                ImageList.TransparentColor = value
            Else
                ' With masking off, nothing is keyed out, but m_MaskColor keeps the chosen
                ' color so it comes back when masking is turned on again.
                ImageList.TransparentColor = Color.Transparent
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ResetMaskColor()
        MaskColor = Color.FromArgb(&HC0C0C0)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        Return Not MaskColor.Equals(Color.FromArgb(&HC0C0C0))
    End Function

    <Localizable(True), Category("Appearance"), DefaultValue(True)>
    Public Property UseMaskColor As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            m_UseMaskColor = value
            ' This reapplies the stored color so ImageList.TransparentColor follows the new
            ' flag.
            MaskColor = m_MaskColor
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListImages As VB6ListImages
        Get
            Return m_ListImages
        End Get
    End Property

    Public ReadOnly Property Images As ImageList.ImageCollection
        Get
            Return ImageList.Images
        End Get
    End Property

    Public Function Overlay(ByRef key1 As Object, ByVal key2 As Object) As Image
        ' key1 and key2 may each be a key or a one-based index, resolved through the
        ' ListImages default member.
        Dim pic1 = ListImages(key1).Picture
        Dim pic2 = ListImages(key2).Picture
        Dim ret As New Bitmap(pic1.Width, pic1.Height)

        Using g As Graphics = Graphics.FromImage(ret)
            Dim bmp1 As New Bitmap(pic1)
            Dim ia As New ImageAttributes()
            ' Pixels of the first image in BackColor are remapped to MaskColor, and the second
            ' image is made transparent on MaskColor before it is drawn on top.
            Dim remap As New ColorMap With {.OldColor = Me.BackColor, .NewColor = Me.MaskColor}
            ia.SetRemapTable(New ColorMap() {remap})
            g.DrawImage(bmp1, New Rectangle(0, 0, bmp1.Width, bmp1.Height),
                        0, 0, bmp1.Width, bmp1.Height, GraphicsUnit.Pixel, ia)

            Dim bmp2 As New Bitmap(pic2)
            bmp2.MakeTransparent(MaskColor)

            g.DrawImage(bmp2, New PointF(0, 0))
            bmp1.Dispose()
            bmp2.Dispose()
            ia.Dispose()

            ' Leaving the Using block disposes only the Graphics; the returned bitmap stays
            ' valid and belongs to the caller.
            Return ret
        End Using
    End Function

    ' utility function to check values in Item and Add properties
    Public Shared Sub CheckImageIndex(ByVal imgList As VB6ImageList, ByVal indexOrKey As Object, ByVal checkRange As Boolean)
        ' Nothing is accepted even when no ImageList is attached.
        If indexOrKey Is Nothing Then Return

        If imgList Is Nothing Then
            ' Run-time error '35613': ImageList must be initialized before it can be used
            Err.Raise(35613, Nothing, "ImageList must be initialized before it can be used")
        End If

        ' if the index is a string, accept it
        If TypeOf indexOrKey Is String Then
            ' NOTE: this is a difference with VB6: VB6 requires each string to be a valid
            '       key in the collection, regardless the actual operation
            Return
        End If

        ' Any value that is neither a string nor numeric, such as an Image, raises 35603.
        If IsNumeric(indexOrKey) Then
            ' convert to an integer and check it's in the proper range
            Dim tmp = CInt(indexOrKey)

            ' NOTE: in .NET indices start at zero, whereas
            '       in VB, indices start at one (and zero is the default item)
            If checkRange AndAlso (tmp < 0 OrElse tmp > imgList.Images.Count) Then
                ' Run-time error '35600': Index out of bounds
                Err.Raise(35600, Nothing, "Index out of bounds")
            End If
        Else
            ' Run-time error '35603': invalid key
            Err.Raise(35603, Nothing, "Invalid key")
        End If
    End Sub
End Class

<VB6Object("MSComctlLib.ListImages", DefaultMember:="Item")>
Public Class VB6ListImages
    Inherits VB6ControlItemCollectionBase(Of VB6ImageList, VB6ListImage, ImageList.ImageCollection, Image)

    Friend Sub New(ByVal imageList As VB6ImageList)
        ' No underlying collection is passed, so Add writes to ParentControl.ImageList.Images
        ' itself.
        MyBase.New(imageList, Nothing, 1)
    End Sub

    ''' <summary>
    ''' Integer.MinValue appends. With 3 items, index 4 also appends, 1 to 3 insert before that
    ''' item, and any other value raises 35600 after OnAddItem has already run.
    ''' </summary>
    Public Function Add(Optional ByVal index As Integer = Integer.MinValue,
                        Optional ByVal key As String = Nothing,
                        Optional ByVal picture As Image = Nothing) As VB6ListImage
        OnAddItem(index, key)
        Dim item As New VB6ListImage(picture, Me, key)

        ' manage the index and deal with bounds checking
        If index = Integer.MinValue OrElse index = ItemList.Count + 1 Then
            ' normal case: just add the item to the end of the collection
            ItemList.Add(item)
        ElseIf index >= 1 AndAlso index <= ItemList.Count Then
            ' insert the item at a given position
            ItemList.Insert(index - 1, item)
        Else
            ' wrong index
            Err.Raise(35600, Nothing, "Index out of bounds")
        End If

        ' update the underlying collection
        If key IsNot Nothing Then
            ParentControl.ImageList.Images.Add(key, picture)
        Else
            ParentControl.ImageList.Images.Add(picture)
        End If
        ' ImageCollection can only append, so the images after an inserted item are moved
        ' behind it, one by one, to keep the order of ListImages.
        If index <> Integer.MinValue Then
            For i As Integer = index To ItemList.Count - 1
                ParentControl.ImageList.Images.RemoveAt(index - 1)
                ParentControl.ImageList.Images.Add(ItemList(i).Key, ItemList(i).Picture)
            Next
        End If

        ' update the dictionaries, if required
        If key IsNot Nothing Then ItemDict.Add(key, item)

        ' update the table of items
        If Not ItemTable.ContainsKey(picture) Then
            ' ItemTable is keyed by the Image object, so adding the same picture twice keeps
            ' the mapping to the first item.
            ItemTable.Add(picture, item)
        End If

        Return item
    End Function

    Public Overrides Sub Clear()
        ' No underlying collection was passed to the base, so the images are cleared here.
        MyBase.Clear()
        ParentControl.ImageList.Images.Clear()
    End Sub

    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        ' The position is read before the base removal, while the item can still be found.
        Dim position As Integer = FindItem(indexOrKey, True).Index - 1
        MyBase.Remove(indexOrKey)
        ParentControl.ImageList.Images.RemoveAt(position)
    End Sub

    ' This overload is used while reading the control namestream
    Friend Sub Add(ByVal vb6item As VB6ListImage)
        ' This overload never touches ImageList.Images, so callers must pass images that are
        ' already in it.
        ItemList.Add(vb6item)

        ' update the table of items
        If Not ItemTable.ContainsKey(vb6item.Picture) Then ItemTable.Add(vb6item.Picture, vb6item)

        ' Nothing and empty keys are skipped. Reassigning the key after the item is in
        ' ItemList lets the setter write it to ImageList.Images, because Index is now
        ' positive.
        If Not String.IsNullOrEmpty(vb6item.Key) Then
            ' update the Keys collection
            ItemDict.Add(vb6item.Key, vb6item)
            ' to update the underlying list, use the code in the Key property setter
            vb6item.Key = vb6item.Key
        End If
    End Sub
End Class

<VB6Object("MSComctlLib.ListImage")>
Public Class VB6ListImage
    Inherits VB6ControlItemBase(Of VB6ListImages, Image)

    Private m_Key As String = ""
    Private m_Tag As Object

    Friend Sub New(ByVal picture As Image, ByVal listImages As VB6ListImages, ByVal itemKey As String)
        MyBase.New(picture, listImages)
        ' The key reaches ImageList.Images only if the item already has a positive Index at
        ' this point.
        Key = itemKey
    End Sub

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            m_Key = value

            ' change the key in the ImageCollection of the ImageList object
            Dim itemIndex = Index
            ' One-based Index 1 maps to image position 0 in the ImageCollection.
            If itemIndex > 0 Then
                Collection.ParentControl.ImageList.Images.SetKeyName(itemIndex - 1, value)
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    ' the only real member of this class
    Public ReadOnly Property Picture As Image
        Get
            Return Me.[Object]
        End Get
    End Property

    Public Property Tag As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ImageList_Draw),
    Obsolete("The Draw method does not support the imlSelected and imlFocus values for the Style parameter.")>
    Public Sub Draw(ByVal hDC As Integer, Optional ByVal X As Single = 0.0F,
        Optional ByVal Y As Single = 0.0F,
        Optional ByVal Style As MSComctlLib.ImageDrawConstants = MSComctlLib.ImageDrawConstants.imlNormal)
        ' A zero hDC draws nothing.
        If hDC = 0 Then Return

        ' Masking and remapping work on this copy, so the stored Picture is never altered.
        Dim bmp As New Bitmap(Picture)

        If Style = MSComctlLib.ImageDrawConstants.imlTransparent Then
            ' the image draws in the chosen mask color as transparent
            bmp.MakeTransparent(Collection.ParentControl.MaskColor)
        ElseIf Style = MSComctlLib.ImageDrawConstants.imlNormal Then
            ' the image draws in the background color of the ImageCombo object
            Dim ia As New ImageAttributes()
            Dim remap As New ColorMap With {
                .OldColor = Collection.ParentControl.MaskColor,
                .NewColor = Collection.ParentControl.BackColor
            }
            ia.SetRemapTable(New ColorMap() {remap})

            Using g As Graphics = Graphics.FromImage(bmp)
                ' Picture is redrawn over the copy through the remap, so pixels in MaskColor
                ' come out in BackColor.
                g.DrawImage(Picture, New Rectangle(0, 0, bmp.Width, bmp.Height),
                            0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)
            End Using
            ia.Dispose()
        Else
            ' unsupported Style enum
            VB6Errors.UnsupportedMember(Me, "The Draw method does not support the imlSelected and imlFocus values for the Style parameter.")
        End If

        ' get the Graphics object from the parent form
        Dim engine As IVB6ControlContainer = Collection.ParentControl.ParentForm
        ' X and Y arrive in the form's units and are converted to pixels. The Graphics is held
        ' only for that conversion and released before drawing.
        Dim gr As Graphics = engine.AllocateGraphics(Nothing)
        X = engine.ToPixelsX(X, False)
        Y = engine.ToPixelsY(Y, False, False)
        engine.ReleaseGraphics(gr)

        ' draw the bitmap onto the rendering surface of the VB6Form object
        Using g As Graphics = Graphics.FromHdc(New IntPtr(hDC))
            ' The device context belongs to the caller and is neither released nor deleted
            ' here.
            g.DrawImage(bmp, X, Y)
        End Using
        bmp.Dispose()
    End Sub

    Public Function ExtractIcon() As Icon
        ' Purpose:   Get the MaskColor bitmap as a icon
        ' Remarks:   This function returns a copy of the icon,
        '            and it's up to the caller to destroy
        '            the icon when no longer needed.

        Dim bmp As New Bitmap(Picture)
        ' Pixels in MaskColor become transparent in the icon.
        bmp.MakeTransparent(Collection.ParentControl.MaskColor)
        Dim p As IntPtr = bmp.GetHicon()
        Dim ic2 As Icon = Icon.FromHandle(p)
        ' Icon.FromHandle does not take ownership of the handle, so the icon is copied before
        ' the GetHicon handle is destroyed. The copy stays valid after that.
        Dim ic3 As New Icon(ic2, ic2.Size)
        APIWrappers.DestroyIconHandle(p)
        ic2.Dispose()
        bmp.Dispose()
        Return ic3
    End Function
End Class
