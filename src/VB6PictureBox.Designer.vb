Partial Class VB6PictureBox
  Inherits System.Windows.Forms.UserControl

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ReleaseHdc()
    If m_MouseIcon IsNot Nothing Then m_MouseIcon.Dispose()
    If AutoRedrawGraphics IsNot Nothing Then
      If AutoRedrawGraphics.Graphics IsNot Nothing Then
        AutoRedrawGraphics.Graphics.Dispose()
      End If
      AutoRedrawGraphics.Dispose()
      AutoRedrawGraphics = Nothing
    End If
    If AutoRedrawContext IsNot Nothing Then
      AutoRedrawContext.Dispose()
      AutoRedrawContext = Nothing
    End If
    MyBase.Dispose(disposing)
  End Sub

End Class
