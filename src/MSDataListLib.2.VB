Partial Public Class MSDataListLib
End Class
