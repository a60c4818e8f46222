' Keeps a one-based list of VB6ComboItem wrappers beside the image combo's ComboBox item
' collection, which holds only each item's text string. Add first calls the base OnAddItem, then
' fills the wrapper, places the string in the ComboBox and records the wrapper in ItemList and
' ItemTable. Items reach the parent control through Collection to validate images against its
' ImageList and to read or set SelectedItem.
Imports System.ComponentModel
Imports System.Windows.Forms

<VB6Object("MSComctlLib.ComboItems", DefaultMember:="Item")>
Public Class VB6ComboItems
    Inherits VB6ControlItemCollectionBase(Of VB6ImageCombo, VB6ComboItem, ComboBox.ObjectCollection, Object)

    Friend Sub New(ByVal control As VB6ImageCombo)
        MyBase.New(control, control.Items, 1)
    End Sub

    Public Function Add(Optional ByVal index As Integer = -1,
                        Optional ByVal key As String = Nothing,
                        Optional ByVal text As String = "",
                        Optional ByVal image As Object = Nothing,
                        Optional ByVal selImage As Object = Nothing,
                        Optional ByVal indentation As Integer = -1) As VB6ComboItem
        OnAddItem(index, key)

        ' A negative value, including the default -1, takes the parent control's Indentation.
        If indentation < 0 Then indentation = ParentControl.Indentation

        ' The ComboBox stores this string, not the wrapper, and ItemTable maps the string back to
        ' the wrapper.
        Dim obj As String = text
        Dim item As New VB6ComboItem(obj, Me) With {
            .Text = text
        }

        If key IsNot Nothing Then
            item.Key = key
        End If
        ' SelImage first: with none given, the Image setter gives it the image.
        item.SelImage = selImage
        item.Image = image
        item.Indentation = indentation

        ' Index minus BaseIndex gives the ComboBox position, so with the 1 passed by the
        ' constructor, index 3 inserts at position 2.
        If index = -1 Then Collection.Add(obj) Else Collection.Insert(index - BaseIndex, obj)
        ItemList.Add(item)

        ' update the table of items
        If Not ItemTable.ContainsKey(obj) Then
            ' Items with equal text share one key, so only the first of them is mapped.
            ItemTable.Add(obj, item)
        End If

        Return item
    End Function
End Class

<VB6Object("MSComctlLib.ComboItem", DefaultMember:="Text")>
Public Class VB6ComboItem
    Inherits VB6ControlItemBase(Of VB6ComboItems, Object)

    Private m_Key As String = ""
    Private m_Text As String
    Private m_Indentation As Integer
    Private m_Image As Object
    Private m_SelImage As Object
    Private m_Tag As Object

    Friend Sub New(ByVal item As Object, ByVal ownerCollection As VB6ComboItems)
        MyBase.New(item, ownerCollection)
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            ' The value returned by ChangeItemKey is kept, not the value passed in.
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property Text As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    Public Property Indentation As Integer
        Get
            Return m_Indentation
        End Get
        Set(ByVal value As Integer)
            m_Indentation = value
        End Set
    End Property

    Public Property Image As Object
        Get
            Return m_Image
        End Get
        Set(ByVal value As Object)
            ' Nothing skips the check, and a string passes as a key. Otherwise the parent needs an
            ' ImageList (error 35613), and a number must lie between 0 and the image count (error
            ' 35600).
            VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
            m_Image = value
            If SelImage Is Nothing Then SelImage = value
        End Set
    End Property

    Public Property SelImage As Object
        Get
            Return m_SelImage
        End Get
        Set(ByVal value As Object)
            VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
            m_SelImage = value
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return Collection.ParentControl.SelectedItem Is Me
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Collection.ParentControl.SelectedItem = Me
            ElseIf Selected Then
                ' Only the selected item clears the selection, so setting False on another item
                ' changes nothing.
                Collection.ParentControl.SelectedItem = Nothing
            End If
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return m_Tag
        End Get
        Set(ByVal value As Object)
            m_Tag = value
        End Set
    End Property
End Class
