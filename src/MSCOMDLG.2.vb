Partial Public Class MSComDlg

End Class
