''' <summary>
''' A control bound to a field of a data source.
''' </summary>
Public Interface IVB6BoundControl
    Property DataSource As Object
    Property DataMember As String
    Property DataField As String
    Property DataFormat As VB6StdDataFormat
    Property DataFormatValues As String
    Property DataChanged As Boolean
    ''' <summary>
    ''' The value of the bound property.
    ''' </summary>
    Property BoundValue As Object
    ''' <summary>
    ''' The data source that serves DataSource and DataMember.
    ''' </summary>
    Property RealDataSource As IVB6DataSource
End Interface
