''' <summary>
''' Derived class that creates a new instance automatically when a null item is read.
''' </summary>
Public Class VB6ArrayNew(Of T As New)
    Inherits VB6Array(Of T)

    ''' <summary>
    ''' Initializes a new instance; you can pass upper- and lower-bound index values, as with VB6.
    ''' </summary>
    Public Sub New(ByVal ParamArray bounds() As Int32)
        ' T needs a parameterless constructor so empty slots can be filled on demand.
        MyBase.New(bounds)
    End Sub

    ''' <summary>
    ''' Creates a new object if the specified element is null, then returns it.
    ''' </summary>
    Protected Overrides Function GetItemIndex(ByVal index As Int32, Optional ByVal reading As Boolean = False) As Int32
        Dim idx As Int32 = MyBase.GetItemIndex(index, reading)
        ' Only reads create objects. A setter can still store Nothing, and the next read replaces
        ' it with a new T. The new object is stored, so repeated reads return the same instance.
        If reading Then
            If Me.Items(idx) Is Nothing Then
                Me.Items(idx) = New T
            End If
        End If
        Return idx
    End Function

    ''' <summary>
    ''' Creates a new object if the specified element is null, then returns it.
    ''' </summary>
    Protected Overrides Function GetItemIndex(ByVal index As Int32, ByVal index2 As Int32, Optional ByVal reading As Boolean = False) As Int32
        ' Same rule for two-dimensional access.
        Dim idx As Int32 = MyBase.GetItemIndex(index, index2, reading)
        If reading Then
            If Me.Items(idx) Is Nothing Then
                Me.Items(idx) = New T
            End If
        End If
        Return idx
    End Function

    ''' <summary>
    ''' Creates a new object if the specified element is null, then returns it.
    ''' </summary>
    Protected Overrides Function GetItemIndex(ByVal index As Int32, ByVal index2 As Int32, ByVal index3 As Int32, Optional ByVal reading As Boolean = False) As Int32
        ' Same rule for three-dimensional access.
        Dim idx As Int32 = MyBase.GetItemIndex(index, index2, index3, reading)
        If reading Then
            If Me.Items(idx) Is Nothing Then
                Me.Items(idx) = New T
            End If
        End If
        Return idx
    End Function

End Class
