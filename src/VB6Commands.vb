''' <summary>
''' A read-only, case-insensitive collection of ADODB commands whose default member is Item.
''' </summary>
<VB6Object("DERuntimeObjects.Commands", DefaultMember:="Item")>
Public Class VB6Commands
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of ADODB.Command)

End Class
