Imports DorteTia.VB6Library.Events

Public Class CommonControlTests

    ''' <summary>
    ''' Show is called through Form, so the WinForms method runs rather than any member VB6Form
    ''' declares under that name. Showing the form creates the window handles that the selection
    ''' events and sent messages need.
    ''' </summary>
    Private Shared Function NewForm() As VB6Form
        Dim frm As New VB6Form()
        CType(frm, Form).Show()
        Return frm
    End Function

    ''' <summary>
    ''' The bitmap is 16 by 16 and one colour, so a test can find that exact colour in a rendered
    ''' control or tell images apart by it.
    ''' </summary>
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
            ' tvwPrevious puts A just ahead of B, and C is added last. Root's children therefore
            ' run A, B, C, so Root.Child is A and B.Next is C.
            tree.Nodes.Add("b", MSComctlLib.TreeRelationshipConstants.tvwPrevious, "a", "A")
            tree.Nodes.Add(root, MSComctlLib.TreeRelationshipConstants.tvwChild, "c", "C")
            Assert.Equal(4, tree.Nodes.Count)
            Assert.Equal(3, root.Children)
            Assert.Equal("A", root.Child.Text)
            Assert.Same(root, tree.Nodes("b").Parent)
            Assert.Equal("C", tree.Nodes("b").Next.Text)
            ' Index follows the order of adding (root 1, b 2, a 3), not the node's place among its
            ' siblings.
            Assert.Equal(3S, tree.Nodes("a").Index)
            ' "A" differs only in case from the existing key "a" and is refused with 35602, so
            ' keys compare without regard to case.
            Assert.Equal(35602, LanguageTests.ErrorNumber(Sub() tree.Nodes.Add(, , "A", "dup")))
            ' A relative key that names no node raises 35601.
            Assert.Equal(35601, LanguageTests.ErrorNumber(Sub() tree.Nodes.Add("none", MSComctlLib.TreeRelationshipConstants.tvwChild, "x", "X")))
            Dim clicked As VB6Node = Nothing
            AddHandler tree.NodeClick, Sub(node As VB6Node) clicked = node
            tree.SelectedItem = tree.Nodes("c")
            Assert.Same(tree.Nodes("c"), tree.SelectedItem)
            ' Removing Root takes its three children with it, which leaves no nodes at all.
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
            Assert.Equal(0F, lv.ColumnHeaders(1).Left)
            ' Column headers are laid end to end: the first starts at 0 and the second where the
            ' first one's width ends.
            Assert.Equal(lv.ColumnHeaders(1).Width, lv.ColumnHeaders(2).Left)
            Dim ann As VB6ListItem = lv.ListItems.Add(, "ann", "Ann")
            ann.SubItems(1) = "30"
            ' Bob is inserted at position 1, ahead of Ann, so Ann's Index moves from 1 to 2. The
            ' selection still stays on Ann.
            lv.ListItems.Add(1, "bob", "Bob")
            Assert.Equal(2, lv.ListItems.Count)
            Assert.Equal("Bob", lv.ListItems(1).Text)
            Assert.Equal(2S, ann.Index)
            Assert.Equal("30", lv.ListItems("ann").SubItems(1))
            Assert.Same(ann, lv.SelectedItem)
            Dim clicked As New List(Of String)
            AddHandler lv.ItemClick, Sub(item As VB6ListItem) clicked.Add(item.Key)
            ' The WinForms ListView counts from 0, so item 0 is Bob. Selecting it raises ItemClick
            ' exactly once, with Bob's key.
            lv.ListView.Items(0).Selected = True
            Assert.Equal({"bob"}, clicked.ToArray())
            ' A partial text match on "an" finds Ann. The next search looks in sub-items, where
            ' Ann's first sub-item holds "30".
            Assert.Same(ann, lv.FindItem("an", MSComctlLib.ListFindItemWhereConstants.lvwText, , MSComctlLib.ListFindItemHowConstants.lvwPartial))
            Assert.Same(ann, lv.FindItem("30", MSComctlLib.ListFindItemWhereConstants.lvwSubItem))
            ' The search starts at item 2, past Bob at 1, so it finds nothing.
            Assert.Null(lv.FindItem("Bob", , 2))
            ' Only two items exist, so index 5 is refused with 35600.
            Assert.Equal(35600, LanguageTests.ErrorNumber(Sub() lv.ListItems.Remove(5)))
            lv.ListItems.Remove("bob")
            ' Removing Bob renumbers the items, and Ann's Index drops back to 1.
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
            ' List images count from 1, so blue, added second, is 2.
            Assert.Equal(2S, images.ListImages("blue").Index)
            ' The ImageList's own images follow an insert in front, a removal and a clear.
            images.ListImages.Add(1, "green", Square(Color.Green))
            Assert.Equal({"green", "red", "blue"}, images.ImageList.Images.Keys.Cast(Of String)().ToArray())
            images.ListImages.Remove("red")
            Assert.Equal({"green", "blue"}, images.ImageList.Images.Keys.Cast(Of String)().ToArray())
            Dim tree As New VB6TreeView()
            frm.Controls.Add(tree)
            tree.ImageList = images
            ' The fifth argument names the image by key, and the node's TreeNode is given that
            ' same key.
            Dim node As VB6Node = tree.Nodes.Add(, , "n", "Node", "blue")
            Assert.Equal("blue", node.Object.ImageKey)
            ' After red's removal, image 1 is green, the first list image. It maps to the
            ' TreeNode's zero-based ImageIndex 0.
            node.Image = 1
            Assert.Equal(0, node.Object.ImageIndex)
            images.ListImages.Clear()
            Assert.Equal(0, images.ImageList.Images.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarButtonsRaiseButtonClick()
        Using frm As VB6Form = NewForm()
            Dim bar As New VB6Toolbar()
            ' Designer code sets the saved button size, smaller than picture and caption need.
            bar.ButtonWidth = 1050
            bar.ButtonHeight = 390
            frm.Controls.Add(bar)
            bar.EndInit()
            Dim images As New VB6ImageList()
            images.ListImages.Add(, "red", Square(Color.Red))
            images.ListImages.Add(, "blue", Square(Color.Blue))
            bar.ImageList = images
            ' Open takes its picture by key ("red") and Bold by index 2 ("blue"), so the capture
            ' below must find both colours.
            Dim open As VB6Button = bar.Buttons.Add(, "open", "Open", , "red")
            Dim bold As VB6Button = bar.Buttons.Add(, "bold", "Bold", MSComctlLib.ButtonStyleConstants.tbrCheck, 2)
            ' The buttons show their pictures.
            Using shot As New Bitmap(bar.ToolStrip.Width, bar.ToolStrip.Height)
                ' The strip is drawn into a bitmap of its own size, and every pixel's colour is
                ' gathered. A button whose picture did not fit would leave its colour out.
                bar.ToolStrip.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                Dim colours As New HashSet(Of Integer)
                For x As Integer = 0 To shot.Width - 1
                    For y As Integer = 0 To shot.Height - 1
                        colours.Add(shot.GetPixel(x, y).ToArgb())
                    Next
                Next
                Assert.Contains(Color.Red.ToArgb(), colours)
                Assert.Contains(Color.Blue.ToArgb(), colours)
            End Using
            Dim clicked As New List(Of String)
            AddHandler bar.ButtonClick, Sub(b As VB6Button) clicked.Add(b.Key)
            ' Clicking the buttons' WinForms items raises ButtonClick in the order of the clicks.
            open.Object.PerformClick()
            bold.Object.PerformClick()
            Assert.Equal({"open", "bold"}, clicked.ToArray())
            ' Bold is a tbrCheck button, so one click leaves it pressed.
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
            ' Clicking the panel's WinForms item raises PanelClick with the very same VB6Panel
            ' object.
            panel.Object.PerformClick()
            Assert.Same(panel, clickedPanel)

            Dim tabs As New VB6TabStrip()
            frm.Controls.Add(tabs)
            tabs.Tabs.Add(, "one", "One")
            tabs.Tabs.Add(, "two", "Two")
            Dim clicks As Integer = 0
            AddHandler tabs.Click, Sub() clicks += 1
            ' Selecting a tab from code also raises Click. The test asks only for at least one
            ' Click, not an exact count.
            tabs.SelectedItem = tabs.Tabs("two")
            ' Tab indexes count from 1, so the second tab is 2.
            Assert.Equal(2S, tabs.SelectedItem.Index)
            Assert.True(clicks > 0)
        End Using
    End Sub

    <Fact>
    Public Sub SSTabMovesTheControlsOfInactiveTabsOutOfSight()
        Using frm As VB6Form = NewForm()
            Dim ss As New VB6SSTab()
            frm.Controls.Add(ss)
            ss.Tabs = 2
            Dim onFirst As New Button() With {.Left = 10}
            Dim onSecond As New Button() With {.Left = 10}
            ss.TabPages(0).Controls.Add(onFirst)
            ss.TabPages(1).Controls.Add(onSecond)
            ' After EndInit only the active tab 0's button keeps its Left of 10. Tab 1's button is
            ' moved far to the left, below -1000, out of sight.
            ss.EndInit()
            Assert.Equal(10, onFirst.Left)
            Assert.True(onSecond.Left < -1000)
            Dim previous As New List(Of Short)
            AddHandler ss.Click, Sub(ByRef previousTab As Short) previous.Add(previousTab)
            ' Switching to tab 1 swaps the two: its button returns to 10 and tab 0's button moves
            ' off to the left.
            ss.Tab = 1
            Assert.Equal(10, onSecond.Left)
            Assert.True(onFirst.Left < -1000)
            ' Tab 7 lies past the last tab, 1, and raises 380.
            Assert.Equal(380, LanguageTests.ErrorNumber(Sub() ss.Tab = 7))
            ' Click passed the previous tab, 0, once, for the switch to tab 1. Neither EndInit nor
            ' the refused 7 raised it.
            Assert.Equal({0S}, previous.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SliderAndProgressBarKeepTheirRange()
        Using frm As VB6Form = NewForm()
            Dim slider As New VB6Slider()
            Dim progress As New VB6ProgressBar()
            frm.Controls.AddRange(New Control() {slider, progress})
            slider.Min = 0
            slider.Max = 10
            slider.Value = 7
            Assert.Equal(7, slider.Value)
            ' Lowering Max below the current value pulls Value down with it, so 7 becomes 5.
            slider.Max = 5
            Assert.Equal(5, slider.Value)
            ' Keys move the slider: Scroll, then Change, each time.
            Dim events As New List(Of String)
            AddHandler slider.Scroll, Sub() events.Add("Scroll")
            AddHandler slider.Change, Sub() events.Add("Change")
            ' Value is reset to 0 and any events that raises are cleared, so only the three keys
            ' are counted.
            slider.Value = 0
            events.Clear()
            For Each key As Keys In {Keys.Right, Keys.Right, Keys.Up}
                ' &H100 is the Windows key-down message. Right moves 0 to 1 and then to 2, and Up
                ' moves back to 1, so each key gives one Scroll and one Change.
                ControlTests.SendMessage(slider, &H100, New IntPtr(key), IntPtr.Zero)
            Next
            Assert.Equal(1, slider.Value)
            Assert.Equal(3, events.Where(Function(n) n = "Change").Count())
            Assert.Equal(3, events.Where(Function(n) n = "Scroll").Count())
            progress.Max = 200
            progress.Value = 50
            Assert.Equal(50.0F, progress.Value)
            ' 500 is above Max 200. The test requires some error but not a particular number.
            Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() progress.Value = 500))
        End Using
    End Sub

    <Fact>
    Public Sub PictureClipCutsCells()
        Dim clip As New VB6PictureClip()
        Dim picture As New Bitmap(40, 20)
        Using g As Graphics = Graphics.FromImage(picture)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Red, 30, 10, 10, 10)
        End Using
        clip.Picture = picture
        clip.Cols = 4
        clip.Rows = 2
        ' Four columns by two rows cut the 40 by 20 picture into 10 by 10 cells, numbered row by
        ' row from 0. Cell 7 is row 1, column 3, which covers x 30 to 39 and y 10 to 19: exactly
        ' the red square.
        Dim cell As Bitmap = CType(clip.GraphicCell(7), Bitmap)
        Assert.Equal(New Size(10, 10), cell.Size)
        Assert.Equal(Color.Red.ToArgb(), cell.GetPixel(5, 5).ToArgb())
        ' Cell 0 is the top-left corner, which is all white.
        Assert.Equal(Color.White.ToArgb(), CType(clip.GraphicCell(0), Bitmap).GetPixel(5, 5).ToArgb())
    End Sub

    <Fact>
    Public Sub DatePickerAndImageCombo()
        Using frm As VB6Form = NewForm()
            Dim picker As New VB6DTPicker()
            Dim combo As New VB6ImageCombo()
            frm.Controls.AddRange(New Control() {picker, combo})
            Dim changes As Integer = 0
            AddHandler picker.Change, Sub() changes += 1
            picker.Value = #3/15/2024#
            Assert.Equal(#3/15/2024#, CDate(picker.Value))
            ' Setting Value from code raises Change, and at least one Change is required.
            Assert.True(changes > 0)

            Dim images As New VB6ImageList()
            images.ListImages.Add(, "red", Square(Color.Red))
            combo.ImageList = images
            ' Only the image key "red" is passed, yet SelImage reads back that same key.
            Assert.Equal("red", combo.ComboItems.Add(, "a", "Apple", "red").SelImage)
            combo.ComboItems.Add(, "b", "Berry")
            combo.Move(120, 240, 1500)
            ' Move takes twips: 120 and 240 become 8 and 16 pixels, at 15 twips a pixel. Width
            ' still reads back in twips, as 1500.
            Assert.Equal(New Point(8, 16), combo.Location)
            Assert.Equal(1500.0F, combo.Width)
            combo.SelectedItem = combo.ComboItems("b")
            ' Selecting an item from code puts its text in the combo, and its one-based Index is
            ' 2.
            Assert.Equal("Berry", combo.Text)
            Assert.Equal(2S, combo.SelectedItem.Index)
        End Using
    End Sub

    <Fact>
    Public Sub UpDownWritesItsValueToTheBuddy()
        Using frm As VB6Form = NewForm()
            Dim txt As New VB6TextBox() With {.Name = "Text1"}
            Dim upDown As New VB6UpDown()
            ' The properties are set between BeginInit and EndInit, in designer order. The buddy
            ' is given as a string, "Text1", which is the Name set on the text box.
            CType(upDown, ComponentModel.ISupportInitialize).BeginInit()
            frm.Controls.AddRange(New Control() {txt, upDown})
            upDown.BuddyControl = "Text1"
            upDown.SyncBuddy = True
            upDown.Max = 10
            CType(upDown, ComponentModel.ISupportInitialize).EndInit()
            Dim changes As Integer = 0
            AddHandler upDown.Change, Sub() changes += 1
            upDown.Value = 5
            ' With SyncBuddy on, setting Value writes it into the buddy's text and raises Change
            ' exactly once.
            Assert.Equal("5", txt.Text)
            Assert.Equal(1, changes)
            ' The link also runs the other way: putting 7 into the buddy's text moves Value to 7.
            txt.Text = "7"
            Assert.Equal(7, upDown.Value)
            ' 11 is above Max 10 and raises 380.
            Assert.Equal(380, LanguageTests.ErrorNumber(Sub() upDown.Value = 11))
        End Using
    End Sub

End Class
