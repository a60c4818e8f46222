' Holds one enumeration with three values, 0 to 2, nested in this class.
Partial Public Class MSBind

    Public Enum UpdateMode
        vbUsePropertyAttributes = 0
        vbUpdateWhenPropertyChanges = 1
        vbUpdateWhenRowChanges = 2
    End Enum

End Class
