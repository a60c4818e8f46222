''' <summary>
''' Exercises user controls, user documents and MDI forms. CaptionControl keeps its Caption through
''' a property bag, with "(new)" as the default on every path. The first test initialises one inside
''' BeginInit/EndInit on a form, then loads a control-array element from it and expects the copy to
''' read the Caption the first one held. The second test shows a blue user document, prints it, and
''' checks one new page whose centre pixel is blue. The third marks a form as an MDI child and
''' expects the library's MDI instance to be TestMdiForm and to be that form's parent.
''' </summary>
Public Class ComponentTests

    ''' <summary>
    ''' A user control that keeps a Caption through its property bag, as a VB6 one does.
    ''' </summary>
    Public Class CaptionControl
        Inherits VB6UserControl
        Public Property Caption As String = ""
        Public InitCount As Integer

        ''' <summary>
        ''' The test expects this to run exactly once after EndInit, which sets the default Caption.
        ''' </summary>
        Protected Overrides Sub UserControl_InitProperties()
            InitCount += 1
            Caption = "(new)"
        End Sub

        Protected Overrides Sub UserControl_WriteProperties(ByRef PropBag As VB6PropertyBag)
            ' ReadProperty below falls back to the same "(new)" default, so a value equal to it
            ' reads back the same whether or not the bag stores it.
            PropBag.WriteProperty("Caption", Caption, "(new)")
        End Sub

        Protected Overrides Sub UserControl_ReadProperties(ByRef PropBag As VB6PropertyBag)
            Caption = CStr(PropBag.ReadProperty("Caption", "(new)"))
        End Sub

        Public ReadOnly Property UserMode As Boolean
            Get
                Return Ambient.UserMode
            End Get
        End Property
    End Class

    <Fact>
    Public Sub UserControlArrayElementReadsWhatTheFirstWrote()
        Using frm As New VB6Form()
            Dim first As New CaptionControl() With {.Name = "Cap_000"}
            CType(first, ComponentModel.ISupportInitialize).BeginInit()
            frm.Controls.Add(first)
            CType(first, ComponentModel.ISupportInitialize).EndInit()
            Assert.Equal(1, first.InitCount)
            Assert.Equal("(new)", first.Caption)
            Assert.True(first.UserMode)
            first.Caption = "Copied"
            Dim arr As New VB6ControlArray(Of CaptionControl)(first)
            ' Caption was changed after initialisation, so element 1 can only read "Copied" if it
            ' is filled from the first control's properties rather than from InitProperties.
            arr.Load(1)
            Assert.Equal("Copied", arr(1).Caption)
        End Using
    End Sub

    <Fact>
    Public Sub UserDocumentPrintsWhatItShows()
        Using frm As New VB6Form()
            Dim doc As New VB6UserDocument() With {.Size = New Size(60, 40), .BackColor = Color.Blue}
            frm.Controls.Add(doc)
            CType(frm, Form).Show()
            Application.DoEvents()
            Dim before As Integer = Printer6.PrintedPages.Count
            doc.PrintForm()
            Assert.Equal(before + 1, Printer6.PrintedPages.Count)
            ' (30, 20) is the centre of the 60 by 40 document.
            Assert.Equal(Color.Blue.ToArgb(), Printer6.PrintedPages(before).GetPixel(30, 20).ToArgb())
        End Using
    End Sub

    Public Class TestMdiForm
        Inherits VB6MdiForm
    End Class

    <Fact>
    Public Sub MdiChildJoinsTheMdiForm()
        RuntimeTests.StartLibrary()
        Dim child As New VB6Form() With {.Caption = "Child"}
        child.MdiChild = True
        Assert.IsType(Of TestMdiForm)(VB6MdiForm.Instance)
        Assert.Same(VB6MdiForm.Instance, child.MdiParent)
        Assert.True(child.MdiChild)
        CType(VB6MdiForm.Instance, Form).Show()
        CType(child, Form).Show()
        VB6MdiForm.Instance.Arrange(VBRUN.FormArrangeConstants.vbCascade)
        ' vbCascade above raises nothing, but an arrangement of 9 must raise error 380.
        Assert.Equal(380, LanguageTests.ErrorNumber(Sub() VB6MdiForm.Instance.Arrange(CType(9, VBRUN.FormArrangeConstants))))
        VB6MdiForm.Instance.Dispose()
    End Sub

End Class
