Partial Public Class MSComCtl2

End Class
