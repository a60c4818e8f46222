''' <summary>
''' Represents a component
''' </summary>
Public Interface IVB6Component

    ''' <summary>
    ''' The name of the component
    ''' </summary>
    Property Name As String

    ''' <summary>
    ''' The index of the component in a control array
    ''' </summary>
    ReadOnly Property Index As Short

    ''' <summary>
    ''' The parent of the component
    ''' </summary>
    ReadOnly Property Parent As Object

End Interface
