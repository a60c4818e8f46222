''' <summary>
''' A data control or data source that moves the values between its recordset and its bound controls.
''' </summary>
Public Interface IVB6DataSource
    ReadOnly Property BoundControls As List(Of IVB6BoundControl)
    Property UnderlyingRecordset As Object
    Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
    Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)
    Event DataSourceOpen As EventHandler
    Event DataSourceClose As EventHandler
End Interface
