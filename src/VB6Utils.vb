Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices

Public NotInheritable Class VB6Utils
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Any negative value, system colour codes included, maps to ControlText.
    ''' </summary>
    Friend Shared Function FromOleColor(ByVal value As Integer) As Color
        If value < 0 Then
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
        If value.IsSystemColor Then
            Return &H80000000 Or CUInt(value.ToKnownColor)
        Else
            Return (CInt(value.B) << 16) Or (CInt(value.G) << 8) Or CInt(value.R)
        End If
    End Function
End Class
