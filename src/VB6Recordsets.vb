''' <summary>
''' A read-only, case-insensitive collection of ADODB recordsets whose default member is Item.
''' </summary>
<VB6Object("DERuntimeObjects.Recordsets", DefaultMember:="Item")>
Public Class VB6Recordsets
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of ADODB.Recordset)

End Class
