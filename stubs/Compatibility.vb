' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which
' can't be had here: only the members the library calls, computed with System.Drawing.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Private m_Dpi As SizeF

        ' The screen's DPI, read once; 96 where no display answers.
        Private ReadOnly Property ScreenDpi As SizeF
            Get
                If m_Dpi.IsEmpty Then
                    Try
                        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                            m_Dpi = New SizeF(g.DpiX, g.DpiY)
                        End Using
                    Catch
                        m_Dpi = New SizeF(96, 96)
                    End Try
                End If
                Return m_Dpi
            End Get
        End Property

        Public Function TwipsPerPixelX() As Single
            Return 1440 / ScreenDpi.Width
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440 / ScreenDpi.Height
        End Function

        Public Function FontChangeName(ByVal font As Font, ByVal name As String) As Font
            Return New Font(name, font.Size, font.Style, font.Unit, font.GdiCharSet)
        End Function

        Public Function FontChangeSize(ByVal font As Font, ByVal size As Single) As Font
            Return New Font(font.FontFamily, size, font.Style, font.Unit, font.GdiCharSet)
        End Function

        Public Function FontChangeBold(ByVal font As Font, ByVal bold As Boolean) As Font
            Return ChangeStyle(font, FontStyle.Bold, bold)
        End Function

        Public Function FontChangeItalic(ByVal font As Font, ByVal italic As Boolean) As Font
            Return ChangeStyle(font, FontStyle.Italic, italic)
        End Function

        Public Function FontChangeStrikeout(ByVal font As Font, ByVal strikeout As Boolean) As Font
            Return ChangeStyle(font, FontStyle.Strikeout, strikeout)
        End Function

        Public Function FontChangeUnderline(ByVal font As Font, ByVal underline As Boolean) As Font
            Return ChangeStyle(font, FontStyle.Underline, underline)
        End Function

        Public Function FontChangeGdiCharSet(ByVal font As Font, ByVal gdiCharSet As Byte) As Font
            Return New Font(font.FontFamily, font.Size, font.Style, font.Unit, gdiCharSet)
        End Function

        Private Function ChangeStyle(ByVal font As Font, ByVal style As FontStyle, ByVal value As Boolean) As Font
            Dim newStyle As FontStyle = If(value, font.Style Or style, font.Style And Not style)
            Return New Font(font, newStyle)
        End Function

    End Module

End Namespace
