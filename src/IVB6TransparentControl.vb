''' <summary>
''' A control whose container paints it, or paints behind it.
''' </summary>
Public Interface IVB6TransparentControl
    Function IsTransparent() As Boolean
    Property IsBackgroundControl As Boolean
End Interface
