' When DATA_SUPPORT is off, declares two empty classes registered as mapping onto VB6Button and
' VB6Buttons.
#If Not DATA_SUPPORT Then
<VB6Object("ComCtlLib.Button", MappingType:=GetType(VB6Button))> _
Public Class VB5Button
End Class

<VB6Object("ComCtlLib.Buttons", MappingType:=GetType(VB6Buttons))> _
Public Class VB5Buttons
End Class
#End If
