Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices

Public NotInheritable Class VB6Utils
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The system colours in the order of their indices: &H80000000 Or index names one.
    ''' </summary>
    Private Shared ReadOnly OleSystemColors() As KnownColor = {KnownColor.ScrollBar, KnownColor.Desktop, _
        KnownColor.ActiveCaption, KnownColor.InactiveCaption, KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame, _
        KnownColor.MenuText, KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder, _
        KnownColor.InactiveBorder, KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText, _
        KnownColor.Control, KnownColor.ControlDark, KnownColor.GrayText, KnownColor.ControlText, _
        KnownColor.InactiveCaptionText, KnownColor.ControlLightLight, KnownColor.ControlDarkDark, _
        KnownColor.ControlLight, KnownColor.InfoText, KnownColor.Info, 0, KnownColor.HotTrack, _
        KnownColor.GradientActiveCaption, KnownColor.GradientInactiveCaption, KnownColor.MenuHighlight, KnownColor.MenuBar}

    ''' <summary>
    ''' A negative value is a system colour; one with an unknown index maps to ControlText.
    ''' </summary>
    Friend Shared Function FromOleColor(ByVal value As Integer) As Color
        If value < 0 Then
            Dim index As Integer = value And &HFFFFFF
            If index < OleSystemColors.Length AndAlso OleSystemColors(index) <> 0 Then Return Color.FromKnownColor(OleSystemColors(index))
            Return System.Drawing.SystemColors.ControlText
        ElseIf value < &H80000000& Then
            ' OLE stores &H00BBGGRR while FromArgb reads &HAARRGGBB, so red and blue swap:
            ' &H123456 becomes &H563412, and the colour is opaque.
            Dim argb As Integer = (value And &HFF00&) Or ((value \ (2 ^ 16)) And &HFF) Or ((value And &HFF) * (2 ^ 16))
            Return Color.FromArgb(255, Color.FromArgb(argb))
        Else
            value = value And Not &H80000000&
            Return Color.FromKnownColor(CType(value, KnownColor))
        End If
    End Function

    Friend Shared Function ToOleColor(ByVal value As Color) As Integer
        If value.IsSystemColor AndAlso System.Array.IndexOf(OleSystemColors, value.ToKnownColor) >= 0 Then
            Return &H80000000 Or System.Array.IndexOf(OleSystemColors, value.ToKnownColor)
        Else
            Return (CInt(value.B) << 16) Or (CInt(value.G) << 8) Or CInt(value.R)
        End If
    End Function
End Class
