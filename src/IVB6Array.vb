''' <summary>
''' A VB6 array of any element type, with any lower bound.
''' </summary>
Public Interface IVB6Array
    ReadOnly Property Rank As Integer
    Function [GetType]() As Type
    Function GetValue(ByVal ParamArray args() As Integer) As Object
    Sub SetValue(ByVal value As Object, ByVal ParamArray args() As Integer)
    Function LBound(Optional ByVal rank As Integer = 1) As Integer
    Function UBound(Optional ByVal rank As Integer = 1) As Integer
    Sub Clear()
End Interface
