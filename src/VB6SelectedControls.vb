''' <summary>
''' A read-only collection of Object that registers Item as its default member.
''' </summary>
<VB6Object("VB.SelectedControls", DefaultMember:="Item")> _
Public Class VB6SelectedControls
    Inherits VB6ReadOnlyCollection(Of Object)

End Class
