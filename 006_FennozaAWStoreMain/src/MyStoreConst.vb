''' <summary>
''' Holds one public integer constant, MODNO_MYSTORE, with the value 30.
''' </summary>
Public Class MyStoreConst
    Public Const MODNO_MYSTORE = 30
End Class
