Imports DorteTia.VB6Library.Events

''' <summary>
''' Tests for the VB6 form layer: event order, owner placement, scale modes, AutoRedraw drawing,
''' menus, control arrays, runtime control collections and timers.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Records each event it receives in Log, so the tests can check which events ran and in what
    ''' order.
    ''' </summary>
    Private Class EventForm
        Inherits VB6Form
        Public ReadOnly Log As New List(Of String)

        Private Sub EventForm_Load() Handles Me.Load
            Log.Add("Load")
        End Sub

        Private Sub EventForm_Resize() Handles Me.Resize
            Log.Add("Resize")
        End Sub

        Private Sub EventForm_QueryUnload(ByRef cancel As Short, ByRef unloadMode As Short) Handles Me.QueryUnload
            Log.Add("QueryUnload " & unloadMode)
            ' The first QueryUnload finds no "keep" in Log and sets cancel to 1. It then adds
            ' "keep", so the next QueryUnload sets 0 and lets the unload go on.
            cancel = CShort(If(Log.Contains("keep"), 0, 1))
            Log.Add("keep")
        End Sub

        Private Sub EventForm_Unload(ByRef cancel As Short) Handles Me.Unload
            Log.Add("Unload")
        End Sub
    End Class

    <Fact>
    Public Sub FormLoadsAndQueryUnloadCanCancel()
        RuntimeTests.StartLibrary()
        Dim frm As New EventForm()
        frm.Caption = "Events"
        frm.ControlBox = False
        CType(frm, Form).Show()
        Assert.Equal("Load", frm.Log(0))
        Assert.Equal("Events", frm.Text)
        Assert.False(CType(frm, Form).ControlBox)
        ' The first Unload6 is cancelled by QueryUnload, so Log holds the QueryUnload entry but no
        ' Unload.
        Unload6(frm)
        Assert.True(frm.Log.Contains("QueryUnload 1"))
        Assert.False(frm.Log.Contains("Unload"))
        Unload6(frm)
        Assert.Equal("Unload", frm.Log.Last())
        ' A form loaded and never shown unloads the same way.
        Dim loaded As EventForm = Nothing
        ' Load6 gets Nothing by reference and, as the asserts below show, creates the form and
        ' adds it to Forms6 without showing it.
        Load6(loaded)
        Assert.Contains(loaded, Forms6.Cast(Of Form)())
        Unload6(loaded)
        ' Load and Resize are logged even though the form was never shown. Unload is missing
        ' because this first unload was cancelled.
        Assert.Equal({"Load", "Resize", "QueryUnload 1", "keep"}, loaded.Log)
        Assert.Contains(loaded, Forms6.Cast(Of Form)())
        Unload6(loaded)
        Assert.Equal("Unload", loaded.Log.Last())
        Assert.DoesNotContain(loaded, Forms6.Cast(Of Form)())
    End Sub

    Private Class OwnedForm
        Inherits VB6Form
        ''' <summary>
        ''' Captured in Load, while the form's position has been set by Show but before the test can
        ''' see it.
        ''' </summary>
        Public LoadedAt, OwnerAt As Rectangle

        Private Sub OwnedForm_Load() Handles Me.Load
            LoadedAt = Bounds
            ' Owner is set only when the form is shown with one, as Show(0, owner) does in the
            ' test.
            OwnerAt = Owner.Bounds
        End Sub

        Private Sub OwnedForm_Activate() Handles Me.Activate
            ' The unload is posted with BeginInvoke instead of run inside Activate, so it happens
            ' after the activation handling returns and the test does not have to close the form.
            BeginInvoke(New Action(Sub() Unload6(Me)))
        End Sub
    End Class

    <Fact>
    Public Sub FormStartsCentredOverItsOwner()
        RuntimeTests.StartLibrary()
        Dim owner As New VB6Form()
        CType(owner, Form).SetBounds(200, 100, 500, 400)
        CType(owner, Form).Show()
        Dim frm As New OwnedForm()
        frm.StartUpPosition = VBRUN.StartUpPositionConstants.vbStartUpOwner
        CType(frm, Form).Size = New Size(300, 200)
        frm.Show(0, owner)
        ' With the owner bounds set above, the left is 200 + (500 - 300) \ 2 = 300 and the top is
        ' 100 + (400 - 200) \ 2 = 200. The asserts use OwnerAt as captured at Load instead of
        ' those literal numbers.
        Assert.Equal(frm.OwnerAt.Left + (frm.OwnerAt.Width - 300) \ 2, frm.LoadedAt.Left)
        Assert.Equal(frm.OwnerAt.Top + (frm.OwnerAt.Height - 200) \ 2, frm.LoadedAt.Top)
        Unload6(owner)
    End Sub

    <Fact>
    Public Sub ScaleModesConvertCoordinates()
        Using frm As New VB6Form()
            frm.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            Assert.Equal(10.0F, frm.ScaleX(150, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels) * VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True) / 15, 3)
            ' One inch is 1440 twips.
            Assert.Equal(1440.0F, frm.ScaleX(1, VBRUN.ScaleModeConstants.vbInches, VBRUN.ScaleModeConstants.vbTwips), 2)
            ' Scale with corners (0,0) and (100,50) switches the form to vbUser, giving a scale
            ' 100 units wide and 50 high.
            frm.Scale(0, 0, 100, 50)
            Assert.Equal(VBRUN.ScaleModeConstants.vbUser, frm.ScaleMode)
            Assert.Equal(100.0F, frm.ScaleWidth, 2)
            Assert.Equal(50.0F, frm.ScaleHeight, 2)
        End Using
    End Sub

    <Fact>
    Public Sub AutoRedrawDrawingIsReadBackWithPoint()
        Using frm As New VB6Form()
            frm.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            frm.AutoRedraw = True
            ' With AutoRedraw on, Point reads back the colours that PSet and Line drew.
            frm.PSet(VBRUN.GraphicsOptions.None, 5, 5, ToOleColor6(Color.Red))
            ' BoxFilled fills the square from (20,20) to (30,30), so (25,25) lies inside it.
            frm.Line(VBRUN.GraphicsOptions.BoxFilled, 20, 20, 30, 30, ToOleColor6(Color.Blue))
            Assert.Equal(ToOleColor6(Color.Red), frm.Point(5, 5))
            Assert.Equal(ToOleColor6(Color.Blue), frm.Point(25, 25))
            frm.Cls()
            ' After Cls, the point takes the back colour. Going through ToArgb compares that
            ' colour by value.
            Assert.Equal(ToOleColor6(Color.FromArgb(frm.BackColor.ToArgb())), frm.Point(25, 25))
            frm.Print("Hi")
            ' Print leaves CurrentX just past the text, so it equals the text's width. PrintLine
            ' then moves CurrentX back to 0 on a lower line.
            Assert.Equal(frm.TextWidth("Hi"), frm.CurrentX, 1)
            frm.PrintLine("Hi")
            Assert.Equal(0.0F, frm.CurrentX)
            Assert.True(frm.CurrentY > 0)
            Assert.True(frm.TextWidth("Hello") > frm.TextWidth("Hi"))
        End Using
    End Sub

    Private Class MenuForm
        Inherits VB6Form
        Public WithEvents MainMenu1 As New VB6MainMenu()
        Public WithEvents mnuFile As New VB6Menu() With {.Name = "mnuFile"}
        Public WithEvents mnuOpen As New VB6Menu() With {.Name = "mnuOpen"}
        Public ReadOnly mnuRecent_000 As New VB6Menu() With {.Name = "mnuRecent_000"}
        ''' <summary>
        ''' Built in New around mnuRecent_000 as its first element. Later elements come from Load.
        ''' </summary>
        Public mnuRecent As VB6ControlArray(Of VB6Menu)
        Public Clicked As Integer
        Public RecentClicked As New List(Of Short)

        Public ReadOnly Text1 As New VB6TextBox()

        Public Sub New()
            Controls.Add(MainMenu1)
            MainMenuStrip = MainMenu1
            MainMenu1.Items.Add(mnuFile)
            mnuFile.DropDownItems.Add(mnuOpen)
            mnuFile.DropDownItems.Add(mnuRecent_000)
            mnuRecent = New VB6ControlArray(Of VB6Menu)(mnuRecent_000)
            ' mnuPopup sits in the menu bar but hidden, and it holds the items that PopupMenu
            ' shows.
            MainMenu1.Items.Add(mnuPopup)
            mnuPopup.DropDownItems.AddRange(New ToolStripItem() {mnuCut})
            mnuPopup.Visible = False
            Controls.Add(Text1)
            ' Top is in the form's scale units. The test checks that this value survives Show and
            ' that the box ends up below the menu bar.
            Text1.Top = 240
        End Sub

        Private Sub mnuOpen_Click() Handles mnuOpen.Click
            Clicked += 1
        End Sub

        ''' <summary>
        ''' This has no Handles clause. As the test shows, the menu array delivers each loaded
        ''' item's Click here with that item's index.
        ''' </summary>
        Private Sub mnuRecent_Click(ByRef index As Short)
            RecentClicked.Add(index)
        End Sub

        Public WithEvents mnuPopup As New VB6Menu() With {.Name = "mnuPopup"}
        Public WithEvents mnuCut As New VB6Menu() With {.Name = "mnuCut", .Caption = "Cut"}
        Public ReadOnly Log As New List(Of String)

        Private Sub mnuCut_Click() Handles mnuCut.Click
            Log.Add("Cut")
        End Sub
    End Class

    <Fact>
    Public Sub MenuClickReachesTheForm()
        Using frm As New MenuForm()
            frm.mnuOpen.Caption = "&Open"
            frm.mnuOpen.Checked = True
            ' PerformClick raises Click but does not toggle Checked, so Checked stays True.
            frm.mnuOpen.PerformClick()
            Assert.Equal(1, frm.Clicked)
            Assert.True(frm.mnuOpen.Checked)
            Assert.Equal("&Open", frm.mnuOpen.Caption)
            ' The loaded items of a menu array reach the form's handler with their index.
            frm.mnuRecent.Load(1)
            frm.mnuRecent.Load(2)
            ' The items are clicked in reverse order, so the recorded 2 then 1 show that each
            ' click carries its own index.
            frm.mnuRecent(2).PerformClick()
            frm.mnuRecent(1).PerformClick()
            Assert.Equal({2S, 1S}, frm.RecentClicked.ToArray())
            ' A control placed in the constructor keeps its place below the menu bar.
            CType(frm, Form).Show()
            Assert.Equal(240.0F, frm.Text1.Top)
            Assert.True(frm.Text1.Bounds.Top >= frm.MainMenuStrip.Bottom)
            frm.ScaleMode = VBRUN.ScaleModeConstants.vbPixels
            frm.AutoRedraw = True
            Using red As New Bitmap(20, 20)
                Using g As Graphics = Graphics.FromImage(red)
                    g.Clear(Color.Red)
                End Using
                ' PaintPicture draws the 20×20 bitmap at (10,10), so (15,15) falls inside it.
                frm.PaintPicture(red, 10, 10)
            End Using
            Assert.Equal(ToOleColor6(Color.Red), frm.Point(15, 15))
            ' The usual popup, a hidden top-level menu, shows its items and waits for the user's
            ' choice, whose Click runs first.
            Dim chooser As New Timer() With {.Interval = 300}
            ' The timer fires while PopupMenu is still waiting. It stops itself so it runs once,
            ' logs whether the popup and Cut are visible, and then clicks 5 pixels inside Cut.
            AddHandler chooser.Tick, Sub()
                                         chooser.Stop()
                                         Dim popup As ToolStrip = frm.mnuCut.Owner
                                         frm.Log.Add("shown " & (popup IsNot Nothing AndAlso popup.Visible AndAlso CType(frm.mnuCut, ToolStripItem).Visible))
                                         If popup IsNot Nothing Then ControlTests.ClickAt(popup, frm.mnuCut.Bounds.X + 5, frm.mnuCut.Bounds.Y + 5)
                                     End Sub
            chooser.Start()
            ' PopupMenu does not return until the choice is made, so "returned" is logged after
            ' Cut's Click.
            frm.PopupMenu(frm.mnuPopup)
            frm.Log.Add("returned")
            Assert.Equal({"shown True", "Cut", "returned"}, frm.Log)
        End Using
    End Sub

    Private Class ArrayForm
        Inherits VB6Form
        Public ReadOnly Text1_000 As New VB6TextBox With {.Name = "Text1_000"}
        Public Text1 As VB6ControlArray(Of VB6TextBox)
        Public Changed As New List(Of Short)

        Public Sub New()
            Controls.Add(Text1_000)
            ' Index 0 of the array is the textbox already placed on the form.
            Text1 = New VB6ControlArray(Of VB6TextBox)(Text1_000)
        End Sub

        ''' <summary>
        ''' This has no Handles clause. The array routes each element's Change event here with that
        ''' element's index.
        ''' </summary>
        Private Sub Text1_Change(ByRef index As Short)
            Changed.Add(index)
        End Sub
    End Class

    <Fact>
    Public Sub ControlArrayLoadsAndUnloadsElements()
        Using frm As New ArrayForm()
            ' Loading only index 3 gives two elements, 0 and 3. UBound is the highest index, not
            ' Count - 1.
            frm.Text1.Load(3)
            Assert.Equal(2, frm.Text1.Count)
            Assert.Equal(3S, frm.Text1.UBound())
            ' A newly loaded element starts hidden.
            Assert.False(frm.Text1(3).Visible)
            frm.Text1(3).Text = "new"
            Assert.Equal({3S}, frm.Changed.ToArray())
            ' Loading an index that already exists, unloading element 0 and reading an index that
            ' was unloaded each raise the number the test expects.
            Assert.Equal(360, LanguageTests.ErrorNumber(Sub() frm.Text1.Load(3)))
            Assert.Equal(362, LanguageTests.ErrorNumber(Sub() frm.Text1.Unload(0)))
            frm.Text1.Unload(3)
            Assert.Equal(340, LanguageTests.ErrorNumber(Sub() frm.Text1.Item(3)))
        End Using
    End Sub

    <Fact>
    Public Sub ControlsAddedAndRemovedAtRunTime()
        RuntimeTests.StartLibrary()
        Using frm As New VB6Form()
            Dim before As Integer = frm.Controls6.Count
            ' Add takes a type name of the form "library.class" plus a control name, and it
            ' returns the new control.
            Dim btn As Object = frm.Controls6.Add("VB.CommandButton", "cmdNew")
            Assert.IsType(Of VB6CommandButton)(btn)
            Assert.Equal(before + 1, frm.Controls6.Count)
            ' A duplicate name and an unknown type name each raise an error, and the collection is
            ' left unchanged.
            Assert.Equal(727, LanguageTests.ErrorNumber(Sub() frm.Controls6.Add("VB.CommandButton", "cmdNew")))
            Assert.Equal(711, LanguageTests.ErrorNumber(Sub() frm.Controls6.Add("No.Such", "x")))
            frm.Controls6.Remove("cmdNew")
            Assert.Equal(before, frm.Controls6.Count)
            ' A container is removed with what it holds.
            Dim fra As Control = CType(frm.Controls6.Add("VB.Frame", "fraNew"), Control)
            frm.Controls6.Add("VB.Label", "lblNew", fra)
            frm.Controls6.Remove("fraNew")
            ' The removed frame has been detached from the form.
            Assert.Null(fra.Parent)
            Dim tmr As Object = frm.Controls6.Add("VB.Timer", "tmrNew")
            Assert.IsType(Of VB6Timer)(tmr)
            ' The name indexes the collection and returns the same object that Add created.
            Assert.Same(tmr, frm.Controls6("tmrNew"))
        End Using
    End Sub

    <Fact>
    Public Sub TimerFiresItsEvent()
        Using frm As New VB6Form()
            ' The timer is created in the form's component container, so it is disposed along with
            ' the form.
            Dim timer As New VB6Timer(frm.ComponentsNET)
            Dim ticks As Integer = 0
            AddHandler timer.Timer, Sub() ticks += 1
            timer.Interval = 20
            Dim stopAt As Date = Now.AddSeconds(5)
            ' The loop pumps messages with DoEvents between 10 ms sleeps and stops after 5
            ' seconds. If no tick arrived, the assert below fails.
            Do While ticks = 0 AndAlso Now < stopAt
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            timer.Enabled = False
            Assert.True(ticks > 0)
        End Using
    End Sub

End Class
