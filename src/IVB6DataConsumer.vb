''' <summary>
''' An object that takes its data from a data member of a data source.
''' </summary>
Public Interface IVB6DataConsumer
    Property DataMember As String
End Interface
