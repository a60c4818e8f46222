''' <summary>
''' Possible values for the BackStyle property
''' </summary>
Public Enum VB6BackStyleConstants

    ''' <summary>
    ''' (Intrinsic constant = vbTransparent)
    ''' </summary>
    Transparent = 0

    ''' <summary>
    ''' (Intrinsic constant = vbOpaque)
    ''' </summary>
    Opaque = 1

End Enum
