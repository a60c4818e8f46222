''' <summary>
''' Every member returns a fixed empty or zero value, and each setter discards what it is given, so
''' an instance holds no state. Reading Key after assigning it still gives an empty string, and
''' DisplayType always reads back as rtfDisplayContent.
''' </summary>
<VB6Object("RichTextLib.OLEObject")>
Public Class VB6OLEObject

    Public ReadOnly Property [Class] As String
        Get
            Return ""
        End Get
    End Property

    Public Property DisplayType As RichTextLib.DisplayTypeConstants
        Get
            Return RichTextLib.DisplayTypeConstants.rtfDisplayContent
        End Get
        Set(value As RichTextLib.DisplayTypeConstants)

        End Set
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return 0
        End Get
    End Property

    Public Property Key As String
        Get
            Return ""
        End Get
        Set(value As String)

        End Set
    End Property

    Public ReadOnly Property ObjectVerbFlags As Object
        Get
            Return New Object() {}
        End Get
    End Property

    ''' <summary>
    ''' ObjectVerbs gives an empty String array and ObjectVerbFlags an empty Object array, which
    ''' agrees with ObjectVerbsCount being 0.
    ''' </summary>
    Public ReadOnly Property ObjectVerbs As Object
        Get
            Return New String() {}
        End Get
    End Property

    Public ReadOnly Property ObjectVerbsCount As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The verb argument is ignored whether or not it is passed.
    ''' </summary>
    Public Sub DoVerb(Optional ByVal verb As Object = "")
    End Sub

    Public Function FetchVerbs() As Integer
        Return 0
    End Function

End Class
