''' <summary>
''' A control that copies its properties from another of its kind, as a control array's Load does.
''' </summary>
Public Interface IVB6CopyProperties
    Sub CopyFrom(ByVal control As Object)
End Interface
