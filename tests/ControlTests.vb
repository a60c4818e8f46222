Imports System.IO

''' <summary>
''' Each test builds controls on a form, drives them through properties or simulated mouse messages,
''' and checks the values and the events they raise.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' Showing the form first gives it and its children window handles. Callers dispose it with
    ''' Using. The hidden-label case builds its form directly because it must change the label
    ''' before Show.
    ''' </summary>
    Private Shared Function NewForm() As VB6Form
        Dim frm As New VB6Form()
        CType(frm, Form).Show()
        Return frm
    End Function

    <Fact>
    Public Sub TextBoxSelectionChangeAndKeyPress()
        Using frm As VB6Form = NewForm()
            Dim txt As New VB6TextBox()
            frm.Controls.Add(txt)
            Dim changes As Integer = 0
            AddHandler txt.Change, Sub() changes += 1
            ' keyAscii is passed ByRef, so the upper-cased code the handler writes back is what
            ' the control keeps.
            AddHandler txt.KeyPress, Sub(ByRef keyAscii As Short) keyAscii = CShort(Asc(UCase(ChrW(keyAscii))))
            txt.Text = "hello world"
            ' A single Text assignment must raise Change exactly once.
            Assert.Equal(1, changes)
            ' In "hello world", start 6 with length 5 covers characters 6 to 10, which is "world".
            ' SelText then replaces only that span.
            txt.SelStart = 6
            txt.SelLength = 5
            Assert.Equal("world", txt.SelText)
            txt.SelText = "there"
            Assert.Equal("hello there", txt.Text)
            Dim e As New KeyPressEventArgs("q"c)
            ' The dispatch runs the KeyPress handlers on e, so 'q' comes back in KeyChar as 'Q'.
            VB6Utils.DispatchKeyPressEvent(txt, e)
            Assert.Equal("Q"c, e.KeyChar)
            ' ValidateControls validates the active control; a Cancel raises 380.
            AddHandler txt.Validate, Sub(ByRef cancel As Boolean) cancel = (txt.Text = "")
            CType(frm, Form).ActiveControl = txt
            ' The first call passes because Text is still "hello there". After Text is cleared,
            ' the handler sets cancel.
            frm.ValidateControls()
            txt.Text = ""
            Assert.Equal(380, LanguageTests.ErrorNumber(Sub() frm.ValidateControls()))
        End Using
    End Sub

    <Fact>
    Public Sub LabelCheckBoxAndOptionButtons()
        Using frm As VB6Form = NewForm()
            Dim lbl As New VB6Label()
            Dim chk As New VB6CheckBox()
            Dim frame As New VB6Frame()
            Dim opt1 As New VB6OptionButton()
            Dim opt2 As New VB6OptionButton()
            frm.Controls.AddRange(New Control() {lbl, chk, frame})
            ' Both option buttons sit in the same frame, which makes them one exclusive group.
            frame.Controls.AddRange(New Control() {opt1, opt2})
            lbl.Caption = "Name:"
            Assert.Equal("Name:", lbl.Text)
            Dim clicks As Integer = 0
            AddHandler chk.Click, Sub() clicks += 1
            ' Setting Value in code raises Click, once.
            chk.Value = VBRUN.CheckBoxConstants.vbChecked
            Assert.Equal(1, clicks)
            Assert.Equal(CheckState.Checked, chk.CheckState)
            opt1.Value = True
            opt2.Value = True
            Assert.False(opt1.Value)
            Assert.True(opt2.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ListBoxItemsAndErrors()
        Using frm As VB6Form = NewForm()
            Dim lst As New VB6ListBox()
            frm.Controls.Add(lst)
            lst.AddItem("b")
            ' Inserting at index 0 places "a" before "b", so NewIndex is 0 and index 1 now refers
            ' to "b".
            lst.AddItem("a", 0)
            Assert.Equal(0S, lst.NewIndex)
            lst.ItemData(1) = 42
            Assert.Equal(2, lst.ListCount)
            Assert.Equal("a", lst.List(0))
            Assert.Equal(42, lst.ItemData(1))
            lst.ListIndex = 1
            Assert.Equal("b", lst.Text)
            ' Only indexes 0 and 1 exist, so 5 must raise some error.
            Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() lst.ListIndex = 5))
            Dim clicks As Integer = 0
            AddHandler lst.Click, Sub() clicks += 1
            ' RemoveItem raises no Click. ItemData moves with its item, so "b", now at index 0,
            ' keeps 42.
            lst.RemoveItem(0)
            Assert.Equal(0, clicks)
            Assert.Equal(1, lst.ListCount)
            Assert.Equal(42, lst.ItemData(0))
            ' A list of check boxes counts its checked items as selected.
            Dim checks As New VB6CheckedListBox()
            frm.Controls.Add(checks)
            checks.AddItem("x")
            checks.AddItem("y")
            checks.AddItem("z")
            ' SelCount counts checked items, so checking 0 and 2 gives 2.
            checks.Selected(0) = True
            checks.Selected(2) = True
            Assert.Equal(2, checks.SelCount)
        End Using
    End Sub

    <Fact>
    Public Sub ScrollBarValueAndChange()
        Using frm As VB6Form = NewForm()
            Dim bar As New VB6HScrollBar()
            frm.Controls.Add(bar)
            bar.Min = 10
            bar.Max = 20
            Dim changes As Integer = 0
            AddHandler bar.Change, Sub() changes += 1
            bar.Value = 15
            Assert.Equal(15S, bar.Value)
            Assert.Equal(1, changes)
            ' 25 lies outside 10..20, so the assignment raises.
            Assert.NotEqual(0, LanguageTests.ErrorNumber(Sub() bar.Value = 25))
            ' A click on an arrow or on the track changes the value: Change, not Scroll.
            Dim scrolls As Integer = 0
            AddHandler bar.Scroll, Sub() scrolls += 1
            ' On a 200-pixel bar, x 195 lies at the right end and x 30 near the left, on the track
            ' to the left of a thumb near the middle value. This moves the value up one step to
            ' 16, then down.
            CType(bar, Control).Size = New Size(200, 17)
            ClickAt(bar, 195, 8)
            Assert.Equal(16S, bar.Value)
            ClickAt(bar, 30, 8)
            Assert.True(bar.Value < 16S)
            ' Change count: 1 from setting Value to 15, plus 1 for each of the two clicks, gives
            ' 3.
            Assert.Equal(3, changes)
            Assert.Equal(0, scrolls)
            ' Dragging the thumb raises Scroll; its release, Change.
            bar.Value = 10
            ' Setting Value just raised Change, so the count restarts here to isolate the drag.
            changes = 0
            ' With Value at Min, the thumb starts just right of the left arrow. x 22 grabs it, and
            ' the drag ends at x 100 without releasing the button.
            DragThumb(bar, New Point(22, 8), New Point(100, 8))
            Assert.True(scrolls > 0)
            Assert.Equal(0, changes)
            ' The release at the drag's end point: lParam is (8 << 16) Or 100 = 524388.
            SendMessage(bar, &H202, IntPtr.Zero, New IntPtr((8 << 16) Or 100))
            Assert.True(bar.Value > 10S)
            Assert.Equal(1, changes)
            ' With Min above Max, a short drag from Min's end reads a value near Min, in Scroll
            ' too, and Change comes with the release alone; so for a vertical bar.
            bar.Min = 20
            bar.Max = 10
            bar.Value = 20
            Dim seen As New List(Of Short)
            AddHandler bar.Scroll, Sub() seen.Add(bar.Value)
            changes = 0
            DragThumb(bar, New Point(22, 8), New Point(60, 8))
            Assert.Equal(0, changes)
            ' The last Scroll handler call saw the same Value the bar ends with, so Scroll reports
            ' the dragged value and not a stale one.
            Assert.Equal(bar.Value, seen.Last())
            ' A 38-pixel drag from the Min end must land between 16 and 19, moving from 20 toward
            ' 10.
            Assert.InRange(bar.Value, 16S, 19S)
            Dim vbar As New VB6VScrollBar()
            frm.Controls.Add(vbar)
            CType(vbar, Control).Size = New Size(17, 200)
            vbar.Min = 20
            vbar.Max = 10
            vbar.Value = 20
            Dim vseen As New List(Of Short)
            AddHandler vbar.Scroll, Sub() vseen.Add(vbar.Value)
            ' Only this vertical bar's Change handler adds to the reset counter here, so 0 means
            ' its drag alone raised no Change.
            AddHandler vbar.Change, Sub() changes += 1
            DragThumb(vbar, New Point(8, 22), New Point(8, 60))
            Assert.Equal(0, changes)
            Assert.Equal(vbar.Value, vseen.Last())
            Assert.InRange(vbar.Value, 16S, 19S)
        End Using
    End Sub

    ''' <summary>
    ''' Presses the left mouse button on a bar's thumb and drags it to another point.
    ''' </summary>
    Friend Shared Sub DragThumb(ByVal bar As Control, ByVal from As Point, ByVal [to] As Point)
        ' lParam packs Y in the high 16 bits and X in the low 16. For (22, 8) that is 8 * 65536 +
        ' 22 = 524310. No release is sent, so the caller decides whether and where to end the
        ' drag.
        SendMessage(bar, &H200, IntPtr.Zero, New IntPtr((from.Y << 16) Or from.X))
        SendMessage(bar, &H201, New IntPtr(1), New IntPtr((from.Y << 16) Or from.X))
        SendMessage(bar, &H200, New IntPtr(1), New IntPtr(([to].Y << 16) Or [to].X))
    End Sub

    ''' <summary>
    ''' Presses and releases the left mouse button at a point of a control, as a user's click.
    ''' </summary>
    Friend Shared Sub ClickAt(ByVal ctrl As Control, ByVal x As Integer, ByVal y As Integer)
        ' The same packing as DragThumb, built once and reused for all three messages.
        Dim lParam As New IntPtr((y << 16) Or x)
        SendMessage(ctrl, &H200, IntPtr.Zero, lParam)
        SendMessage(ctrl, &H201, New IntPtr(1), lParam)
        SendMessage(ctrl, &H202, IntPtr.Zero, lParam)
        ' Lets anything the messages posted run before the caller asserts.
        Application.DoEvents()
    End Sub

    Friend Shared Sub SendMessage(ByVal ctrl As Control, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        ' Reading ctrl.Handle creates the window if it does not exist yet.
        Dim m As Message = Message.Create(ctrl.Handle, msg, wParam, lParam)
        ' Invoking the protected WndProc through reflection dispatches to the control's
        ' most-derived override and runs it at once, not through the message queue.
        GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctrl, {m})
    End Sub

    <Fact>
    Public Sub ImageShowsOnlyWithAPictureAndTakesItsSize()
        Using frm As VB6Form = NewForm()
            Dim img As New VB6Image()
            frm.Controls.Add(img)
            Assert.True(img.Visible)
            ' Visible reports the requested state, but the underlying control stays hidden until a
            ' picture is set.
            Assert.False(CType(img, Control).Visible)
            img.Picture = New Bitmap(30, 20)
            Assert.True(CType(img, Control).Visible)
            ' The image takes the size of the bitmap it was given.
            Assert.Equal(New Size(30, 20), img.Size)
        End Using
        ' Hidden before its form shows, a label stays hidden.
        Using frm As New VB6Form()
            Dim lbl As New VB6Label()
            frm.Controls.Add(lbl)
            lbl.Visible = False
            CType(frm, Form).Show()
            ' Show must not turn on a label that was hidden before it.
            Assert.False(CType(lbl, Control).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PictureBoxDrawsIntoItsImage()
        Using frm As VB6Form = NewForm()
            Dim pic As New VB6PictureBox()
            frm.Controls.Add(pic)
            pic.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            ' Pixel scale makes the coordinates pixels. AutoRedraw sends drawing into the
            ' persistent image that Point reads.
            pic.AutoRedraw = True
            pic.Line(VBRUN.GraphicsOptions.BoxFilled, 2, 2, 12, 12, ToOleColor6(Color.Green))
            Assert.Equal(ToOleColor6(Color.Green), pic.Point(5, 5))
            ' A point outside the picture reads -1.
            Assert.Equal(-1, pic.Point(5000, 5))
            ' Without AutoRedraw, Point reads the pixel that shows.
            frm.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            ' Lets the form paint before drawing, so the read below gets the pixel on screen.
            ' (160, 160) is inside the 150..170 box.
            Application.DoEvents()
            frm.Line(VBRUN.GraphicsOptions.BoxFilled, 150, 150, 170, 170, ToOleColor6(Color.Red))
            Assert.Equal(ToOleColor6(Color.Red), frm.Point(160, 160))
        End Using
    End Sub

    <Fact>
    Public Sub FileControlsListAFolder()
        ' A GUID in "N" form gives each run its own folder name under the temp path.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vb6lib_" & Guid.NewGuid().ToString("N"))
        ' The folder holds one subfolder and two files, and the counts below rely on exactly that.
        Directory.CreateDirectory(Path.Combine(folder, "inner"))
        File.WriteAllText(Path.Combine(folder, "one.txt"), "")
        File.WriteAllText(Path.Combine(folder, "two.dat"), "")
        Using frm As VB6Form = NewForm()
            Dim driveList As New VB6DriveListBox()
            Dim dirList As New VB6DirListBox()
            Dim fileList As New VB6FileListBox()
            frm.Controls.AddRange(New Control() {driveList, dirList, fileList})
            Assert.True(driveList.ListCount > 0)
            ' A path selects the drive (here the mount point) that it starts with.
            driveList.Drive = folder
            Assert.NotEqual("", driveList.Drive)
            ' folder.ToLower() must start with the first space-separated part of Drive, which is
            ' the mount point chosen for that path.
            Assert.StartsWith(driveList.Drive.Split(" "c)(0), folder.ToLower())
            dirList.Path = folder & "[1]"
            ' List(-1) holds the current folder. Indexes from 0 list its subfolders, here only
            ' "inner", as a full path that exists.
            Assert.Equal(folder, dirList.List(-1))
            Assert.Equal(1, dirList.ListCount)
            Assert.True(dirList.List(0).EndsWith("inner"))
            Assert.True(Directory.Exists(dirList.List(0)))
            Dim pathChanges As Integer = 0
            AddHandler fileList.PathChange, Sub() pathChanges += 1
            fileList.Path = folder
            ' Setting Path raises PathChange once, and both files are listed.
            Assert.Equal(1, pathChanges)
            Assert.Equal(2, fileList.ListCount)
            fileList.Pattern = "*.txt"
            ' The pattern keeps only "one.txt".
            Assert.Equal(1, fileList.ListCount)
            Assert.Equal("one.txt", fileList.List(0))
            fileList.FileName = "one.txt"
            Assert.Equal(1, fileList.ListCount)
            ' Naming a listed file selects it, index 0, without refilling the list differently.
            Assert.Equal(0, fileList.ListIndex)
        End Using
    End Sub

    <Fact>
    Public Sub WindowlessControlsBehaveLikeTheirVB6Kin()
        Using frm As VB6Form = NewForm()
            Dim wlText As New VB6WLText()
            Dim wlCombo As New VB6WLCombo()
            Dim wlList As New VB6WLCheckedList()
            Dim wlCommand As New VB6WLCommand()
            Dim wlFrame As New VB6WLFrame()
            Dim opt1 As New VB6WLOption()
            Dim opt2 As New VB6WLOption()
            Dim wlScroll As New VB6WLHScroll()
            frm.Controls.AddRange(New Control() {wlText, wlCombo, wlList, wlCommand, wlFrame, wlScroll})
            wlFrame.Controls.AddRange(New Control() {opt1, opt2})

            Dim changes As Integer = 0
            AddHandler wlText.Change, Sub() changes += 1
            wlText.Text = "abc"
            Assert.Equal(1, changes)

            wlCombo.AddItem("one")
            wlCombo.AddItem("two")
            wlCombo.ListIndex = 1
            Assert.Equal("two", wlCombo.Text)
            wlCombo.AddItem("zero", 0)
            ' Inserting "zero" at index 0 gives NewIndex 0. The earlier selection of "two" was
            ' read before the insert.
            Assert.Equal(0S, wlCombo.NewIndex)

            wlList.AddItem("x")
            wlList.AddItem("y")
            Dim checkedItems As New List(Of Short)
            AddHandler wlList.ItemCheck, Sub(ByRef item As Short) checkedItems.Add(item)
            wlList.SetItemChecked(1, True)
            ' ItemCheck receives the item index ByRef, and checking item 1 reports it once.
            Assert.Equal({1S}, checkedItems.ToArray())
            Dim listClicks As Integer = 0
            AddHandler wlList.Click, Sub() listClicks += 1
            ' (30, 5) lies inside the list's first row, so the click must raise Click once.
            ClickAt(wlList, 30, 5)
            Assert.Equal(1, listClicks)

            Dim clicks As Integer = 0
            AddHandler wlCommand.Click, Sub() clicks += 1
            ' Setting Value to True acts as a press and raises Click once.
            wlCommand.Value = True
            Assert.Equal(1, clicks)

            ' Options of one group exclude each other, set in code or clicked.
            opt1.Value = True
            opt2.Value = True
            Assert.False(opt1.Value)
            ' A real click on opt1 selects it and clears opt2, just as a set in code does.
            ClickAt(opt1, 5, 5)
            Assert.True(opt1.Value)
            Assert.False(opt2.Value)

            wlScroll.Min = 0
            wlScroll.Max = 20
            wlScroll.Value = 12
            Assert.Equal(12S, CShort(wlScroll.Value))
            ' A click on an arrow moves the box one step and raises Change once, no Scroll.
            wlScroll.Max = 10
            ' Range 0..10 at 0 on a 200-pixel bar, so x 195 hits the right arrow and moves one
            ' step to 1.
            wlScroll.Value = 0
            CType(wlScroll, Control).Size = New Size(200, 17)
            Dim scrollEvents As New List(Of String)
            AddHandler wlScroll.Change, Sub() scrollEvents.Add("Change")
            AddHandler wlScroll.Scroll, Sub() scrollEvents.Add("Scroll")
            ClickAt(wlScroll, 195, 8)
            Assert.Equal(1S, CShort(wlScroll.Value))
            Assert.Equal({"Change"}, scrollEvents)
            ' With Min above Max, a short drag from Min's end reads a value near Min.
            wlScroll.Min = 20
            wlScroll.Max = 10
            wlScroll.Value = 20
            Dim seen As New List(Of Short)
            AddHandler wlScroll.Scroll, Sub() seen.Add(wlScroll.Value)
            scrollEvents.Clear()
            DragThumb(wlScroll, New Point(22, 8), New Point(60, 8))
            ' The drag sends no release, so any Change here would have come from the drag itself.
            Assert.DoesNotContain("Change", scrollEvents)
            Assert.Equal(wlScroll.Value, seen.Last())
            Assert.InRange(wlScroll.Value, 16S, 19S)
        End Using
    End Sub

    <Fact>
    Public Sub ShapeAndLineArePaintedByTheirForm()
        Using frm As VB6Form = NewForm()
            frm.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            ' AutoRedraw puts the form's painting into its persistent image, which Point reads.
            frm.AutoRedraw = True
            Dim shape As New VB6Shape()
            ' Properties set between BeginInit and EndInit are applied together. ParentForm names
            ' the form that paints the shape.
            shape.BeginInit()
            shape.ParentForm = frm
            shape.Shape = VBRUN.ShapeConstants.vbShapeRectangle
            shape.FillStyle = VBRUN.FillStyleConstants.vbFSSolid
            shape.FillColor = Color.Red
            shape.Left = 10
            shape.Top = 10
            shape.Width = 20
            ' The rectangle covers 10..30 in both axes, so (20, 20) is inside its fill.
            shape.Height = 20
            shape.EndInit()
            ' Makes the form repaint the shape before its pixel is read.
            shape.Refresh()
            Assert.Equal(ToOleColor6(Color.Red), frm.Point(20, 20))
            ' A transparent border leaves out the outline, not the fill.
            shape.BorderStyle = VBRUN.BorderStyleConstants.vbTransparent
            shape.FillColor = Color.Blue
            shape.Refresh()
            ' With the outline transparent, the centre still shows the new fill colour.
            Assert.Equal(ToOleColor6(Color.Blue), frm.Point(20, 20))
        End Using
    End Sub

End Class
