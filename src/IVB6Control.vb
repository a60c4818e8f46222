''' <summary>
''' Represents a control
''' </summary>
''' <summary>
''' Adds a settable Container, where Nothing means the control has no container.
''' </summary>
Public Interface IVB6Control
    Inherits DorteTia.VB6Library.IVB6Component

    ''' <summary>
    ''' The container that holds one or more controls
    ''' </summary>
    ''' <value>The container object or a Nothing reference</value>
    ''' <returns>The container object or a Nothing reference</returns>
    Property Container As Object

End Interface
