Partial Public Class MSMAPI
End Class
