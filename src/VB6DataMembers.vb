Imports System.Collections.Generic

''' <summary>
''' Built on List, so indexing is zero-based, and Add accepts duplicate names without checking.
''' </summary>
<VB6Object("VBRUN.DataMembers")>
Public Class VB6DataMembers
    Inherits List(Of VB6DataMember)

    ' implemented as strong typed variation of the original VBA::Collection implementation
    ' to improve cross-language operability

    Public Overloads Sub Add(ByVal dataMember As String)
        ' Wraps the bare name in a new member object.
        Dim _dataMember As VB6DataMember = New VB6DataMember()
        _dataMember.Name = dataMember
        Me.Add(_dataMember)
    End Sub

    Public Overloads Sub Add(ByVal dataMember As VB6DataMember)
        MyBase.Add(dataMember)
    End Sub


End Class
