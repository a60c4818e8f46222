Partial Public Class MSCommLib

End Class
