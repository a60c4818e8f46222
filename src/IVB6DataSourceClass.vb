''' <summary>
''' A class or user control that serves data: GetDataMember returns the data of a data member.
''' </summary>
Public Interface IVB6DataSourceClass
    Sub GetDataMember(ByVal dataMember As String, ByRef data As Object)
End Interface
