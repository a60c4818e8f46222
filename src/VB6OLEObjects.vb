' This is a list of VB6OLEObject whose own Add, Item and Remove ignore their arguments and never
' change the list. Add and Item always return Nothing.
Imports System.Reflection
Imports System.Runtime.InteropServices

<VB6Object("RichTextLib.OLEObjects", DefaultMember:="Item")>
Public Class VB6OLEObjects
    Inherits List(Of VB6OLEObject)

    Public Function Add _
    (Optional ByVal Index As Integer = -1, _
    Optional ByVal Key As String = "", _
    Optional ByVal source As Object = Nothing, _
    Optional ByVal objclass As String = "" _
    ) As VB6OLEObject
        Return Nothing
    End Function


    ''' <summary>
    ''' With the default key of an empty string, Item still returns Nothing.
    ''' </summary>
    Public ReadOnly Property Item(Optional ByVal key As String = "") As VB6OLEObject
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Remove(ByVal item As String)
    End Sub

End Class
