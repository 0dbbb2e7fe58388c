''' <summary>
''' 运输异常（TrkAccident）：签收时登记的破损、少件、退包等异常，及其后各级处理意见与状态
''' （AcdStatusType：5 调度意见，10 采购结果，15 提交 QC，20 QC 意见，25 总经理意见，30 结案）。
''' </summary>
Public Class TrkAccident
    Inherits Fennoza.AWTruckBase.TrkBaseObj
    ''' <summary>
    ''' The base object is built with the name TrkAccident, matching the class summary, and the
    ''' properties below carry the record's fields.
    ''' </summary>
    Public Sub New()
        MyBase.New("TrkAccident")
    End Sub
    ''' <summary>
    ''' This is the integer ID that MakeCloseAccident passes to LoadFromDB to pick the record.
    ''' </summary>
    Public Property TrkAccidentID As Integer
    Public Property AcdAdvise As String
    Public Property AcdAnalysis As String
    Public Property AcdDescription As String
    ''' <summary>
    ''' Each approval step stores a date and a person number as a pair: dispatch, purchase, QC,
    ''' project manager and general manager.
    ''' </summary>
    Public Property AcdDispatchDate As Date
    Public Property AcdDispatchPersonNo As String
    Public Property AcdEventNo As String
    Public Property AcdGeneralManagerDate As Date
    Public Property AcdGeneralManagerPresonNo As String
    Public Property AcdNote As String
    Public Property AcdProjectManagerDate As Date
    Public Property AcdProjectManagerPresonNo As String
    Public Property AcdPurchaseDate As Date
    Public Property AcdPurchasePersonNo As String
    Public Property AcdQCDate As Date
    Public Property AcdQCPresonNo As String
    Public Property AcdResult As String
    Public Property AcdStatusType As Integer
    Public Property AcdToCompany2 As String
    Public Property AcdToPerson1 As String
    Public Property AcdToPerson2 As String
    Public Property Deduction As Decimal
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
    ''' <summary>
    ''' OrderBillID and TrkCarBillID are the same pair of keys that SvcOrderNode.MakeEachSave uses
    ''' to find an order's node row.
    ''' </summary>
    Public Property OrderBillID As Integer
    Public Property TrkCarBillID As Integer
    Public Property VehicleNo As String

    '结案：异常状态改为 30
    Public Function MakeCloseAccident(ByVal lMyTrkAccidentID As Integer) As Boolean
        ' If the record cannot be loaded, the method returns False before any property changes, so
        ' nothing is saved for an unknown ID.
        If Not Me.LoadFromDB(lMyTrkAccidentID) Then Return False
        ' The status is set to 30 whatever its current value; no earlier stage such as 25 is
        ' checked first.
        Me.AcdStatusType = 30
        ' The caller learns of a failed write only through this Boolean.
        Return Me.SaveToDB()
    End Function
End Class

''' <summary>
''' 物料容器（TsMatContainer）：容器类型 ContainerTypeNo 可装物料 MaterialNo 的数量 ConQty。
''' </summary>
Public Class TsMatContainer
    Inherits Fennoza.AWTruckBase.TrkBaseObj
    ''' <summary>
    ''' Built the same way as TrkAccident, with TsMatContainer handed to the base.
    ''' </summary>
    Public Sub New()
        MyBase.New("TsMatContainer")
    End Sub
    Public Property TsMatContainerID As Integer
    Public Property ContainerTypeNo As String
    Public Property MaterialNo As String
    ''' <summary>
    ''' This is a Decimal, so a container type can hold a fractional quantity of a material.
    ''' </summary>
    Public Property ConQty As Decimal
    Public Property ValidFlag As Integer
    Public Property ConditionType As Integer
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
End Class

''' <summary>
''' 地址联系人（TsObjAddressContact）：客户地址 TsObjAddressID 的联系人。
''' </summary>
Public Class TsObjAddressContact
    Inherits Fennoza.AWTruckBase.TrkBaseObj
    ''' <summary>
    ''' Built the same way as the other TrkBaseObj classes, with TsObjAddressContact handed to the
    ''' base.
    ''' </summary>
    Public Sub New()
        MyBase.New("TsObjAddressContact")
    End Sub
    Public Property TsObjAddressContactID As Integer
    ''' <summary>
    ''' Links the contact to its address record by that record's integer ID.
    ''' </summary>
    Public Property TsObjAddressID As Integer
    Public Property ContactNo As String
    Public Property ContactName As String
    Public Property ContactMail As String
    Public Property ContactTel As String
    Public Property ContactMobile As String
    Public Property ContactType As Integer
    Public Property DeleteFlag As Integer
    Public Property ValidFlag As Integer
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
End Class

''' <summary>
''' 司机（MTDriver），主键司机编号 DriverNo。
''' </summary>
Public Class MTDriver
    Inherits Fennoza.AWSysPrevlige.SysTableObj
    ''' <summary>
    ''' Unlike the TrkBaseObj classes, the SysTableObj base is also given the key column DriverNo,
    ''' so a driver record is keyed by a string code rather than an integer ID property.
    ''' </summary>
    Public Sub New()
        MyBase.New("MTDriver", "DriverNo", False)
    End Sub
    Public Property DriverNo As String
    Public Property DriverNameC As String
    Public Property DriverNameE As String
    Public Property RemberCode As String
    Public Property StandarCode As String
    Public Property ObjectNo As String
    Public Property EmployeeNo As String
    Public Property DepartmentNo As String
    Public Property SectionNo As String
    Public Property IDCode As String
    Public Property IDAddress As String
    Public Property Address As String
    Public Property Tel As String
    Public Property Mobile As String
    Public Property EMail As String
    Public Property Profession As String
    Public Property MarrigeType As Integer
    Public Property BirthDate As Date
    Public Property WorkDate As Date
    Public Property ValidFlag As Integer
    Public Property DeleteFlag As Integer
    Public Property Note As String
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
End Class

Namespace Global.Fennoza.AWTruckBase

    ''' <summary>
    ''' 运输站点（MTSite），主键站点编号 SiteNo。
    ''' </summary>
    Public Class MTSite
        Inherits Fennoza.AWSysPrevlige.SysTableObj
        ''' <summary>
        ''' It is declared under a Global-qualified namespace, so its full name is not prefixed by
        ''' the project's root namespace; construction mirrors MTDriver, with SiteNo as the key
        ''' column.
        ''' </summary>
        Public Sub New()
            MyBase.New("MTSite", "SiteNo", False)
        End Sub
        Public Property SiteNo As String
        Public Property SiteNameC As String
        Public Property RemberCode As String
        Public Property StandarCode As String
        Public Property SiteType As Integer
        Public Property WareHouseNo As String
        Public Property DepartmentNo As String
        ''' <summary>
        ''' Province, city and area numbers are stored as separate string codes next to the
        ''' free-text SiteAddr.
        ''' </summary>
        Public Property SiteProvinceNo As String
        Public Property SiteCityNo As String
        Public Property SiteAreaNo As String
        Public Property SiteAddr As String
        Public Property ValidFlag As Integer
        Public Property Note As String
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
    End Class

End Namespace
