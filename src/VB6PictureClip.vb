' Emulates a picture-clip control that holds one source image and cuts pieces out of it as new
' bitmaps. The image lives in the inner picSource box. The grid defined by Rows and Cols gives the
' cell size, and both GraphicCell (grid cells in row-major order) and Clip (an arbitrary
' ClipX/ClipY/ClipWidth/ClipHeight rectangle) go through GetCellPicture. That method optionally
' scales the output to StretchX/StretchY. Setters report out-of-range values through VB6Errors
' instead of storing them. Position and size properties convert between VB6 units and pixels
' through VB6Utils.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Interop

''' <summary>
''' Emulates a VB6 PictureClip control.
''' </summary>
<VB6Object("PicClip.PictureClip", DefaultMember:="", IgnoreMembers:="Picture")>
Partial Public Class VB6PictureClip
  Inherits UserControl
  Implements IVB6Control

  Public Sub New()
    InitializeComponent()
    ' The control is hidden from construction on, so it only acts as an image source for the cells
    ' it cuts.
    MyBase.Visible = False
  End Sub

#Region "VB6 Properties"

  ''' <summary>
  ''' ClipX, ClipY, ClipWidth and ClipHeight give the source rectangle, in pixels, that Clip copies.
  ''' All start at 0, so Clip reports an error until width and height are set.
  ''' </summary>
  Private m_ClipHeight As Int16 = 0

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property ClipHeight As Int16
    Get
      Return m_ClipHeight
    End Get
    Set(ByVal Value As Int16)
      ' The field is assigned only in the Else branch, so a rejected value never replaces the
      ' stored one. The same pattern applies to every setter below.
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_ClipHeight = Value
      End If
    End Set
  End Property

  Private m_ClipWidth As Int16 = 0

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property ClipWidth As Int16
    Get
      Return m_ClipWidth
    End Get
    Set(ByVal Value As Int16)
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_ClipWidth = Value
      End If
    End Set
  End Property

  Private m_ClipX As Int16 = 0

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property ClipX As Int16
    Get
      Return m_ClipX
    End Get
    Set(ByVal Value As Int16)
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_ClipX = Value
      End If
    End Set
  End Property

  Private m_ClipY As Int16 = 0

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property ClipY As Int16
    Get
      Return m_ClipY
    End Get
    Set(ByVal Value As Int16)
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_ClipY = Value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Cols and Rows must be at least 1. This keeps the integer divisions in CellWidth and
  ''' CellHeight, and the Mod and division in GraphicCell, away from a zero divisor.
  ''' </summary>
  Private m_Cols As Int16 = 1

  <CategoryAttribute("Appearance")>
  <DefaultValueAttribute(CShort(1))>
  Public Property Cols As Int16
    Get
      Return m_Cols
    End Get
    Set(ByVal Value As Int16)
      If Value < 1 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_Cols = Value
      End If
    End Set
  End Property

  Private m_Rows As Int16 = 1

  <DefaultValue(CShort(1))>
  <CategoryAttribute("Appearance")>
  Public Property Rows As Int16
    Get
      Return m_Rows
    End Get
    Set(ByVal Value As Int16)
      If Value < 1 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_Rows = Value
      End If
    End Set
  End Property

  ''' <summary>
  ''' A StretchX or StretchY of 0 means no scaling. A positive value becomes the output width or
  ''' height in GetCellPicture.
  ''' </summary>
  Private m_StretchX As Int16 = 0

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property StretchX As Int16
    Get
      Return m_StretchX
    End Get
    Set(ByVal Value As Int16)
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_StretchX = Value
      End If
    End Set
  End Property

  Private m_StretchY As Int16 = 0

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Property StretchY As Int16
    Get
      Return m_StretchY
    End Get
    Set(ByVal Value As Int16)
      If Value < 0 Then
        VB6Errors.InvalidPropertyValue(Nothing)
      Else
        m_StretchY = Value
      End If
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public ReadOnly Property Clip As Image
    Get
      ' The check looks at the source size only, so zero width or height is reported even when a
      ' positive StretchX or StretchY would set the output size.
      If (ClipHeight <= 0) OrElse (ClipWidth <= 0) Then VB6Errors.InvalidPropertyValue(Nothing)
      Return GetCellPicture(ClipX, ClipY, ClipWidth, ClipHeight)
    End Get
  End Property

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property CellWidth As Int16
    Get
      If (Picture Is Nothing) OrElse (Cols <= 0) Then Return 0
      ' The \ operator divides as integers and truncates. For example, 100 px over
      ' 3 columns gives 33, and 10 px over 4 gives 2, so cells need not cover the whole picture.
      Return CShort(Picture.Width \ Cols)
    End Get
  End Property

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property CellHeight As Int16
    Get
      If (Picture Is Nothing) OrElse (Rows <= 0) Then Return 0
      Return CShort(Picture.Height \ Rows)
    End Get
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Default Public ReadOnly Property GraphicCell(ByVal index As Int16) As Image
    Get
      Dim row As Int32
      Dim col As Int32
      Dim x As Int32, y As Int32
      ' Valid indexes run from 0 to Cols*Rows-1. For example, 3 columns and 2 rows give 0 to 5.
      If (index < 0) OrElse (index > Cols * Rows - 1) Then Err.Raise(32006, , "Bad GraphicCell index")
      ' Cells are numbered row by row. With Cols = 3 and index 4, row = Ceiling(5/3) = 2 and col =
      ' 5 Mod 3 = 2. With index 5, 6 Mod 3 = 0 becomes col 3, the last column.
      row = CInt(Math.Ceiling((index + 1) / Cols))
      col = (index + 1) Mod Cols
      If col = 0 Then col = Cols
      ' The offsets are whole-cell multiples. With a 33x20 cell, row 2 col 2 starts at x = 33, y =
      ' 20.
      x = (col - 1) * CellWidth : y = (row - 1) * CellHeight
      Return GetCellPicture(x, y, CellWidth, CellHeight)
    End Get
  End Property

  ''' <summary>
  ''' Draws the source rectangle (x, y, cwidth, cheight) of Picture into a new bitmap of the output
  ''' size, and DrawImage does any scaling. Each call returns a fresh Bitmap that the caller is
  ''' responsible for disposing.
  ''' </summary>
  Private Function GetCellPicture(ByVal x As Int32, ByVal y As Int32, ByVal cwidth As Int32, ByVal cheight As Int32) As Image
    Dim oBmp As Bitmap
    Dim oWidth As Int32
    Dim oHeight As Int32
    ' For example, a 33x20 cell with StretchX = 66 and StretchY = 0 produces a 66x20 bitmap,
    ' stretched to twice its width.
    oWidth = Functions.IIF(Of Int32)(StretchX > 0, StretchX, cwidth)
    oHeight = Functions.IIF(Of Int32)(StretchY > 0, StretchY, cheight)
    oBmp = New Bitmap(oWidth, oHeight)
    Using g As Graphics = Graphics.FromImage(oBmp)
      g.DrawImage(Picture, New Rectangle(0, 0, oWidth, oHeight), x, y, cwidth, cheight, GraphicsUnit.Pixel)
    End Using
    Return oBmp
  End Function

  <LocalizableAttribute(True)>
  <CategoryAttribute("Appearance")>
  <DefaultValueAttribute(GetType(Image), CType(Nothing, String))>
  Public Property Picture As Image
    Get
      ' The image is stored only in picSource. This control keeps no copy, so CellWidth,
      ' CellHeight and GetCellPicture always read the current picSource image.
      Return Me.picSource.Image
    End Get
    Set(ByVal Value As Image)
      Me.picSource.Image = Value
    End Set
  End Property

  Private Sub picSource_Resize(sender As Object, e As EventArgs) Handles picSource.Resize
    ' Keeps this control the same pixel size as picSource whenever picSource changes size.
    Me.Size = New System.Drawing.Size(Me.picSource.Width, Me.picSource.Height)
  End Sub

#End Region

#Region "IVB6Control Members"

  ''' <summary>
  ''' Name, Index, Container and Parent shadow the Windows Forms members so the IVB6Component and
  ''' IVB6Control interfaces see VB6-style values supplied by VB6Utils.
  ''' </summary>
  Public Shadows Property Name As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Shadows Property Container As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ''' <summary>
  ''' Left, Top, Width and Height read and write in VB6 units. The True flag passed by Width and
  ''' Height marks a size rather than a position in the VB6Utils conversions.
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Shadows Property Left As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Shadows Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Shadows Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  Public Shadows Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' Single.MinValue marks an omitted argument, so passing it explicitly acts like omitting it.
  ''' Omitted values take their current ones through the converting properties. All four values are
  ''' then converted back to pixels and applied in one SetBounds call.
  ''' </summary>
  Public Sub Move(ByVal newLeft As Single, Optional ByVal newTop As Single = Single.MinValue, Optional ByVal newWidth As Single = Single.MinValue, Optional ByVal newHeight As Single = Single.MinValue)
    If newTop = Single.MinValue Then newTop = Top
    If newWidth = Single.MinValue Then newWidth = Width
    If newHeight = Single.MinValue Then newHeight = Height
    Me.SetBounds(VB6Utils.ToPixelX(Me, newLeft, False), VB6Utils.ToPixelY(Me, newTop, False, False), VB6Utils.ToPixelX(Me, newWidth, True), VB6Utils.ToPixelY(Me, newHeight, True, False))
  End Sub

  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    ' Only 0 brings the control to the front. Any other value sends it to the back.
    If position = 0 Then
      Me.BringToFront()
    Else
      Me.SendToBack()
    End If
  End Sub

  <BrowsableAttribute(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property hWnd As Integer
    Get
      ' Reading Handle makes Windows Forms create the window handle if it does not exist yet.
      Return Me.Handle.ToInt32()
    End Get
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <BrowsableAttribute(False)>
  <VB6Annotation(WarningID:=VB6WarningID.Object)>
  <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
  Public ReadOnly Property [Object] As Object
    Get
      ' The property returns the control itself, not a separate wrapped object.
      Return Me
    End Get
  End Property

#End Region

End Class
