' The main form, laid out in twips as a migrated form is: Add puts the text box's text in the
' list and greets it in the label.
Public Class MainForm
    Inherits VB6Form

    Friend WithEvents Text1 As New VB6TextBox()
    Friend WithEvents Command1 As New VB6CommandButton()
    Friend WithEvents List1 As New VB6ListBox()
    Friend WithEvents Label1 As New VB6Label()

    Public Sub New()
        Caption = "Hello VB6"
        Width = 5400
        Height = 4200
        Controls.AddRange(New Control() {Text1, Command1, List1, Label1})
        Text1.Move(240, 240, 3000, 360)
        Command1.Move(3480, 240, 1440, 360)
        List1.Move(240, 840, 4680, 1800)
        Label1.Move(240, 2880, 4680, 360)
        Text1.Text = "World"
        Command1.Caption = "&Add"
        Label1.Caption = "Type a name and press Add."
    End Sub

    Private Sub Command1_Click() Handles Command1.Click
        List1.AddItem(Text1.Text)
        Label1.Caption = "Hello, " & Text1.Text & "! (" & List1.ListCount & " in the list)"
    End Sub

End Class
