''' <summary>
''' Holds only a name, and VB6DataMembers.Add(String) wraps strings in it.
''' </summary>
Public Class VB6DataMember

    Public Property Name As String

End Class
