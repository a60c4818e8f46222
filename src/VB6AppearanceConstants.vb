''' <summary>
''' Possible values for the Appearance properties
''' </summary>
Public Enum VB6AppearanceConstants

    ''' <summary>
    ''' Flat (Intrinsic constant = vbFlat)
    ''' </summary>
    Flat = 0

    ''' <summary>
    ''' 3D (Intrinsic constant = v3D)
    ''' </summary>
    ThreeD = 1

End Enum
