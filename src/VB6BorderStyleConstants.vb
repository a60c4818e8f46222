''' <summary>
''' Possible values for the BorderStyle property
''' </summary>
Public Enum VB6BorderStyleConstants

    ''' <summary>
    ''' No border or border element (Intrinsic constant = vbBSNone)
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Single line border (Intrinsic constant = vbFixedSingle)
    ''' </summary>
    FixedSingle = 1

End Enum
