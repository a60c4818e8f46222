Partial Public Class MSComctlLib

End Class
