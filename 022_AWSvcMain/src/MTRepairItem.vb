''' <summary>
''' 维修项目（MTRepairItem），主键维修项目编号 RepairItemNo（维护类型 68）：工时 RepairHour、单价 UnitPrice、适用车型 TruckType。
''' </summary>
Public Class MTRepairItem
    Inherits Fennoza.AWSysPrevlige.SysTableObj
    Public Sub New()
        ' Binds the object to table MTRepairItem, with RepairItemNo as the key column.
        MyBase.New("MTRepairItem", "RepairItemNo", False)
    End Sub
    ''' <summary>
    ''' These auto-implemented properties do no change tracking, unlike setters that call
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property RepairItemNo As String
    Public Property RemberCode As String
    Public Property StandarCode As String
    Public Property RepairItemNameC As String
    Public Property RepairItemNameE As String
    Public Property DepartmentNo As String
    Public Property TruckType As Integer
    ''' <summary>
    ''' RepairHour and UnitPrice are Decimal, so they avoid floating-point rounding.
    ''' </summary>
    Public Property RepairHour As Decimal
    Public Property UnitPrice As Decimal
    Public Property ValidFlag As Integer
    Public Property Note As String
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
End Class
