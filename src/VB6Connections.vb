''' <summary>
''' A read-only, case-insensitive collection of ADODB connections whose default member is Item.
''' </summary>
<VB6Object("DERuntimeObjects.Connections", DefaultMember:="Item")>
Public Class VB6Connections
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of ADODB.Connection)

End Class
