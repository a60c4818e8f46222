''' <summary>
''' A control that holds other controls and measures them in its own scale units.
''' </summary>
Public Interface IVB6ControlContainer

    Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics
    Sub ReleaseGraphics(ByVal gr As Graphics)
    Sub Invalidate()
    Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
    Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
    Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
    Property ScaleMode As VBRUN.ScaleModeConstants
    Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single
    Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single
    Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
    ''' <summary>
    ''' The child controls with a transparent background; Nothing makes the container gather them again.
    ''' </summary>
    Property TransparentControls As List(Of Control)

End Interface
