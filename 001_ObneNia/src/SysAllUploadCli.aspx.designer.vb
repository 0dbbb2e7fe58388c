Partial Public Class SysAllUploadCli
End Class
