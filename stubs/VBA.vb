' Stand-in for VB6's VBA library: VbStrConv, whose vbUnicode and vbFromUnicode .NET lacks; the
' other values equal Microsoft.VisualBasic.VbStrConv's.
Namespace VBA

    <Flags()> _
    Public Enum VbStrConv
        vbNone = 0
        vbUpperCase = 1
        vbLowerCase = 2
        vbProperCase = 3
        vbWide = 4
        vbNarrow = 8
        vbKatakana = 16
        vbHiragana = 32
        vbUnicode = 64
        vbFromUnicode = 128
        vbSimplifiedChinese = 256
        vbTraditionalChinese = 512
        vbLinguisticCasing = 1024
    End Enum

End Namespace
