Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' A .NET version of the MSComctlLib ImageCombo control: a combo box whose ComboItems show an
''' image of the ImageList, indented by Indentation steps.
''' </summary>
<VB6Object("MSComctlLib.ImageCombo", AlternateName:="MSComctlLib.ImageComboCtl.2", DefaultMember:="Text")>
<DefaultEvent("Change")>
Public Class VB6ImageCombo
    Inherits ComboBox
    Implements IVB6Control

    ''' <summary>
    ''' Each Indentation step is 10 pixels, so an item with Indentation 3 starts 30 pixels right of
    ''' the item's left edge.
    ''' </summary>
    Private Const IndentationPixels As Integer = 10

    ''' <summary>
    ''' ComboItems is indexed from 1, while the ComboBox's list positions count from 0; the code
    ''' below shifts by one between them.
    ''' </summary>
    Private ReadOnly m_ComboItems As VB6ComboItems
    Private m_ImageList As VB6ImageList

    Public Sub New()
        m_ComboItems = New VB6ComboItems(Me)
        ' OwnerDrawFixed sends every item through OnDrawItem, where images and indentation are
        ' drawn; without it the combo draws plain text only.
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ComboItems As VB6ComboItems
        Get
            Return m_ComboItems
        End Get
    End Property

    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property ImageList As VB6ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal value As VB6ImageList)
            m_ImageList = value
            ' Invalidate repaints the control so that items show images from the new list at once.
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The indentation that new items take, in steps of 10 pixels.
    ''' </summary>
    <DefaultValue(0)>
    Public Property Indentation As Integer

    ''' <summary>
    ''' The selected item, or Nothing; setting it selects that item.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelectedItem As VB6ComboItem
        Get
            ' SelectedIndex 2 gives ComboItems(3); -1 means no selection.
            If SelectedIndex < 0 Then Return Nothing
            Return ComboItems(SelectedIndex + 1)
        End Get
        Set(ByVal value As VB6ComboItem)
            ' An item with Index 1 selects position 0; Nothing gives -1, which clears the
            ' selection.
            SelectedIndex = If(value Is Nothing, -1, value.Index - 1)
        End Set
    End Property

    ''' <summary>
    ''' Draws an item: its image (SelImage when selected), indented, then its text.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        ' The background is painted before the index check, so the area for index -1, which has no
        ' item, is still cleared.
        e.DrawBackground()
        If e.Index < 0 Then Return
        Dim item As VB6ComboItem = ComboItems(e.Index + 1)
        Dim x As Integer = e.Bounds.Left + item.Indentation * IndentationPixels
        ' Image and SelImage are passed unchanged to ListImages; when neither the key nor the
        ' image list is set, only the text is drawn.
        Dim image As Object = If((e.State And DrawItemState.Selected) <> 0, item.SelImage, item.Image)
        If image IsNot Nothing AndAlso m_ImageList IsNot Nothing Then
            Dim picture As Image = m_ImageList.ListImages(image).Picture
            ' The image is scaled to a square as tall as the row, and the text starts 2 pixels
            ' after it: with a height of 16 and Indentation 1, the image sits at Left+10 and the
            ' text at Left+28.
            e.Graphics.DrawImage(picture, x, e.Bounds.Top, e.Bounds.Height, e.Bounds.Height)
            x += e.Bounds.Height + 2
        End If
        Using br As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(item.Text, e.Font, br, x, e.Bounds.Top)
        End Using
    End Sub

    ''' <summary>
    ''' The position and size in the container's units, as designer code sets them.
    ''' </summary>
    Public Shadows Property Left As Single
        Get
            ' Left and Top pass False as the third argument, while Width and Height pass True;
            ' each getter and its setter use the same arguments, so a value read back matches the
            ' one set.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves the control; an omitted argument (Single.MinValue) keeps its value.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' left is always applied; the others change only when they are not Single.MinValue, so
        ' Move(100) changes only Left, and Single.MinValue itself can't be set this way.
        Me.Left = left
        If top <> Single.MinValue Then Me.Top = top
        If width <> Single.MinValue Then Me.Width = width
        If height <> Single.MinValue Then Me.Height = height
    End Sub

    Public Event Change As VB6EventHandler
    Public Shadows Event Click As VB6EventHandler
    Public Event Dropdown As VB6EventHandler

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' Change is raised on every text change, whether it comes from typing, from choosing an
        ' item or from code.
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As EventArgs)
        MyBase.OnSelectionChangeCommitted(e)
        ' SelectionChangeCommitted fires only when the user picks an item, so setting
        ' SelectedIndex or SelectedItem in code does not raise Click.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        ' Dropdown is raised as the list opens.
        VB6EventDispatcher.Raise(Me, "Dropdown")
    End Sub

End Class
