Imports System.IO
Imports System.Runtime.InteropServices

' WinForms and the library's shared state want one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A class of the program that CreateObject6 finds by its ProgID.
''' </summary>
<ProgId("TestProgram.Greeter")>
Public Class Greeter
    ''' <summary>
    ''' CreateObject6 finds this method's class through its ProgId attribute, and InvokeMethod6
    ''' calls the method by name.
    ''' </summary>
    Public Function Greet(ByVal name As String) As String
        Return "Hello, " & name
    End Function
End Class

Public Class RuntimeTests

    ''' <summary>
    ''' Starts the library for the test program once, as a program's Sub Main does.
    ''' </summary>
    Friend Shared Sub StartLibrary()
        ' The assembly passed here is where CreateObject6 looks for ProgIDs, and "help.chm" is
        ' what App6.HelpFile is expected to return.
        VB6SpecialMethods.InitializeVB6Library(GetType(RuntimeTests).Assembly, Process.GetCurrentProcess(), Application.OpenForms, New ApplicationServices.AssemblyInfo(GetType(RuntimeTests).Assembly), "help.chm", 0, True)
    End Sub

    Private Shared Function TempFolder() As String
        ' The "N" format gives 32 hex digits with no hyphens, so each call gets a new empty
        ' folder.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vb6lib_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub ApplicationObjects()
        StartLibrary()
        Assert.Equal("DorteTiaVB6Library.Tests", App6.EXEName)
        Assert.Equal("help.chm", App6.HelpFile)
        Assert.True(Directory.Exists(App6.Path))
        ' Screen6 is expected to use the same twips-per-pixel ratio as VB6Utils.UnitToPixelRatio.
        Assert.Equal(VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True), Screen6.TwipsPerPixelX)
        Screen6.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        Assert.Equal(VBRUN.MousePointerConstants.vbHourglass, Screen6.MousePointer)
        ' The pointer is set back to the default because Screen6 is shared by all the tests, which
        ' run one at a time.
        Screen6.MousePointer = VBRUN.MousePointerConstants.vbDefault

        Licenses6.Add("Some.Control", "key-1")
        Assert.Equal("key-1", Licenses6("Some.Control"))
        ' Adding a key that differs only in case is expected to fail with 732, so license keys
        ' ignore case.
        Assert.Equal(732, LanguageTests.ErrorNumber(Sub() Licenses6.Add("some.control", "key-2")))
        Licenses6.Remove("Some.Control")
        ' Removing a key that is no longer there is expected to fail with 731.
        Assert.Equal(731, LanguageTests.ErrorNumber(Sub() Licenses6.Remove("Some.Control")))
    End Sub

    <Fact>
    Public Sub FormsCollectionHoldsLoadedForms()
        StartLibrary()
        ' The count is taken first because forms from earlier tests may still be loaded in the
        ' shared collection.
        Dim before As Integer = Forms6.Count
        Dim frm As New VB6Form()
        Load6(frm)
        Assert.Equal(before + 1, Forms6.Count)
        Unload6(frm)
        Assert.Equal(before, Forms6.Count)
        ' A form keeps its place in load order when it shows.
        Dim first As New VB6Form(), second As New VB6Form()
        Load6(first)
        Load6(second)
        ' Showing only the first form must not move it behind the second in Forms6.
        CType(first, Form).Show()
        Dim loaded As List(Of Form) = Forms6.Cast(Of Form)().ToList()
        Assert.True(loaded.IndexOf(first) < loaded.IndexOf(second))
        Unload6(first)
        Unload6(second)
    End Sub

    ''' <summary>
    ''' Answers the first dialog with the given title from a timer, as a user would.
    ''' </summary>
    Private Shared Sub AnswerDialog(ByVal title As String, ByVal typed As String)
        ' A WinForms timer raises Tick on the UI thread, so it still runs while the modal dialog
        ' pumps messages.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If f.Text = title AndAlso f.Visible Then
                        ' Stopping the timer first makes sure the dialog is answered only once.
                        answer.Stop()
                        For Each c As Control In f.Controls
                            If TypeOf c Is TextBox Then c.Text = typed
                        Next
                        ' The dialog's AcceptButton is clicked as if the user had pressed Enter.
                        f.AcceptButton.PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        answer.Start()
    End Sub

    <Fact>
    Public Sub MsgBoxAndInputBoxGiveTheUsersAnswer()
        StartLibrary()
        ' The answer is set up before MsgBox6 is called because MsgBox6 blocks until the dialog
        ' closes.
        AnswerDialog("Question", Nothing)
        Assert.Equal(MsgBoxResult.Ok, MsgBox6("Go on?", MsgBoxStyle.OkCancel, "Question"))
        AnswerDialog("Name", "Ann")
        ' The typed "Ann" replaces the default "Bob" in the input box.
        Assert.Equal("Ann", InputBox6("Your name:", "Name", "Bob"))
    End Sub

    <Fact>
    Public Sub PrinterKeepsThePagesOfEachDocument()
        Dim printer As New VB6Printer()
        printer.Print("page one")
        printer.NewPage()
        Dim square As New Bitmap(20, 20)
        Using g As Graphics = Graphics.FromImage(square)
            g.Clear(Color.Black)
        End Using
        ' The square is drawn at 1440 twips, one inch in from each edge, on the second page.
        printer.PaintPicture(square, 1440, 1440)
        Assert.Equal(2, printer.Page)
        printer.EndDoc()
        Assert.Equal(2, printer.PrintedPages.Count)
        Dim first As Bitmap = printer.PrintedPages(0)
        Dim inked As Boolean = False
        ' Any non-white pixel near the top left of page one shows that the printed text left ink
        ' there.
        For x As Integer = 0 To 200
            For y As Integer = 0 To 30
                If first.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then inked = True
            Next
        Next
        Assert.True(inked)
        ' Pixel (100, 100) is expected to fall inside the black square.
        Assert.Equal(Color.Black.ToArgb(), printer.PrintedPages(1).GetPixel(100, 100).ToArgb())
        Assert.Equal(0, Printers6.Count)
    End Sub

    <Fact>
    Public Sub ClipboardText()
        ' The clipboard is shared with the whole system, so it is cleared first to remove earlier
        ' contents.
        Clipboard6.Clear()
        Clipboard6.SetText("copied")
        Assert.True(Clipboard6.GetFormat(VBRUN.ClipBoardConstants.vbCFText))
        Assert.Equal("copied", Clipboard6.GetText())
        Clipboard6.SetText("{\rtf1 bold}", VBRUN.ClipBoardConstants.vbCFRTF)
        Assert.True(Clipboard6.GetFormat(VBRUN.ClipBoardConstants.vbCFRTF))
        Assert.Equal("{\rtf1 bold}", Clipboard6.GetText(VBRUN.ClipBoardConstants.vbCFRTF))
        ' Each format replaces only its own, until Clear.
        Dim pic As New Bitmap(4, 4)
        Clipboard6.SetData(pic, VBRUN.ClipBoardConstants.vbCFDIB)
        ' The bitmap stored as DIB is also expected to be reported under the bitmap format.
        Assert.True(Clipboard6.GetFormat(VBRUN.ClipBoardConstants.vbCFBitmap))
        Assert.Same(pic, Clipboard6.GetData(VBRUN.ClipBoardConstants.vbCFDIB))
        Assert.Equal("copied", Clipboard6.GetText(VBRUN.ClipBoardConstants.vbCFText))
        Clipboard6.Clear()
        Assert.False(Clipboard6.GetFormat(VBRUN.ClipBoardConstants.vbCFText))
    End Sub

    <Fact>
    Public Sub FilesFoldersAndPictures()
        Dim folder As String = TempFolder()
        File.WriteAllText(Path.Combine(folder, "a.txt"), "x")
        File.WriteAllText(Path.Combine(folder, "b.txt"), "y")
        File.WriteAllText(Path.Combine(folder, "c.log"), "z")
        Dim found As New List(Of String)
        ' With a pattern, Dir6 returns the first match; each call without one returns the next
        ' match, and "" ends the search.
        Dim name As String = Dir6(Path.Combine(folder, "*.txt"))
        Do While name <> ""
            found.Add(name)
            name = Dir6()
        Loop
        ' The order of matches is not fixed, so the list is sorted before it is compared.
        found.Sort()
        Assert.Equal({"a.txt", "b.txt"}, found.ToArray())
        Assert.Equal(File.GetLastWriteTime(Path.Combine(folder, "a.txt")), FileDateTime6(Path.Combine(folder, "a.txt")))

        Dim bmp As New Bitmap(4, 3)
        bmp.SetPixel(1, 1, Color.Red)
        Dim picturePath As String = Path.Combine(folder, "p.bmp")
        SavePicture6(bmp, picturePath)
        Dim loaded As Bitmap = CType(LoadPicture6(picturePath), Bitmap)
        Assert.Equal(New Size(4, 3), loaded.Size)
        Assert.Equal(Color.Red.ToArgb(), loaded.GetPixel(1, 1).ToArgb())
    End Sub

    <Fact>
    Public Sub LateBindingAndProgIDs()
        StartLibrary()
        ' The class is found through its ProgId attribute in the assembly passed to StartLibrary.
        Dim obj As Object = CreateObject6("TestProgram.Greeter")
        Assert.IsType(Of Greeter)(obj)
        Assert.Equal("Hello, Ann", InvokeMethod6(obj, "Greet", "Ann"))
        Assert.True(IsTypeOf6(obj, GetType(Greeter)))
        Assert.False(IsTypeOf6(Nothing, GetType(Greeter)))
        Assert.True(IsObject6(New VB6Variant(obj)))
        ' A value reaches an empty element of an array held as an object.
        Dim names As Object = New VB6Array(Of String)(1, 3)
        ' The Integer 5 is stored in element 2, and because the array holds Strings it reads back
        ' as "5".
        SetDefaultMember6(names, 2, 5)
        Assert.Equal("5", names(2))
    End Sub

    <Fact>
    Public Sub ErrorValues()
        Dim e As Object = CVErr6(2042)
        Assert.True(IsError6(e))
        ' Only the value from CVErr6 counts as an error; a plain 2042 does not.
        Assert.False(IsError6(2042))
        Assert.Equal(2042, CType(e, VB6Error).Number)
    End Sub

    <Fact>
    Public Sub DictionaryKeysFollowCompareMode()
        Dim d As New VB6Dictionary()
        d.Add("Key", 1)
        ' The default compare mode is binary, so a key in another case is not found.
        Assert.False(d.Exists("KEY"))
        ' A second Add with an existing key is expected to fail with 457.
        Assert.Equal(457, LanguageTests.ErrorNumber(Sub() d.Add("Key", 2)))
        Dim t As New VB6Dictionary With {.CompareMode = Scripting.CompareMethod.TextCompare}
        t.Add("Key", 1)
        Assert.True(t.Exists("KEY"))
        ' In text mode, setting Item through another case replaces the existing value instead of
        ' adding a key.
        t.Item("KEY") = 5
        Assert.Equal({CObj(5)}, t.Items())
        t.Remove("key")
        Assert.Equal(0, t.Count)
        ' Numeric keys are looked up by the key itself.
        Dim n As New VB6Dictionary()
        n.Add(101, "Ann")
        n.Add(202, "Al")
        ' Setting through the default member replaces the value for 202, and Items keeps the order
        ' in which the keys were added.
        n(202) = "Bob"
        Assert.Equal({CObj("Ann"), "Bob"}, n.Items())
        n.Remove(101)
        Assert.Equal({CObj(202)}, n.Keys())
    End Sub

    <Fact>
    Public Sub FileSystemObjectOnATemporaryFolder()
        Dim fso As New VB6FileSystemObject()
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), fso.GetTempName())))
        Dim folder As String = TempFolder()
        Dim sub1 As VB6Folder = fso.CreateFolder(Path.Combine(folder, "sub"))
        ' Creating a folder that already exists is expected to fail with 58.
        Assert.Equal(58, LanguageTests.ErrorNumber(Sub() fso.CreateFolder(sub1.Path)))
        Dim ts As VB6TextStream = fso.CreateTextFile(Path.Combine(folder, "sub", "t.txt"))
        ts.WriteLine("line one")
        ts.Write("two")
        ts.Close()
        ts = fso.OpenTextFile(Path.Combine(folder, "sub", "t.txt"))
        Assert.Equal("line one", ts.ReadLine())
        Assert.Equal(2, ts.Line)
        Assert.Equal("two", ts.ReadAll())
        Assert.True(ts.AtEndOfStream)
        ' Reading past the end is expected to fail with 62.
        Assert.Equal(62, LanguageTests.ErrorNumber(Sub() ts.ReadLine()))
        ts.Close()
        ts = fso.OpenTextFile(Path.Combine(folder, "sub", "t.txt"), Scripting.IOMode.ForAppending)
        ts.Write("!")
        ts.Close()
        ' WriteLine ended the first line with vbCrLf; Write adds no line end, and appending
        ' continues on that same line.
        Assert.Equal("line one" & vbCrLf & "two!", File.ReadAllText(Path.Combine(folder, "sub", "t.txt")))

        Dim f As VB6Folder = fso.GetFolder(folder)
        Assert.Equal(1, f.SubFolders.Count)
        Assert.Equal(1, f.SubFolders("sub").Files.Count)
        fso.CopyFile(Path.Combine(folder, "sub", "*.txt"), folder)
        Assert.True(fso.FileExists(Path.Combine(folder, "t.txt")))
        Assert.Equal("t", fso.GetBaseName(Path.Combine(folder, "t.txt")))
        ' The folder still holds t.txt, so DeleteFolder is expected to remove a folder that is not
        ' empty.
        fso.DeleteFolder(Path.Combine(folder, "sub"))
        Assert.False(fso.FolderExists(Path.Combine(folder, "sub")))
        ' Getting a file that does not exist is expected to fail with 53.
        Assert.Equal(53, LanguageTests.ErrorNumber(Sub() fso.GetFile(Path.Combine(folder, "none.txt"))))
        Assert.True(fso.Drives.Count > 0)
    End Sub

End Class
