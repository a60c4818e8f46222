Partial Public Class MSBind
End Class
