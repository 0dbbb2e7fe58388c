' Holds one row of the TrkCarBill table as an in-memory object and moves it to and from the
' database through G_objService. Each public data setter compares the new value with the stored
' one. Only when the value differs does it call ChangeObjStatus, so lObjStatus records whether the
' object is new, unchanged since the last load or save, or edited. SaveToDB reads that status to
' choose the INSERT text from GetInsertSQL, the UPDATE text from GetUpdateSQL, or no write at all.
' LoadFromDB, CopyFromDB and Delete all fill the fields through the private LoadDataFromDB.
' ClearData restores the defaults that a newly constructed object has.
Option Strict Off
Option Explicit On 
Imports System.Data
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Works as a change-tracked record. A caller sets properties and then calls SaveToDB. When any
''' database call returns False, the caller reads ErrorMessage.
''' </summary>
Public Class TrkCarBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does. sysObjNew means INSERT, sysObjChanged means UPDATE and
    ''' sysObjNoChanged means nothing to write; any other value makes SaveToDB fail. It is changed
    ''' by ChangeObjStatus, the load, save and delete methods, ClearData and the public ObjStatus
    ''' setter.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Filled by SaveToDB and Delete when they return False, with either a fixed message or the
    ''' caught exception's text. Nothing here clears it on success, so read it only right after one
    ''' of those calls has returned False.
    ''' </summary>
    Private strErrorMsg As String

    '定义对象的属性
    Private lTrkCarBillID As Integer          '标识ID
    ''' <summary>
    ''' ClearData resets this to -1, while every other Integer data field goes to 0. A new object
    ''' therefore inserts -1 into OrderBillID unless the caller sets it first.
    ''' </summary>
    Private lOrderBillID As Integer                '委托单ID 标识ID
    Private strCarBillSiteNo As String                '看板编号 
    Private lCarBillType As Integer                '单据类型
    Private lCarBillStatus As Integer                '单据状态
    Private lCarBillInnerType As Integer                '内转类型
    Private lCarAirSeaType As Integer                '空运自运类型
    Private lCarBillOpType As Integer                '配载类型
    Private strCarBillNote As String                '单据备注 
    Private lCarOverFlag As Integer                '结算状态
    ''' <summary>
    ''' Every DateTime field, this one included, starts at 1900-01-01 after ClearData. Each is
    ''' written to SQL as quoted text in yyyy-MM-dd HH:mm:ss form, so the cleared value goes out as
    ''' '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtCarOverDate As DateTime                '结算时间
    Private strCarOverPersonNo As String                '结算人 
    Private strCarBillFlowNo As String                '单据流水号 
    Private strCarBillCode As String                '单据编号 
    Private strCarBillBarCode As String                '单据条码 
    Private strCarBillLinerNo As String                '班线编号 
    Private lCarBillLinerType As Integer                '班线类型
    Private strDepartmentNo As String               '责任机构编号
    Private strOpNo As String               '操作人员代码

    '承运商信息.
    Private strTruckCarrierNo As String                '承运商 
    Private strTruckContact As String                '联系人 
    Private strTruckTel As String                '联系电话
    Private strTruckEmail As String                '邮箱
    Private strCarCode As String                '车牌 
    Private strCarTypeNo As String                '车类型 
    Private strCarBodyCode As String                '车箱号 
    Private strCarSealCode As String                '关封号 

    '仓库及司机信息.
    Private strLocLoadNo As String                '装货库位 
    Private strLocDestNo As String                '收货库位 
    Private strDriverNo As String                '司机 
    Private strDriverMobile As String                '司机手机 
    Private strSubDriverNo As String                '副司机 
    Private strEscortNo As String                '押运员 

    '计划与实际时间.
    Private dtCarPreOutStkDate As DateTime                '计划出库时间 
    Private strGPSLocation As String                'GPS位置 
    Private dtCarPreDepartDate As DateTime                '计划离开时间 
    Private dtCarActDepartDate As DateTime                '实际离开时间 
    Private dtCarPreArrDate As DateTime                '预计到达时间 
    Private dtCarActArrDate As DateTime                '实际到达时间 

    '里程与油耗信息.
    Private cTimeLimitCount As Decimal
    Private cDistanceStd As Decimal              '标准里程 
    Private cDistanceReal As Decimal              '实际里程 
    Private cMeterStart As Decimal              '起始里程 
    Private cMeterEnd As Decimal              '到达里程 
    Private cOilStd As Decimal              '标准油量 
    Private cOilReal As Decimal              '实耗油量 

    '汇总信息.
    Private cCarTotalQty As Decimal              '件数 
    Private cCarTotalWT As Decimal              '重量 
    Private cCarTotalVol As Decimal              '体积 
    Private cCarTotalPkg As Decimal              '总包装数 

    '装车人及时间.
    Private strMakingPersonNo As String                '装车理货员 
    Private dtMakingDate As DateTime                '装车开始时间 
    Private lStowageFlag As Integer                '装车完成标志
    Private strStowagePersonNo As String                '装车时点货员 
    Private dtStowageDate As DateTime                '装车完成时间 

    '其他.
    Private cUseHourCount As Decimal              '实耗小时数
    Private lCarRoadType As Integer                '线路类型 
    Private strCostFeeGrpNo As String                '运价组号 
    Private lCarType As Integer                '0-普通车次  1-旅游车 2-摘挂车次
    
    '20140427,运单里多补了两个字段
    Private strDriverName1 As String
    Private strDriverName2 As String

    '20140919
    Private strLoadAddress As String
    Private strDestAddress As String
    '20151020
    Private dtOPDate As DateTime
    Private strOPNote As String

    ''' <summary>
    ''' Starts every object in the cleared state: status sysObjNew, ID -1, empty strings, numbers 0
    ''' (OrderBillID -1) and dates 1900-01-01. A SaveToDB called straight after construction would
    ''' therefore INSERT those defaults.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ' 设置数据服务
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '=========================================================================
    '	对象属性
    '=========================================================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The public setter lets a caller force a state. For example, setting sysObjChanged
            ' makes SaveToDB issue an UPDATE without any property being edited, and setting
            ' sysObjNew makes it INSERT the current fields as a new row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '=========================================================================
    '	数据属性：对应表的字段，可以读写，增加了相应的处理
    '=========================================================================
    Public Property TrkCarBillID() As Integer
        Get                       '标识ID
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other data setter, this one does not call ChangeObjStatus. Changing the
            ' ID on an unchanged object therefore leaves SaveToDB with nothing to write. On a
            ' changed object, the UPDATE's WHERE clause then targets the new ID.
            lTrkCarBillID = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the pattern that the data setters below follow: assign and call ChangeObjStatus only
    ''' when the value differs. Setting the same value again keeps an unchanged object unchanged, so
    ''' SaveToDB still skips it. Example: after LoadFromDB with OrderBillID 10, setting 10 changes
    ''' nothing, while setting 11 moves the status to sysObjChanged.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get                       '委托单ID 标识ID
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setters use VB's &lt;&gt; on strings, which treats Nothing as equal to an empty
    ''' string. Assigning Nothing while the field holds "" therefore neither stores Nothing nor
    ''' marks the object changed.
    ''' </summary>
    Public Property CarBillSiteNo() As String
        Get                       '看板编号 
            CarBillSiteNo = Me.strCarBillSiteNo
        End Get
        Set(ByVal Value As String)
            If (strCarBillSiteNo <> Value) Then
                strCarBillSiteNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer codes are stored and written exactly as given. The setter does no range check, so
    ''' any Integer reaches the INSERT or UPDATE text.
    ''' </summary>
    Public Property CarBillType() As Integer
        Get                       '单据类型
            CarBillType = lCarBillType
        End Get
        Set(ByVal Value As Integer)
            If (lCarBillType <> Value) Then
                lCarBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the row's own status column, separate from ObjStatus, which tracks only in-memory
    ''' edits. Changing it is itself an edit and marks a loaded object sysObjChanged.
    ''' </summary>
    Public Property CarBillStatus() As Integer
        Get                       '单据状态
            CarBillStatus = lCarBillStatus
        End Get
        Set(ByVal Value As Integer)
            If (lCarBillStatus <> Value) Then
                lCarBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillInnerType() As Integer
        Get                       '内转类型
            CarBillInnerType = lCarBillInnerType
        End Get
        Set(ByVal Value As Integer)
            If (lCarBillInnerType <> Value) Then
                lCarBillInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarAirSeaType() As Integer
        Get                       '空运自运类型
            CarAirSeaType = lCarAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If (lCarAirSeaType <> Value) Then
                lCarAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with the other type codes, the meaning of each number is not interpreted anywhere in this
    ''' class. The value only passes between property, field and column.
    ''' </summary>
    Public Property CarBillOpType() As Integer
        Get                       '配载类型
            CarBillOpType = lCarBillOpType
        End Get
        Set(ByVal Value As Integer)
            If (lCarBillOpType <> Value) Then
                lCarBillOpType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text. When the SQL is built, it is passed through SB_FormatSQLString and then placed
    ''' between single quotes. LoadDataFromDB reads it back through SB_MyTrim.
    ''' </summary>
    Public Property CarBillNote() As String
        Get                       '单据备注 
            CarBillNote = Me.strCarBillNote
        End Get
        Set(ByVal Value As String)
            If (strCarBillNote <> Value) Then
                strCarBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The settlement flag, date and person are independent properties. Setting CarOverFlag does
    ''' not fill CarOverDate or CarOverPersonNo, so a caller sets each one it needs.
    ''' </summary>
    Public Property CarOverFlag() As Integer
        Get                       '结算状态
            CarOverFlag = lCarOverFlag
        End Get
        Set(ByVal Value As Integer)
            If (lCarOverFlag <> Value) Then
                lCarOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarOverDate() As DateTime
        Get                       '结算时间
            CarOverDate = dtCarOverDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime <> compares full precision down to ticks, while the SQL keeps only whole
            ' seconds. Setting 10:00:00.500 over a loaded 10:00:00 marks the object changed, yet
            ' the UPDATE writes the same 10:00:00 text.
            If (dtCarOverDate <> Value) Then
                dtCarOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarOverPersonNo() As String
        Get                       '结算人 
            CarOverPersonNo = Me.strCarOverPersonNo
        End Get
        Set(ByVal Value As String)
            If (strCarOverPersonNo <> Value) Then
                strCarOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CarBillFlowNo, CarBillCode and CarBillBarCode are three separate columns. None of them is
    ''' generated or checked for uniqueness here, so whatever the caller sets is saved.
    ''' </summary>
    Public Property CarBillFlowNo() As String
        Get                       '单据流水号 
            CarBillFlowNo = Me.strCarBillFlowNo
        End Get
        Set(ByVal Value As String)
            If (strCarBillFlowNo <> Value) Then
                strCarBillFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillCode() As String
        Get                       '单据编号 
            CarBillCode = Me.strCarBillCode
        End Get
        Set(ByVal Value As String)
            If (strCarBillCode <> Value) Then
                strCarBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillBarCode() As String
        Get                       '单据条码 
            CarBillBarCode = Me.strCarBillBarCode
        End Get
        Set(ByVal Value As String)
            If (strCarBillBarCode <> Value) Then
                strCarBillBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillLinerNo() As String
        Get                       '班线编号 
            CarBillLinerNo = Me.strCarBillLinerNo
        End Get
        Set(ByVal Value As String)
            If (strCarBillLinerNo <> Value) Then
                strCarBillLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBillLinerType() As Integer
        Get                       '班线类型
            CarBillLinerType = lCarBillLinerType
        End Get
        Set(ByVal Value As Integer)
            If (lCarBillLinerType <> Value) Then
                lCarBillLinerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has no inline label like its neighbours, but follows the same load, save and change-tracking
    ''' path as the other string fields.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = Me.strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If (strDepartmentNo <> Value) Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OpNo() As String
        Get
            OpNo = Me.strOpNo
        End Get
        Set(ByVal Value As String)
            If (strOpNo <> Value) Then
                strOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '承运商信息.
    Public Property TruckCarrierNo() As String
        Get                       '承运商
            TruckCarrierNo = Me.strTruckCarrierNo
        End Get
        Set(ByVal Value As String)
            If (strTruckCarrierNo <> Value) Then
                strTruckCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckContact() As String
        Get                       '联系人
            TruckContact = Me.strTruckContact
        End Get
        Set(ByVal Value As String)
            If (strTruckContact <> Value) Then
                strTruckContact = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as plain text. It is not validated or reformatted here, beyond the trimming done on
    ''' load.
    ''' </summary>
    Public Property TruckTel() As String
        Get                       '联系电话
            TruckTel = Me.strTruckTel
        End Get
        Set(ByVal Value As String)
            If (strTruckTel <> Value) Then
                strTruckTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckEmail() As String
        Get                       '邮箱
            TruckEmail = Me.strTruckEmail
        End Get
        Set(ByVal Value As String)
            If (strTruckEmail <> Value) Then
                strTruckEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarCode() As String
        Get                       '车牌 
            CarCode = Me.strCarCode
        End Get
        Set(ByVal Value As String)
            If (strCarCode <> Value) Then
                strCarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTypeNo() As String
        Get                       '车类型 
            CarTypeNo = Me.strCarTypeNo
        End Get
        Set(ByVal Value As String)
            If (strCarTypeNo <> Value) Then
                strCarTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarBodyCode() As String
        Get                       '车箱号 
            CarBodyCode = Me.strCarBodyCode
        End Get
        Set(ByVal Value As String)
            If (strCarBodyCode <> Value) Then
                strCarBodyCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarSealCode() As String
        Get                       '关封号 
            CarSealCode = Me.strCarSealCode
        End Get
        Set(ByVal Value As String)
            If (strCarSealCode <> Value) Then
                strCarSealCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '仓库及司机信息.
    Public Property LocLoadNo() As String
        Get                       '装货库位 
            LocLoadNo = Me.strLocLoadNo
        End Get
        Set(ByVal Value As String)
            If (strLocLoadNo <> Value) Then
                strLocLoadNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' These location codes are kept apart from the free-text LoadAddress and DestAddress further
    ''' down. The class keeps no link between a code and its address.
    ''' </summary>
    Public Property LocDestNo() As String
        Get                       '收货库位 
            LocDestNo = Me.strLocDestNo
        End Get
        Set(ByVal Value As String)
            If (strLocDestNo <> Value) Then
                strLocDestNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the driver code. DriverName1 and DriverName2 later hold names in separate columns, and
    ''' setting one does not update the other.
    ''' </summary>
    Public Property DriverNo() As String
        Get                       '司机 
            DriverNo = Me.strDriverNo
        End Get
        Set(ByVal Value As String)
            If (strDriverNo <> Value) Then
                strDriverNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DriverMobile() As String
        Get                       '司机手机 
            DriverMobile = Me.strDriverMobile
        End Get
        Set(ByVal Value As String)
            If (strDriverMobile <> Value) Then
                strDriverMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubDriverNo() As String
        Get                       '副司机 
            SubDriverNo = Me.strSubDriverNo
        End Get
        Set(ByVal Value As String)
            If (strSubDriverNo <> Value) Then
                strSubDriverNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EscortNo() As String
        Get                       '押运员 
            EscortNo = Me.strEscortNo
        End Get
        Set(ByVal Value As String)
            If (strEscortNo <> Value) Then
                strEscortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计划与实际时间.
    Public Property CarPreOutStkDate() As DateTime
        Get                       '计划出库时间 
            CarPreOutStkDate = dtCarPreOutStkDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtCarPreOutStkDate <> Value) Then
                dtCarPreOutStkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept as plain text among the date fields. It sits at the same position in both SQL
    ''' statements, and that position must stay aligned between GetInsertSQL's column list and its
    ''' value list.
    ''' </summary>
    Public Property GPSLocation() As String
        Get                       'GPS位置 
            GPSLocation = Me.strGPSLocation
        End Get
        Set(ByVal Value As String)
            If (strGPSLocation <> Value) Then
                strGPSLocation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarPreDepartDate() As DateTime
        Get                       '计划离开时间 
            CarPreDepartDate = dtCarPreDepartDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtCarPreDepartDate <> Value) Then
                dtCarPreDepartDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Planned and actual times are independent. Nothing here compares CarActDepartDate with
    ''' CarPreDepartDate or with the arrival times, so any order of dates is accepted.
    ''' </summary>
    Public Property CarActDepartDate() As DateTime
        Get                       '实际离开时间 
            CarActDepartDate = dtCarActDepartDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtCarActDepartDate <> Value) Then
                dtCarActDepartDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarPreArrDate() As DateTime
        Get                       '预计到达时间 
            CarPreArrDate = dtCarPreArrDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtCarPreArrDate <> Value) Then
                dtCarPreArrDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarActArrDate() As DateTime
        Get                       '实际到达时间 
            CarActArrDate = dtCarActArrDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtCarActArrDate <> Value) Then
                dtCarActArrDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '里程与油耗信息.
    Public Property TimeLimitCount() As Decimal
        Get
            TimeLimitCount = cTimeLimitCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal setters compare numerically, so setting 1.00 over a stored 1.0 counts as
            ' equal and does not mark the object changed.
            If (cTimeLimitCount <> Value) Then
                cTimeLimitCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DistanceStd() As Decimal
        Get                       '标准里程 
            DistanceStd = cDistanceStd
        End Get
        Set(ByVal Value As Decimal)
            If (cDistanceStd <> Value) Then
                cDistanceStd = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No field is derived here. DistanceReal is not computed from MeterEnd minus MeterStart, so a
    ''' caller that changes the meter readings must set DistanceReal itself.
    ''' </summary>
    Public Property DistanceReal() As Decimal
        Get                       '实际里程 
            DistanceReal = cDistanceReal
        End Get
        Set(ByVal Value As Decimal)
            If (cDistanceReal <> Value) Then
                cDistanceReal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MeterStart() As Decimal
        Get                       '起始里程 
            MeterStart = cMeterStart
        End Get
        Set(ByVal Value As Decimal)
            If (cMeterStart <> Value) Then
                cMeterStart = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MeterEnd() As Decimal
        Get                       '到达里程 
            MeterEnd = cMeterEnd
        End Get
        Set(ByVal Value As Decimal)
            If (cMeterEnd <> Value) Then
                cMeterEnd = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OilStd() As Decimal
        Get                       '标准油量 
            OilStd = cOilStd
        End Get
        Set(ByVal Value As Decimal)
            If (cOilStd <> Value) Then
                cOilStd = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' OilReal is set directly, like OilStd. The class computes no difference between the standard
    ''' and real values.
    ''' </summary>
    Public Property OilReal() As Decimal
        Get                       '实耗油量 
            OilReal = cOilReal
        End Get
        Set(ByVal Value As Decimal)
            If (cOilReal <> Value) Then
                cOilReal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '汇总信息.
    Public Property CarTotalQty() As Decimal
        Get                       '件数 
            CarTotalQty = cCarTotalQty
        End Get
        Set(ByVal Value As Decimal)
            ' The four totals are stored values, not sums. The class reads no line items, so
            ' callers must keep them in step with whatever they total.
            If (cCarTotalQty <> Value) Then
                cCarTotalQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalWT() As Decimal
        Get                       '重量 
            CarTotalWT = cCarTotalWT
        End Get
        Set(ByVal Value As Decimal)
            If (cCarTotalWT <> Value) Then
                cCarTotalWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalVol() As Decimal
        Get                       '体积 
            CarTotalVol = cCarTotalVol
        End Get
        Set(ByVal Value As Decimal)
            If (cCarTotalVol <> Value) Then
                cCarTotalVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarTotalPkg() As Decimal
        Get                       '总包装数 
            CarTotalPkg = cCarTotalPkg
        End Get
        Set(ByVal Value As Decimal)
            If (cCarTotalPkg <> Value) Then
                cCarTotalPkg = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '装车人及时间.
    Public Property MakingPersonNo() As String
        Get                       '装车理货员 
            MakingPersonNo = Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get                       '装车开始时间 
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting StowageFlag does not fill StowageDate or StowagePersonNo. Each one is its own column
    ''' and must be set separately.
    ''' </summary>
    Public Property StowageFlag() As Integer
        Get                       '装车完成标志
            StowageFlag = lStowageFlag
        End Get
        Set(ByVal Value As Integer)
            If (lStowageFlag <> Value) Then
                lStowageFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StowagePersonNo() As String
        Get                       '装车时点货员 
            StowagePersonNo = Me.strStowagePersonNo
        End Get
        Set(ByVal Value As String)
            If (strStowagePersonNo <> Value) Then
                strStowagePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StowageDate() As DateTime
        Get                       '装车完成时间 
            StowageDate = dtStowageDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtStowageDate <> Value) Then
                dtStowageDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '其他.
    Public Property UseHourCount() As Decimal
        Get
            UseHourCount = cUseHourCount
        End Get
        Set(ByVal Value As Decimal)
            ' Not derived from the departure and arrival times. It is written exactly as given.
            If (cUseHourCount <> Value) Then
                cUseHourCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarRoadType() As Integer
        Get                       '线路类型 
            CarRoadType = lCarRoadType
        End Get
        Set(ByVal Value As Integer)
            If (lCarRoadType <> Value) Then
                lCarRoadType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostFeeGrpNo() As String
        Get                       '运价组号 
            CostFeeGrpNo = Me.strCostFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If (strCostFeeGrpNo <> Value) Then
                strCostFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarType() As Integer
        Get
            CarType = lCarType
        End Get
        Set(ByVal value As Integer)
            ' ClearData sets this to 0, the first value listed in the comment on lCarType.
            If (lCarType <> value) Then
                lCarType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '20140427,运单里补了两个字段
    Public Property DriverName1() As String
        Get
            DriverName1 = Me.strDriverName1
        End Get
        Set(ByVal Value As String)
            If strDriverName1 <> Value Then
                strDriverName1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '20140427,运单里补了两个字段
    Public Property DriverName2() As String
        Get
            DriverName2 = Me.strDriverName2
        End Get
        Set(ByVal Value As String)
            If strDriverName2 <> Value Then
                strDriverName2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '20140919
    Public Property LoadAddress() As String
        Get
            ' LoadAddress and DestAddress sit near the end of both SQL column lists. Adding a
            ' column means adding it in five places: GetInsertSQL's column list, its value list,
            ' GetUpdateSQL, LoadDataFromDB and ClearData.
            LoadAddress = Me.strLoadAddress
        End Get
        Set(ByVal Value As String)
            If strLoadAddress <> Value Then
                strLoadAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestAddress() As String
        Get
            DestAddress = Me.strDestAddress
        End Get
        Set(ByVal Value As String)
            If strDestAddress <> Value Then
                strDestAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '20151020
    Public Property OPDate() As DateTime
        Get
            OPDate = Me.dtOPDate
        End Get
        Set(ByVal Value As DateTime)
            ' Has no default other than ClearData's 1900-01-01. SaveToDB does not stamp it with
            ' the current time.
            If dtOPDate <> Value Then
                dtOPDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OPNote() As String
        Get
            OPNote = Me.strOPNote
        End Get
        Set(ByVal Value As String)
            If strOPNote <> Value Then
                strOPNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '=========================================================================
    '	操作数据的基本形为
    '=========================================================================
    ' 从数据库中读出
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' An omitted key means reload the current ID. A new or cleared object has ID -1, so the
        ' second check returns False at once without clearing any field.
        If (lKey < 0) Then lKey = lTrkCarBillID
        If (lKey < 0) Then Return False

        ' On failure, ClearData resets everything, including the ID to -1 and the status to
        ' sysObjNew. A failed reload therefore leaves an empty new object rather than the previous
        ' values.
        If LoadDataFromDB(lKey) Then
            lTrkCarBillID = lKey
            ' After a successful load the status becomes sysObjNoChanged. A SaveToDB straight
            ' after loading therefore writes nothing until a property is changed.
            lObjStatus = SysObjStatusConstants.sysObjNoChanged
            Return True

        Else
            ' 清除数据
            ClearData()
            Return False
        End If
    End Function

    '从数据库复制，不同点：ID=-1, Status=0
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' The result keeps this record's field values but has no ID and status sysObjNew, so the
        ' next SaveToDB inserts them as a separate row. Example: from a loaded, unchanged object
        ' with ID 42, CopyFromDB() keeps the fields and sets the ID to -1. SaveToDB then takes a
        ' fresh ID from DB_GetInsertID.
        If (lKey < 0) Then lKey = lTrkCarBillID
        If (lKey < 0) Then Return False

        ' Shortcut taken only when the object already holds this key and is sysObjNoChanged, as
        ' after a successful SaveToDB. The fields are then taken to match the stored row, so no
        ' read is made. As in the other branch, lTrkCarBillID becomes -1 here, and SaveToDB
        ' replaces it with the new ID.
        If lKey = lTrkCarBillID And lObjStatus = SysObjStatusConstants.sysObjNoChanged Then
            lTrkCarBillID = -1
            lObjStatus = SysObjStatusConstants.sysObjNew
            Return True

        ElseIf LoadFromDB(lKey) Then
            lTrkCarBillID = -1
            lObjStatus = SysObjStatusConstants.sysObjNew
            Return True
        Else
            Return False
        End If
    End Function

    '保存到数据库中
    Public Function SaveToDB() As Boolean

        ' After a True return the status is always sysObjNoChanged, whether a row was inserted, a
        ' row was updated or nothing was written.
        Dim strSQL As String = String.Empty

        Try

            Select Case (lObjStatus)
                Case SysObjStatusConstants.sysObjNew

                    strSQL = GetInsertSQL()

                    ' 插入
                    lTrkCarBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTrkCarBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysObjNoChanged
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.sysObjChanged
                    ' 调用更新
                    strSQL = GetUpdateSQL()
                    ' The UPDATE rewrites every column from the current fields, not only the ones
                    ' edited, and finds the row by lTrkCarBillID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.sysObjNoChanged
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.sysObjNoChanged
                    Return True
                ' Any other status, such as sysObjNotDetected, is refused without touching the
                ' database.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch f As Exception
            ' An exception from building or running the SQL becomes a False return, with the
            ' exception text in strErrorMsg. The status is left as it was, so a retry repeats the
            ' same kind of statement.
            strErrorMsg = f.Message
            Return False
        End Try

    End Function


    ''' <summary>
    ''' An omitted key deletes the current record's row. With ID -1 and no key, it fails with a
    ''' message and makes no database call.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim sqlText As String = String.Empty

        If (lKey < 0) Then lKey = lTrkCarBillID
        If (lKey < 0) Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read first, so a key with no row fails before any DELETE runs. LoadDataFromDB
        ' overwrites the field values with that row, and the key and status then follow it, so the
        ' fields always belong to the key held.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        lTrkCarBillID = lKey
        lObjStatus = SysObjStatusConstants.sysObjNoChanged

        ' At this point lKey is known to be non-negative and to have a row, and it is an Integer,
        ' so it is appended as plain digits.
        sqlText = "Delete From TrkCarBill Where TrkCarBillID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(sqlText, False) Then
                ' After a successful delete, the object is cleared to the same state as a new one
                ' (ID -1, sysObjNew). A later SaveToDB therefore inserts the cleared defaults
                ' rather than restoring the deleted row.
                lObjStatus = SysObjStatusConstants.sysObjNew
                ' 清除数据
                ClearData()
                Return True
            Else
                ' On a failed DELETE, the object still holds the row just loaded, with its key and
                ' status sysObjNoChanged.
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch f As Exception
            strErrorMsg = f.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills every data field from the first row returned for lKey, but sets neither lTrkCarBillID
    ''' nor lObjStatus; LoadFromDB and Delete set those after a True return. Integers and decimals
    ''' go through SB_MyVal, strings through SB_MyTrim and dates through DB_MyDate.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim tblTemp As DataTable
        Try
            tblTemp = G_objService.DB_ExecSelectSQLTable("Select * From TrkCarBill Where TrkCarBillID= " & lKey, False)

            ' A Nothing table and an empty table both return False before any field is touched. In
            ' those cases the object keeps its previous values until the caller acts.
            If tblTemp Is Nothing Then
                Return False
            End If
            If tblTemp.Rows.Count = 0 Then
                Return False
            End If
            ' Fields are assigned one at a time. If reading a column throws, for example because
            ' DataRow.Item is given a name the result lacks, the fields before it already hold the
            ' new row's values when False is returned.
            lOrderBillID = G_objService.SB_MyVal(tblTemp.Rows(0).Item("OrderBillID"))
            strCarBillSiteNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillSiteNo"))
            lCarBillType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillType"))
            lCarBillStatus = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillStatus"))
            lCarBillInnerType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillInnerType"))
            lCarAirSeaType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarAirSeaType"))
            lCarBillOpType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillOpType"))
            strCarBillNote = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillNote"))
            lCarOverFlag = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarOverFlag"))
            ' Date columns go through DB_MyDate, so what an empty date column becomes is decided
            ' by that helper, not by this class.
            dtCarOverDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarOverDate"))
            strCarOverPersonNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarOverPersonNo"))
            strCarBillFlowNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillFlowNo"))
            strCarBillCode = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillCode"))
            strCarBillBarCode = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillBarCode"))
            strCarBillLinerNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBillLinerNo"))
            lCarBillLinerType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillLinerType"))

            strDepartmentNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DepartmentNo"))
            strOpNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("OpNo"))
            '承运商信息.
            strTruckCarrierNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("TruckCarrierNo"))
            strTruckContact = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("TruckContact"))
            strTruckTel = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("TruckTel"))
            strTruckEmail = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("TruckEmail"))
            strCarCode = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarCode"))
            strCarTypeNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarTypeNo"))
            strCarBodyCode = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarBodyCode"))
            strCarSealCode = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CarSealCode"))

            '仓库及司机信息.
            strLocLoadNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("LocLoadNo"))
            strLocDestNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("LocDestNo"))
            strDriverNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DriverNo"))
            strDriverMobile = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DriverMobile"))
            strSubDriverNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("SubDriverNo"))
            strEscortNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("EscortNo"))

            '计划与实际时间.
            dtCarPreOutStkDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarPreOutStkDate"))
            strGPSLocation = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("GPSLocation"))
            dtCarPreDepartDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarPreDepartDate"))
            dtCarActDepartDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarActDepartDate"))
            dtCarPreArrDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarPreArrDate"))
            dtCarActArrDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("CarActArrDate"))

            '里程与油耗信息.
            cTimeLimitCount = G_objService.SB_MyVal(tblTemp.Rows(0).Item("TimeLimitCount"))
            cDistanceStd = G_objService.SB_MyVal(tblTemp.Rows(0).Item("DistanceStd"))
            cDistanceReal = G_objService.SB_MyVal(tblTemp.Rows(0).Item("DistanceReal"))
            cMeterStart = G_objService.SB_MyVal(tblTemp.Rows(0).Item("MeterStart"))
            cMeterEnd = G_objService.SB_MyVal(tblTemp.Rows(0).Item("MeterEnd"))
            cOilStd = G_objService.SB_MyVal(tblTemp.Rows(0).Item("OilStd"))
            cOilReal = G_objService.SB_MyVal(tblTemp.Rows(0).Item("OilReal"))

            '汇总信息.
            cCarTotalQty = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarTotalQty"))
            cCarTotalWT = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarTotalWT"))
            cCarTotalVol = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarTotalVol"))
            cCarTotalPkg = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarTotalPkg"))

            '装车人及时间.
            strMakingPersonNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("MakingPersonNo"))
            dtMakingDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("MakingDate"))
            lStowageFlag = G_objService.SB_MyVal(tblTemp.Rows(0).Item("StowageFlag"))
            strStowagePersonNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("StowagePersonNo"))
            dtStowageDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("StowageDate"))

            cUseHourCount = G_objService.SB_MyVal(tblTemp.Rows(0).Item("UseHourCount"))
            lCarRoadType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarRoadType"))
            strCostFeeGrpNo = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("CostFeeGrpNo"))
            lCarType = G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarType"))
            '20140427,运单里补了两个字段
            strDriverName1 = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DriverName1"))
            strDriverName2 = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DriverName2"))

            '20140919
            strLoadAddress = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("LoadAddress"))
            strDestAddress = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("DestAddress"))
            dtOPDate = G_objService.DB_MyDate(tblTemp.Rows(0).Item("OPDate"))
            strOPNote = G_objService.SB_MyTrim(tblTemp.Rows(0).Item("OPNote"))

            Return True
        Catch f As Exception
            ' Load failures are written to Sys_WriteDebug under this method's name, not to
            ' strErrorMsg. Delete supplies its own message afterwards, while LoadFromDB returns
            ' False without one.
            G_objService.Sys_WriteDebug("TrkCarBill.LoadDataFromDB", f.Message)
            Return False
        End Try

    End Function

    ' 可以用于更新的SQL
    Public Function GetUpdateSQL() As String
        ' Builds one UPDATE statement covering every data column, in the same order as
        ' GetInsertSQL. Strings pass through SB_FormatSQLString and are wrapped in single quotes,
        ' dates are formatted and quoted, and numbers are appended in their string form.
        Dim sqlText As String = "Update TrkCarBill Set "
        sqlText += "OrderBillID =" & lOrderBillID & ","
        sqlText += "CarBillSiteNo ='" & G_objService.SB_FormatSQLString(strCarBillSiteNo) & "',"
        sqlText += "CarBillType =" & lCarBillType & ","
        sqlText += "CarBillStatus =" & lCarBillStatus & ","
        sqlText += "CarBillInnerType =" & lCarBillInnerType & ","
        sqlText += "CarAirSeaType =" & lCarAirSeaType & ","
        sqlText += "CarBillOpType =" & lCarBillOpType & ","
        sqlText += "CarBillNote ='" & G_objService.SB_FormatSQLString(strCarBillNote) & "',"
        sqlText += "CarOverFlag =" & lCarOverFlag & ","
        ' The yyyy-MM-dd HH:mm:ss format uses a 24-hour clock, so a time of 2:05:09 PM appears as
        ' 14:05:09 after the date part.
        sqlText += "CarOverDate ='" & Format(dtCarOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "CarOverPersonNo ='" & G_objService.SB_FormatSQLString(strCarOverPersonNo) & "',"
        sqlText += "CarBillFlowNo ='" & G_objService.SB_FormatSQLString(strCarBillFlowNo) & "',"
        sqlText += "CarBillCode ='" & G_objService.SB_FormatSQLString(strCarBillCode) & "',"
        sqlText += "CarBillBarCode ='" & G_objService.SB_FormatSQLString(strCarBillBarCode) & "',"
        sqlText += "CarBillLinerNo ='" & G_objService.SB_FormatSQLString(strCarBillLinerNo) & "',"
        sqlText += "CarBillLinerType =" & lCarBillLinerType & ","
        sqlText += "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sqlText += "OpNo ='" & G_objService.SB_FormatSQLString(strOpNo) & "',"

        '承运商信息.
        sqlText += "TruckCarrierNo ='" & G_objService.SB_FormatSQLString(strTruckCarrierNo) & "',"
        sqlText += "TruckContact ='" & G_objService.SB_FormatSQLString(strTruckContact) & "',"
        sqlText += "TruckTel ='" & G_objService.SB_FormatSQLString(strTruckTel) & "',"
        sqlText += "TruckEmail ='" & G_objService.SB_FormatSQLString(strTruckEmail) & "',"
        sqlText += "CarCode ='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        sqlText += "CarTypeNo ='" & G_objService.SB_FormatSQLString(strCarTypeNo) & "',"
        sqlText += "CarBodyCode ='" & G_objService.SB_FormatSQLString(strCarBodyCode) & "',"
        sqlText += "CarSealCode ='" & G_objService.SB_FormatSQLString(strCarSealCode) & "',"

        '仓库及司机信息.
        sqlText += "LocLoadNo ='" & G_objService.SB_FormatSQLString(strLocLoadNo) & "',"
        sqlText += "LocDestNo ='" & G_objService.SB_FormatSQLString(strLocDestNo) & "',"
        sqlText += "DriverNo ='" & G_objService.SB_FormatSQLString(strDriverNo) & "',"
        sqlText += "DriverMobile ='" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"
        sqlText += "SubDriverNo ='" & G_objService.SB_FormatSQLString(strSubDriverNo) & "',"
        sqlText += "EscortNo ='" & G_objService.SB_FormatSQLString(strEscortNo) & "',"

        '计划与实际时间.
        sqlText += "CarPreOutStkDate ='" & Format(dtCarPreOutStkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "GPSLocation ='" & G_objService.SB_FormatSQLString(strGPSLocation) & "',"
        sqlText += "CarPreDepartDate ='" & Format(dtCarPreDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "CarActDepartDate ='" & Format(dtCarActDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "CarPreArrDate ='" & Format(dtCarPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "CarActArrDate ='" & Format(dtCarActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '里程与油耗信息.
        sqlText += "TimeLimitCount =" & cTimeLimitCount & ","
        sqlText += "DistanceStd =" & cDistanceStd & ","
        sqlText += "DistanceReal =" & cDistanceReal & ","
        sqlText += "MeterStart =" & cMeterStart & ","
        sqlText += "MeterEnd =" & cMeterEnd & ","
        sqlText += "OilStd =" & cOilStd & ","
        sqlText += "OilReal =" & cOilReal & ","

        '汇总信息.
        sqlText += "CarTotalQty =" & cCarTotalQty & ","
        sqlText += "CarTotalWT =" & cCarTotalWT & ","
        sqlText += "CarTotalVol =" & cCarTotalVol & ","
        sqlText += "CarTotalPkg =" & cCarTotalPkg & ","

        '装车人及时间.
        sqlText += "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        sqlText += "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "StowageFlag =" & lStowageFlag & ","
        sqlText += "StowagePersonNo ='" & G_objService.SB_FormatSQLString(strStowagePersonNo) & "',"
        sqlText += "StowageDate ='" & Format(dtStowageDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '其他.
        sqlText += "UseHourCount =" & cUseHourCount & ","
        sqlText += "CarRoadType =" & lCarRoadType & ","
        sqlText += "CostFeeGrpNo ='" & G_objService.SB_FormatSQLString(strCostFeeGrpNo) & "',"
        sqlText += "CarType =" & lCarType & ","
        '20140427,运单里补了两个字段
        sqlText += "DriverName1 ='" & G_objService.SB_FormatSQLString(strDriverName1) & "',"
        sqlText += "DriverName2 ='" & G_objService.SB_FormatSQLString(strDriverName2) & "',"

        '20140919
        sqlText += "LoadAddress ='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        sqlText += "DestAddress ='" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        sqlText += "OPDate ='" & Format(dtOPDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The final assignment has no trailing comma because the WHERE clause follows. A column
        ' added after it must move the comma to keep the statement valid.
        sqlText += "OPNote ='" & G_objService.SB_FormatSQLString(strOPNote) & "'"
        ' The WHERE clause uses the current lTrkCarBillID, so on an object with ID -1 the
        ' statement names row -1.
        sqlText += " Where TrkCarBillID =" & lTrkCarBillID

        Return sqlText
    End Function

    ' 可以用于插入的SQL
    Public Function GetInsertSQL() As String

        ' Lists the column names first and the values second. The two lists must keep the same
        ' order and length, because values are matched to columns only by position. TrkCarBillID
        ' is not listed; SaveToDB takes the new ID from DB_GetInsertID.
        Dim sqlText As String = "Insert Into TrkCarBill ("
        sqlText += "OrderBillID,"
        sqlText += "CarBillSiteNo,"
        sqlText += "CarBillType,"
        sqlText += "CarBillStatus,"
        sqlText += "CarBillInnerType,"
        sqlText += "CarAirSeaType,"
        sqlText += "CarBillOpType,"
        sqlText += "CarBillNote,"
        sqlText += "CarOverFlag,"
        sqlText += "CarOverDate,"
        sqlText += "CarOverPersonNo,"
        sqlText += "CarBillFlowNo,"
        sqlText += "CarBillCode,"
        sqlText += "CarBillBarCode,"
        sqlText += "CarBillLinerNo,"
        sqlText += "CarBillLinerType,"
        sqlText += "DepartmentNo,"
        sqlText += "OpNo,"

        '承运商信息.
        sqlText += "TruckCarrierNo,"
        sqlText += "TruckContact,"
        sqlText += "TruckTel,"
        sqlText += "TruckEmail,"
        sqlText += "CarCode,"
        sqlText += "CarTypeNo,"
        sqlText += "CarBodyCode,"
        sqlText += "CarSealCode,"

        '仓库及司机信息.
        sqlText += "LocLoadNo,"
        sqlText += "LocDestNo,"
        sqlText += "DriverNo,"
        sqlText += "DriverMobile,"
        sqlText += "SubDriverNo,"
        sqlText += "EscortNo,"

        '计划与实际时间.
        sqlText += "CarPreOutStkDate,"
        sqlText += "GPSLocation,"
        sqlText += "CarPreDepartDate,"
        sqlText += "CarActDepartDate,"
        sqlText += "CarPreArrDate,"
        sqlText += "CarActArrDate,"

        '里程与油耗信息.
        sqlText += "TimeLimitCount,"
        sqlText += "DistanceStd,"
        sqlText += "DistanceReal,"
        sqlText += "MeterStart,"
        sqlText += "MeterEnd,"
        sqlText += "OilStd,"
        sqlText += "OilReal,"

        '汇总信息.
        sqlText += "CarTotalQty,"
        sqlText += "CarTotalWT,"
        sqlText += "CarTotalVol,"
        sqlText += "CarTotalPkg,"

        '装车人及时间.
        sqlText += "MakingPersonNo,"
        sqlText += "MakingDate,"
        sqlText += "StowageFlag,"
        sqlText += "StowagePersonNo,"
        sqlText += "StowageDate,"

        '其他.
        sqlText += "UseHourCount,"
        sqlText += "CarRoadType,"
        sqlText += "CostFeeGrpNo,"
        sqlText += "CarType,"
        '20140427,运单里补了两个字段
        sqlText += "DriverName1,"
        sqlText += "DriverName2,"

        '20140919
        sqlText += "LoadAddress,"
        sqlText += "DestAddress,"
        sqlText += "OPDate,"
        sqlText += "OPNote"
        ' The values start here, in the same order as the column names above. For example, the
        ' first value is lOrderBillID, matching OrderBillID.
        sqlText += ") Values("
        sqlText += lOrderBillID & ","
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillSiteNo) & "',"
        sqlText += lCarBillType & ","
        sqlText += lCarBillStatus & ","
        sqlText += lCarBillInnerType & ","
        sqlText += lCarAirSeaType & ","
        sqlText += lCarBillOpType & ","
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillNote) & "',"
        sqlText += lCarOverFlag & ","
        sqlText += "'" & Format(dtCarOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarOverPersonNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillFlowNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillCode) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillBarCode) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBillLinerNo) & "',"
        sqlText += lCarBillLinerType & ","
        sqlText += "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"

        '承运商信息.
        sqlText += "'" & G_objService.SB_FormatSQLString(strTruckCarrierNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strTruckContact) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strTruckTel) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strTruckEmail) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarTypeNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarBodyCode) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strCarSealCode) & "',"

        '仓库及司机信息.
        sqlText += "'" & G_objService.SB_FormatSQLString(strLocLoadNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strLocDestNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strDriverNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strDriverMobile) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strSubDriverNo) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strEscortNo) & "',"

        '计划与实际时间.
        sqlText += "'" & Format(dtCarPreOutStkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strGPSLocation) & "',"
        sqlText += "'" & Format(dtCarPreDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & Format(dtCarActDepartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & Format(dtCarPreArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & Format(dtCarActArrDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '里程与油耗信息.
        sqlText += cTimeLimitCount & ","
        sqlText += cDistanceStd & ","
        sqlText += cDistanceReal & ","
        sqlText += cMeterStart & ","
        sqlText += cMeterEnd & ","
        sqlText += cOilStd & ","
        sqlText += cOilReal & ","

        '汇总信息.
        sqlText += cCarTotalQty & ","
        sqlText += cCarTotalWT & ","
        sqlText += cCarTotalVol & ","
        sqlText += cCarTotalPkg & ","

        '装车人及时间.
        sqlText += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        sqlText += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += lStowageFlag & ","
        sqlText += "'" & G_objService.SB_FormatSQLString(strStowagePersonNo) & "',"
        sqlText += "'" & Format(dtStowageDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '其他.
        sqlText += cUseHourCount & ","
        sqlText += lCarRoadType & ","
        sqlText += "'" & G_objService.SB_FormatSQLString(strCostFeeGrpNo) & "',"
        sqlText += lCarType & ","
        '20140427,运单里补了两个字段
        sqlText += "'" & G_objService.SB_FormatSQLString(strDriverName1) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strDriverName2) & "',"

        '20140919
        sqlText += "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        sqlText += "'" & Format(dtOPDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sqlText += "'" & G_objService.SB_FormatSQLString(strOPNote) & "'"
        ' The closing parenthesis ends the value list. As in the column list, the last entry has
        ' no trailing comma.
        sqlText += ")"

        Return sqlText
    End Function

    '=========================================================================
    '	对象操作
    '=========================================================================
    ' 清除所有数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the status to sysObjNew and the ID to -1, then every data field to its default.
        ' It is called by the constructor, by LoadFromDB on a failed read and by Delete after a
        ' successful DELETE.
        lObjStatus = SysObjStatusConstants.sysObjNew
        lTrkCarBillID = -1
        lOrderBillID = -1                '委托单ID 标识ID
        strCarBillSiteNo = ""                '看板编号 
        lCarBillType = 0                '单据类型
        lCarBillStatus = 0                '单据状态
        lCarBillInnerType = 0                '内转类型
        lCarAirSeaType = 0                '空运自运类型
        lCarBillOpType = 0                '配载类型
        strCarBillNote = ""                '单据备注 
        lCarOverFlag = 0                '结算状态
        dtCarOverDate = CDate("1900-01-01")                '结算时间
        strCarOverPersonNo = ""                '结算人 
        strCarBillFlowNo = ""                '单据流水号 
        strCarBillCode = ""                '单据编号 
        strCarBillBarCode = ""                '单据条码 
        strCarBillLinerNo = ""                '班线编号 
        lCarBillLinerType = 0                '班线类型

        strDepartmentNo = ""
        strOpNo = ""

        '承运商信息.
        strTruckCarrierNo = ""                '承运商 
        strTruckContact = ""                '联系人 
        strTruckTel = ""                '联系电话
        strTruckEmail = ""                '邮箱
        strCarCode = ""                '车牌 
        strCarTypeNo = ""                '车类型 
        strCarBodyCode = ""                '车箱号 
        strCarSealCode = ""                '关封号 

        '仓库及司机信息.
        strLocLoadNo = ""                '装货库位 
        strLocDestNo = ""                '收货库位 
        strDriverNo = ""                '司机 
        strDriverMobile = ""                '司机手机 
        strSubDriverNo = ""                '副司机 
        strEscortNo = ""                '押运员 

        '计划与实际时间.
        dtCarPreOutStkDate = CDate("1900-01-01")                '计划出库时间 
        strGPSLocation = ""                'GPS位置 
        dtCarPreDepartDate = CDate("1900-01-01")                '计划离开时间 
        dtCarActDepartDate = CDate("1900-01-01")                '实际离开时间 
        dtCarPreArrDate = CDate("1900-01-01")                '预计到达时间 
        dtCarActArrDate = CDate("1900-01-01")                '实际到达时间 

        '里程与油耗信息.
        cTimeLimitCount = 0
        cDistanceStd = 0                '标准里程 
        cDistanceReal = 0                '实际里程 
        cMeterStart = 0                '起始里程 
        cMeterEnd = 0                '到达里程 
        cOilStd = 0                '标准油量 
        cOilReal = 0                '实耗油量 

        '汇总信息.
        cCarTotalQty = 0                '件数 
        cCarTotalWT = 0                '重量 
        cCarTotalVol = 0                '体积 
        cCarTotalPkg = 0                '总包装数 

        '装车人及时间.
        strMakingPersonNo = ""                '装车理货员 
        dtMakingDate = CDate("1900-01-01")                '装车开始时间 
        lStowageFlag = 0                '装车完成标志
        strStowagePersonNo = ""                '装车时点货员 
        dtStowageDate = CDate("1900-01-01")                '装车完成时间 

        '其他.
        cUseHourCount = 0                '实耗小时数
        lCarRoadType = 0                '线路类型 
        strCostFeeGrpNo = ""                '运价组号 
        lCarType = 0                '类型
        '20140427,运单里补了两个字段
        strDriverName1 = ""
        strDriverName2 = ""

        '20140919
        strLoadAddress = ""
        strDestAddress = ""
        dtOPDate = CDate("1900-01-01")
        strOPNote = ""
    End Sub

    ' 设置成初始状态
    Private Sub SetDefaultNew()
        ' Construction goes through ClearData, so a new object and a cleared one start in the same
        ' state.
        ClearData()
    End Sub
    ' 得到需要修改的对象状态，如果状态是1的话，应该修改为2（已经保存过的修改后状态为2）
    Private Sub ChangeObjStatus()
        ' Only sysObjNoChanged moves, to sysObjChanged. A new object stays sysObjNew so that
        ' SaveToDB still inserts it, and an object already changed stays changed. Example:
        ' LoadFromDB followed by two property edits goes NoChanged, Changed, Changed, and SaveToDB
        ' then sends one UPDATE.
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjNew
                ' 不用改变
            Case SysObjStatusConstants.sysObjNotDetected
                ' 这种状态不可能出现
            Case SysObjStatusConstants.sysObjNoChanged
                lObjStatus = SysObjStatusConstants.sysObjChanged
            Case SysObjStatusConstants.sysObjChanged
                ' 多次修改状态不改变
            Case Else
        End Select
    End Sub

End Class
