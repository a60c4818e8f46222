Partial Public Class MSAdodcLib
End Class
