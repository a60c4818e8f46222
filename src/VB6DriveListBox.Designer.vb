Partial Class VB6DriveListBox
  Inherits System.Windows.Forms.ComboBox

  Private components As System.ComponentModel.IContainer
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VB6DriveListBox))
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.SuspendLayout()
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "Removable")
    Me.ImageList1.Images.SetKeyName(1, "Fixed")
    Me.ImageList1.Images.SetKeyName(2, "CDRom")
    Me.ImageList1.Images.SetKeyName(3, "Network")
    Me.ResumeLayout(False)

  End Sub

End Class
