Imports DorteTia.VB6Library.Events

Public Class PlumbingTests

    ''' <summary>
    ''' A form holding two command buttons of the array Command1, a frame, and one button in it.
    ''' </summary>
    Private Class ArrayForm
        Inherits VB6Form

        ''' <summary>
        ''' The array handler Command1_Click is expected to get the index from the name's numeric
        ''' suffix, so this button reports 0 and Command1_001 reports 1.
        ''' </summary>
        Public ReadOnly Command1_000 As New VB6CommandButton With {.Name = "Command1_000"}
        Public ReadOnly Command1_001 As New VB6CommandButton With {.Name = "Command1_001"}
        Public ReadOnly Frame1 As New VB6Frame With {.Name = "Frame1"}
        Public ReadOnly Inner As New VB6CommandButton With {.Name = "Inner"}
        Public ClickedIndexes As New List(Of Short)

        Public Sub New()
            Controls.Add(Command1_000)
            Controls.Add(Command1_001)
            Controls.Add(Frame1)
            Frame1.Controls.Add(Inner)
        End Sub

        Private Sub Command1_Click(ByRef index As Short)
            ClickedIndexes.Add(index)
        End Sub
    End Class

    <Fact>
    Public Sub EventReachesHandlerAndArrayHandlerGetsIndex()
        Using frm As New ArrayForm()
            Dim clicks As Integer = 0
            AddHandler frm.Inner.Click, Sub() clicks += 1
            ' Setting Value to True on a command button is expected to raise Click once.
            frm.Inner.Value = True
            Assert.Equal(1, clicks)

            frm.Command1_001.Value = True
            frm.Command1_000.Value = True
            Assert.Equal(New Short() {1, 0}, frm.ClickedIndexes.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TwipsAndPixelsConvertBothWaysAtScreenDpi()
        Using frm As New ArrayForm()
            Dim twipsPerPixel As Single = VB6Utils.UnitToPixelRatio(VBRUN.ScaleModeConstants.vbTwips, True)
            ' A twip is 1/1440 inch, so at 96 DPI the ratio is 1440 / 96 = 15 twips per pixel.
            Assert.Equal(1440.0F / frm.CreateGraphics().DpiX, twipsPerPixel, 3)
            frm.Inner.Left = 1500
            ' Left is set in twips, and the control's pixel bounds are expected to be 1500 / 15 =
            ' 100 at 96 DPI.
            Assert.Equal(CInt(1500 / twipsPerPixel), frm.Inner.Bounds.Left)
            Assert.Equal(1500.0F, frm.Inner.Left, 0)
            ' Twips to pixels and back must give 1500 again to within one decimal place.
            Assert.Equal(1500.0F, frm.ScaleX(frm.ScaleX(1500, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels), VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips), 1)
        End Using
    End Sub

    <Fact>
    Public Sub ContainerHelpersFindTheForm()
        Using frm As New ArrayForm()
            ' Container is the frame that holds the button. GetComponentContainer and Parent are
            ' both expected to give the form itself.
            Assert.Same(frm.Frame1, frm.Inner.Container)
            Assert.Same(frm, VB6Utils.GetComponentContainer(frm.Inner))
            Assert.Same(frm, frm.Inner.Parent)
            ' Assigning Container is expected to move the button out of the frame and onto the
            ' form.
            frm.Inner.Container = frm
            Assert.Same(frm, frm.Inner.Container)
        End Using
    End Sub

    <Fact>
    Public Sub ControlExtenderRaisesObjectEventForTheControlsEvents()
        Dim txt As New VB6TextBox()
        Dim extender As New VB6VBControlExtender(txt)
        Dim names As New List(Of String)
        AddHandler extender.ObjectEvent, Sub(ByRef info As VB6EventInfo)
                                             names.Add(info.Name)
                                             If info.Name = "KeyPress" Then info.EventParameters("KeyAscii").Value = 66
                                         End Sub
        Dim e As New KeyPressEventArgs("a"c)
        VB6Utils.DispatchKeyPressEvent(txt, e)
        Assert.Equal("B"c, e.KeyChar)
        VB6Utils.DispatchKeyEvent(txt, "KeyDown", Keys.A)
        VB6Utils.DispatchMouseEvent(txt, New MouseEventArgs(MouseButtons.Left, 1, 2, 3, 0), "MouseDown")
        ' Names arrive in dispatch order, one ObjectEvent for each event of the wrapped control.
        Assert.Equal({"KeyPress", "KeyDown", "MouseDown"}, names)
    End Sub

End Class
