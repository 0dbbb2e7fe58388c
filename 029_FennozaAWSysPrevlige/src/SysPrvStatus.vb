''' <summary>
''' 权限状态项（SysPrvStatusItem）：表单 FormListIndex 下按字段 DBFieldIndex 判断的状态项。
''' </summary>
Public Class SysPrvStatusItem
    Inherits SysTableObj
    Public Sub New()
        ' Identity key: ClearData sets PrvStatusItemIdx to -1, and SaveToDB inserts the row
        ' without it and then writes the SCOPE_IDENTITY value back into it.
        MyBase.New("SysPrvStatusItem", "PrvStatusItemIdx", True)
    End Sub
    ''' <summary>
    ''' Every property here is a column, so each name must equal a SysPrvStatusItem column name,
    ''' because SysTableObj reads and writes the columns by property name.
    ''' </summary>
    Public Property PrvStatusItemIdx As Integer
    Public Property FormListIndex As Integer
    Public Property Description As String
    Public Property DBFieldIndex As Integer
    Public Property ValidFlag As Integer
End Class

''' <summary>
''' 权限状态明细（SysPrvStatusDetail）：权限 PreviligeID 对状态项的条件（运算符 OperatorType，值 MyValue）。
''' </summary>
Public Class SysPrvStatusDetail
    Inherits SysTableObj
    Public Sub New()
        MyBase.New("SysPrvStatusDetail", "PrvStatusDetailID", True)
    End Sub
    ''' <summary>
    ''' The same rule applies here: each property name maps one-to-one to a SysPrvStatusDetail
    ''' column, and PrvStatusDetailID is the identity key.
    ''' </summary>
    Public Property PrvStatusDetailID As Integer
    Public Property PreviligeID As Integer
    Public Property PrvStatusItemIdx As Integer
    Public Property OperatorType As Integer
    Public Property MyValue As String
    Public Property ValueType As Integer
    Public Property DBFieldIndex As Integer
    Public Property FormListIndex As Integer
End Class
