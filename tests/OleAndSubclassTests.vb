''' <summary>
''' Tests that drive the library's drag-and-drop and window-subclassing code against a form that has
''' been shown. The first test turns a WinForms DataObject into DragEventArgs and passes it to
''' VB6Utils.DispatchOLEDragDropEvent. It checks that a text box's OLEDragDrop handler reads the
''' text and file list and that the effect the handler sets reaches e.Effect. The second test hooks
''' the form's window twice, first with WindowSubclasser and then with VB6WindowSubclasser, whose
''' callback must hand each message on through CallWindowProc.
''' </summary>
Public Class OleAndSubclassTests

    <Fact>
    Public Sub DroppedDataReachesOLEDragDrop()
        Using frm As New VB6Form()
            ' Casting to Form calls the WinForms Show, which creates the window handle that the
            ' dispatch and subclass code work on.
            CType(frm, Form).Show()
            Dim txt As New VB6TextBox()
            frm.Controls.Add(txt)
            Dim received As String = Nothing
            Dim files As New List(Of String)
            ' Every parameter is ByRef, so the value the handler gives effect is expected to be
            ' copied back into the DragEventArgs.
            AddHandler txt.OLEDragDrop, Sub(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
                                            received = CStr(data.GetData(VBRUN.ClipBoardConstants.vbCFText))
                                            For Each f As String In data.Files
                                                files.Add(f)
                                            Next
                                            effect = CInt(DragDropEffects.Copy)
                                        End Sub
            Dim netData As New DataObject(DataFormats.Text, "dragged")
            netData.SetFileDropList(New Specialized.StringCollection() From {"/tmp/a.txt"})
            Dim e As New DragEventArgs(netData, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            VB6Utils.DispatchOLEDragDropEvent(txt, e)
            Assert.Equal("dragged", received)
            Assert.Equal({"/tmp/a.txt"}, files.ToArray())
            Assert.Equal(DragDropEffects.Copy, e.Effect)
            Dim three As New VB6DataObjectFiles()
            three.AddRange({"a.txt", "b.txt", "c.txt"})
            ' Removing 2 drops "b.txt", so VB6DataObjectFiles counts its items from 1.
            three.Remove(2)
            Assert.Equal({"a.txt", "c.txt"}, three.Cast(Of String)().ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' The Win32 message a window gets after its size or position has changed.
    ''' </summary>
    Private Const WM_WINDOWPOSCHANGED As Integer = &H47

    <Fact>
    Public Sub SubclassersSeeTheWindowMessages()
        Using frm As New VB6Form()
            CType(frm, Form).Show()
            Dim seen As New List(Of Integer)
            Using sub1 As New WindowSubclasser(frm.Handle)
                AddHandler sub1.CallBackProc, Sub(ByRef m As Message) seen.Add(m.Msg)
                frm.Text = "changed"
                frm.Refresh()
            End Using
            Assert.NotEmpty(seen)

            Dim vb6Seen As New List(Of Integer)
            Dim subclasser As VB6WindowSubclasser = Nothing
            ' The variable is declared before the subclasser is built so that the callback can
            ' call CallWindowProc on this same instance.
            subclasser = New VB6WindowSubclasser(frm.hWnd, Function(hWnd, msg, wParam, lParam)
                                                                vb6Seen.Add(msg)
                                                                ' Returning the original window procedure's result
                                                                ' keeps the form handling each message as before.
                                                                Return subclasser.CallWindowProc(hWnd, msg, wParam, lParam)
                                                            End Function)
            frm.Text = "again"
            frm.Refresh()
            ' Resizing sends messages whose LParam points at a structure: they pass on whole.
            CType(frm, Form).Size = New Size(300, 260)
            ' DoEvents pumps the queued resize messages before the hook is removed.
            Application.DoEvents()
            subclasser.Dispose()
            Assert.Contains(WM_WINDOWPOSCHANGED, vb6Seen)
        End Using
    End Sub

End Class
