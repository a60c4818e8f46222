Imports System.ComponentModel

''' <summary>
''' A form or user control: it owns the program's components and its tooltip.
''' </summary>
Public Interface IVB6ComponentContainer
    Inherits IVB6ControlContainer

    ReadOnly Property Components6 As List(Of Component)
    ReadOnly Property ComponentsNET As IContainer
    ReadOnly Property TooltipControl As ToolTip
    ''' <summary>
    ''' The windowless controls it paints; Nothing makes it gather them again.
    ''' </summary>
    Property LightweightControls As List(Of VB6LightweightControl)

End Interface
