Imports DorteTia.VB6Library.Events

Public Class CommonControlTests

    Private Shared Function NewForm() As VB6Form
        Dim frm As New VB6Form()
        CType(frm, Form).Show()
        Return frm
    End Function

    Private Shared Function Square(ByVal c As Color) As Bitmap
        Dim bmp As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(c)
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub TreeViewNodesByRelationshipAndKey()
        Using frm As VB6Form = NewForm()
            Dim tree As New VB6TreeView()
            frm.Controls.Add(tree)
            Dim root As VB6Node = tree.Nodes.Add(, , "root", "Root")
            tree.Nodes.Add("root", MSComctlLib.TreeRelationshipConstants.tvwChild, "b", "B")
            tree.Nodes.Add("b", MSComctlLib.TreeRelationshipConstants.tvwPrevious, "a", "A")
            tree.Nodes.Add(root, MSComctlLib.TreeRelationshipConstants.tvwChild, "c", "C")
            Assert.Equal(4, tree.Nodes.Count)
            Assert.Equal(3, root.Children)
            Assert.Equal("A", root.Child.Text)
            Assert.Same(root, tree.Nodes("b").Parent)
            Assert.Equal("C", tree.Nodes("b").Next.Text)
            Assert.Equal(3S, tree.Nodes("a").Index)
            Assert.Equal(35602, LanguageTests.ErrorNumber(Sub() tree.Nodes.Add(, , "A", "dup")))
            Assert.Equal(35601, LanguageTests.ErrorNumber(Sub() tree.Nodes.Add("none", MSComctlLib.TreeRelationshipConstants.tvwChild, "x", "X")))
            Dim clicked As VB6Node = Nothing
            AddHandler tree.NodeClick, Sub(node As VB6Node) clicked = node
            tree.SelectedItem = tree.Nodes("c")
            Assert.Same(tree.Nodes("c"), tree.SelectedItem)
            tree.Nodes.Remove("root")
            Assert.Equal(0, tree.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ListViewItemsColumnsAndEvents()
        Using frm As VB6Form = NewForm()
            Dim lv As New VB6ListView()
            frm.Controls.Add(lv)
            lv.EndInit()
            lv.View = MSComctlLib.ListViewConstants.lvwReport
            lv.ColumnHeaders.Add(, "name", "Name")
            lv.ColumnHeaders.Add(, "age", "Age")
            Dim ann As VB6ListItem = lv.ListItems.Add(, "ann", "Ann")
            ann.SubItems(1) = "30"
            lv.ListItems.Add(1, "bob", "Bob")
            Assert.Equal(2, lv.ListItems.Count)
            Assert.Equal("Bob", lv.ListItems(1).Text)
            Assert.Equal(2S, ann.Index)
            Assert.Equal("30", lv.ListItems("ann").SubItems(1))
            Assert.Same(ann, lv.SelectedItem)
            Dim clicked As New List(Of String)
            AddHandler lv.ItemClick, Sub(item As VB6ListItem) clicked.Add(item.Key)
            lv.ListView.Items(0).Selected = True
            Assert.Equal({"bob"}, clicked.ToArray())
            Assert.Equal(35600, LanguageTests.ErrorNumber(Sub() lv.ListItems.Remove(5)))
            lv.ListItems.Remove("bob")
            Assert.Equal(1S, ann.Index)
        End Using
    End Sub

    <Fact>
    Public Sub ImageListGivesTreeNodesTheirImages()
        Using frm As VB6Form = NewForm()
            Dim images As New VB6ImageList()
            images.ListImages.Add(, "red", Square(Color.Red))
            images.ListImages.Add(, "blue", Square(Color.Blue))
            Assert.Equal(2, images.ListImages.Count)
            Assert.Equal(2S, images.ListImages("blue").Index)
            Dim tree As New VB6TreeView()
            frm.Controls.Add(tree)
            tree.ImageList = images
            Dim node As VB6Node = tree.Nodes.Add(, , "n", "Node", "blue")
            Assert.Equal("blue", node.Object.ImageKey)
            node.Image = 1
            Assert.Equal(0, node.Object.ImageIndex)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarButtonsRaiseButtonClick()
        Using frm As VB6Form = NewForm()
            Dim bar As New VB6Toolbar()
            frm.Controls.Add(bar)
            bar.EndInit()
            Dim open As VB6Button = bar.Buttons.Add(, "open", "Open")
            Dim bold As VB6Button = bar.Buttons.Add(, "bold", "Bold", MSComctlLib.ButtonStyleConstants.tbrCheck)
            Dim clicked As New List(Of String)
            AddHandler bar.ButtonClick, Sub(b As VB6Button) clicked.Add(b.Key)
            open.Object.PerformClick()
            bold.Object.PerformClick()
            Assert.Equal({"open", "bold"}, clicked.ToArray())
            Assert.Equal(MSComctlLib.ValueConstants.tbrPressed, bold.Value)
            Assert.Equal(2, bar.Buttons.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarPanelsAndTabStripTabs()
        Using frm As VB6Form = NewForm()
            Dim status As New VB6StatusBar()
            frm.Controls.Add(status)
            status.EndInit()
            Dim panel As VB6Panel = status.Panels.Add(, "msg", "Ready")
            Assert.Equal("Ready", status.Panels("msg").Text)
            Dim clickedPanel As VB6Panel = Nothing
            AddHandler status.PanelClick, Sub(p As VB6Panel) clickedPanel = p
            panel.Object.PerformClick()
            Assert.Same(panel, clickedPanel)

            Dim tabs As New VB6TabStrip()
            frm.Controls.Add(tabs)
            tabs.Tabs.Add(, "one", "One")
            tabs.Tabs.Add(, "two", "Two")
            Dim clicks As Integer = 0
            AddHandler tabs.Click, Sub() clicks += 1
            tabs.SelectedItem = tabs.Tabs("two")
            Assert.Equal(2S, tabs.SelectedItem.Index)
            Assert.True(clicks > 0)
        End Using
    End Sub

End Class
