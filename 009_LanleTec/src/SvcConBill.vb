''' <summary>
''' Holds one row of the SvcConBill table in private fields, exposes each column as a property, and
''' moves the row to and from the database through G_objService. A status value drives saving: a
''' successful load or save sets ObjInsert, a real property change then moves it to ObjByKey through
''' ChangeObjStatus, and SaveToDB chooses INSERT, UPDATE or no action from that status. Within this
''' class only SetService assigns G_objService, so a connected service must be set before
''' LoadFromDB, CopyFromDB, SaveToDB or Delete run. ClearData resets everything to defaults, with -1
''' marking an absent ConBillID and absent linked IDs. GetInsertSQL, GetUpdateSQL, LoadDataFromDB
''' and ClearData each walk the same column set, so adding or renaming a column means changing all
''' four in step.
''' </summary>
Public Class SvcConBill
    Inherits CalvoBex.SysBaseCargo
    '-------------------------------------------------------------------------------
    '对象状态，取消、修改、保存都需要设置
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '错误提示
    Private strErrorMsg As String
    '-------------------------------------------------------------------------------
    '箱货单号
    Private lConBillID As Integer
    '委托编号
    Private lOrderBillID As Integer
    '工具箱类别编号
    Private strContainerTypeNo As String
    '工具箱号码
    Private strContainerCode As String
    '封志号
    Private strSealCode As String
    '装箱日期
    Private dtPackingDate As Date
    '拖车车牌号
    Private strTruckCode As String
    '件数
    Private lTotalQty As Integer
    '毛重公斤
    Private cTotalWt As Decimal
    '体积立方米
    Private cTotalVol As Decimal
    '货物重量
    Private cConWt As Decimal
    '备注
    Private strConBillNote As String
    '货物单号
    Private lHBillID As Integer
    '船名
    Private strVessleCode As String
    '报关公司
    Private strCustomCode As String
    '0= Empty,1=Full 空全箱标识
    Private lFullEmptyFlag As Integer
    '箱号
    Private strConObjNo As String
    '设备交接单号
    Private strEIRCode As String
    '是海运还是空运
    Private lConTruckType As Integer
    '主管提单编号
    Private lTruckBillID As Integer
    '工具箱装货地点
    Private strLoadingAddress As String
    '工具箱联系人
    Private strConLinkMan As String
    '工具箱电话
    Private strConTel As String
    '工具箱传真
    Private strConFax As String
    '航次编号
    Private lOrderVslvoyageID As Integer
    '航线编号
    Private lOrderPortID As Integer
    '设置华氏温度
    Private strTempratureF As String
    '设置摄氏温度
    Private strTempratureC As String
    '危险品类等级(国内)
    Private strDGClass As String
    'IMDG
    Private strDGIMDG As String
    '危险品UN号
    Private strDGUNNo As String
    '危险品闪电点
    Private strDGFlashPoint As String
    '工具箱备注（操作）
    Private strConOPNote As String
    '工具箱状态
    Private strConTrkStatus As String
    'IMO船名简写
    Private strIMOCode As String
    '标识短驳货物过磅后，自动设置货物的重量
    Private lConOverFlag As Integer
    '短驳过磅日期
    Private dtConOverDate As Date
    '短驳过磅人员
    Private strConOverPersonNo As String
    '毛利行号
    Private lOrderProfitID As Integer
    '工具箱单状态
    Private lConBillStatus As Integer
    '成本行号
    Private lConMConID As Integer
    '拖车回单行号
    Private lTrkCarBillID As Integer
    '货物前长
    Private cLenFront As Decimal
    '货物后长
    Private cLenBack As Decimal
    '货物左长
    Private cLenLeft As Decimal
    '货物右长
    Private cLenRight As Decimal
    '货物上长
    Private cLenOver As Decimal
    'EDI标识
    Private lEDIFlag As Integer
    'EDI日期
    Private dtEDIDate As Date
    'EDI处理人员
    Private strEDIPersonNo As String
    'SOC货物标识
    Private lSOCFlag As Integer
    '货物名称
    Private strCargoName As String
    '包装
    Private strPackage As String
    '货物净重
    Private cNetWT As Decimal
    '特殊要求
    Private strSPRemarks As String
    'HS编码
    Private strHSCODE As String
    '货物皮重
    Private cConSkinWeight As Decimal
    '-------------------------------------------------------------------------------

#Region "初始化部件"
    '初始化部件
    Public Sub New()

        '加载默认值
        Call SetDefaultNew()


    End Sub
    '设置公用底层服务对象
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only when DB_IsConnect reports a live connection; otherwise
        ' G_objService keeps whatever it held before, so the caller must check the Boolean before
        ' loading or saving.
        If objSvc.DB_IsConnect Then
            ' LoadDataFromDB, SaveToDB and Delete all call through G_objService, so this
            ' assignment has to happen before any of them is used.
            G_objService = objSvc
            Return True
        Else
            ' No error text is stored on this path, so ErrorMessage does not explain this False.
            Return False
        End If
    End Function

#End Region

#Region "属性"
    '对象状态，取消、修改、保存都需要设置
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' SaveToDB reads this value to choose between insert, update and no action, so callers
            ' can check it to see whether there are unsaved edits: ObjByKey after an edit to a
            ' loaded row, ObjNew for a row never saved.
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here bypasses ChangeObjStatus, so a caller can force any value.
            ' ObjByKey makes SaveToDB run an UPDATE with no property edit. ObjDelete makes
            ' SaveToDB refuse with its state error.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    '错误提示
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Holds the text of the latest failure from SaveToDB or Delete. Nothing in this class
            ' clears it on success, so it only means something right after one of those returns
            ' False; LoadFromDB and CopyFromDB never set it.
            Return strErrorMsg
        End Get
    End Property
    '-------------------------------------------------------------------------------
    '箱货单号
    Public Property ConBillID() As Integer
        Get
            Return lConBillID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key
            ' on a loaded object leaves it ObjInsert, and SaveToDB then returns True without
            ' writing. This is how a caller picks the row that LoadFromDB, CopyFromDB or Delete
            ' use when called with no argument; any value below 0 counts as no key.
            lConBillID = value
        End Set
    End Property
    '委托编号
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            ' Every data setter follows this pattern: the field and the status change only when
            ' the new value differs. Example: for a loaded row with OrderBillID 7, setting 7 keeps
            ' ObjInsert, while setting 8 moves it to ObjByKey.
            If lOrderBillID <> value Then
                lOrderBillID = value
                ' ChangeObjStatus promotes only ObjInsert. Edits to a new object still end in an
                ' INSERT, and edits after ObjDelete do not bring the object back into a savable
                ' state.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱类别编号
    Public Property ContainerTypeNo() As String
        Get
            Return strContainerTypeNo
        End Get
        Set(ByVal value As String)
            ' VB string inequality treats Nothing and an empty string as equal. Assigning Nothing
            ' over an empty field stores nothing and marks no edit, while replacing a non-empty
            ' value with Nothing does store Nothing.
            If strContainerTypeNo <> value Then
                strContainerTypeNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱号码
    Public Property ContainerCode() As String
        Get
            Return strContainerCode
        End Get
        Set(ByVal value As String)
            If strContainerCode <> value Then
                strContainerCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '封志号
    Public Property SealCode() As String
        Get
            Return strSealCode
        End Get
        Set(ByVal value As String)
            If strSealCode <> value Then
                strSealCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '装箱日期
    Public Property PackingDate() As Date
        Get
            Return dtPackingDate
        End Get
        Set(ByVal value As Date)
            ' Date comparison includes the time of day, so changing only the hour counts as an
            ' edit. Both date and time reach the database, because the SQL builders format this
            ' field as yyyy-MM-dd HH:mm:ss.
            If dtPackingDate <> value Then
                dtPackingDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '拖车车牌号
    Public Property TruckCode() As String
        Get
            Return strTruckCode
        End Get
        Set(ByVal value As String)
            If strTruckCode <> value Then
                strTruckCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '件数
    Public Property TotalQty() As Integer
        Get
            Return lTotalQty
        End Get
        Set(ByVal value As Integer)
            ' No range check is made: zero or negative counts are stored and later written exactly
            ' as given.
            If lTotalQty <> value Then
                lTotalQty = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '毛重公斤
    Public Property TotalWt() As Decimal
        Get
            Return cTotalWt
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality ignores trailing zeros, so replacing 12.5 with 12.50 is not an
            ' edit. Nothing in this class links this weight to ConWt, NetWT or ConSkinWeight; each
            ' is stored on its own.
            If cTotalWt <> value Then
                cTotalWt = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '体积立方米
    Public Property TotalVol() As Decimal
        Get
            Return cTotalVol
        End Get
        Set(ByVal value As Decimal)
            If cTotalVol <> value Then
                cTotalVol = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物重量
    Public Property ConWt() As Decimal
        Get
            Return cConWt
        End Get
        Set(ByVal value As Decimal)
            If cConWt <> value Then
                cConWt = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '备注
    Public Property ConBillNote() As String
        Get
            Return strConBillNote
        End Get
        Set(ByVal value As String)
            If strConBillNote <> value Then
                strConBillNote = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物单号
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '船名
    Public Property VessleCode() As String
        Get
            Return strVessleCode
        End Get
        Set(ByVal value As String)
            If strVessleCode <> value Then
                strVessleCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '报关公司
    Public Property CustomCode() As String
        Get
            Return strCustomCode
        End Get
        Set(ByVal value As String)
            If strCustomCode <> value Then
                strCustomCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '0= Empty,1=Full 空全箱标识
    Public Property FullEmptyFlag() As Integer
        Get
            Return lFullEmptyFlag
        End Get
        Set(ByVal value As Integer)
            ' Any integer is accepted. The 0 and 1 meanings are not enforced here or when the row
            ' is saved.
            If lFullEmptyFlag <> value Then
                lFullEmptyFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '箱号
    Public Property ConObjNo() As String
        Get
            Return strConObjNo
        End Get
        Set(ByVal value As String)
            If strConObjNo <> value Then
                strConObjNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '设备交接单号
    Public Property EIRCode() As String
        Get
            Return strEIRCode
        End Get
        Set(ByVal value As String)
            If strEIRCode <> value Then
                strEIRCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '是海运还是空运
    Public Property ConTruckType() As Integer
        Get
            Return lConTruckType
        End Get
        Set(ByVal value As Integer)
            ' Stored as a plain integer with no check against a set of codes; ClearData resets it
            ' to 0.
            If lConTruckType <> value Then
                lConTruckType = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '主管提单编号
    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal value As Integer)
            ' After ClearData, linked IDs such as this one are -1, while counts, flags and
            ' measurements are 0. If the caller never sets it, the -1 is written to the database
            ' unchanged.
            If lTruckBillID <> value Then
                lTruckBillID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱装货地点
    Public Property LoadingAddress() As String
        Get
            Return strLoadingAddress
        End Get
        Set(ByVal value As String)
            If strLoadingAddress <> value Then
                strLoadingAddress = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱联系人
    Public Property ConLinkMan() As String
        Get
            Return strConLinkMan
        End Get
        Set(ByVal value As String)
            If strConLinkMan <> value Then
                strConLinkMan = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱电话
    Public Property ConTel() As String
        Get
            Return strConTel
        End Get
        Set(ByVal value As String)
            If strConTel <> value Then
                strConTel = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱传真
    Public Property ConFax() As String
        Get
            Return strConFax
        End Get
        Set(ByVal value As String)
            If strConFax <> value Then
                strConFax = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '航次编号
    Public Property OrderVslvoyageID() As Integer
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal value As Integer)
            ' The voyage and route IDs are stored independently; setting one neither checks nor
            ' changes the other.
            If lOrderVslvoyageID <> value Then
                lOrderVslvoyageID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '航线编号
    Public Property OrderPortID() As Integer
        Get
            Return lOrderPortID
        End Get
        Set(ByVal value As Integer)
            If lOrderPortID <> value Then
                lOrderPortID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '设置华氏温度
    Public Property TempratureF() As String
        Get
            Return strTempratureF
        End Get
        Set(ByVal value As String)
            ' Fahrenheit and Celsius are held as two separate strings. Setting one does not
            ' convert or update the other, so the caller keeps them consistent.
            If strTempratureF <> value Then
                strTempratureF = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '设置摄氏温度
    Public Property TempratureC() As String
        Get
            Return strTempratureC
        End Get
        Set(ByVal value As String)
            If strTempratureC <> value Then
                strTempratureC = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '危险品类等级(国内)
    Public Property DGClass() As String
        Get
            Return strDGClass
        End Get
        Set(ByVal value As String)
            If strDGClass <> value Then
                strDGClass = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'IMDG
    Public Property DGIMDG() As String
        Get
            Return strDGIMDG
        End Get
        Set(ByVal value As String)
            If strDGIMDG <> value Then
                strDGIMDG = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '危险品UN号
    Public Property DGUNNo() As String
        Get
            Return strDGUNNo
        End Get
        Set(ByVal value As String)
            ' Dangerous-goods values are kept as free text with no format or length check before
            ' saving.
            If strDGUNNo <> value Then
                strDGUNNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '危险品闪电点
    Public Property DGFlashPoint() As String
        Get
            Return strDGFlashPoint
        End Get
        Set(ByVal value As String)
            If strDGFlashPoint <> value Then
                strDGFlashPoint = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱备注（操作）
    Public Property ConOPNote() As String
        Get
            Return strConOPNote
        End Get
        Set(ByVal value As String)
            If strConOPNote <> value Then
                strConOPNote = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱状态
    Public Property ConTrkStatus() As String
        Get
            Return strConTrkStatus
        End Get
        Set(ByVal value As String)
            ' This text status is separate from ConBillStatus and from the object status. Changing
            ' it only marks the row edited.
            If strConTrkStatus <> value Then
                strConTrkStatus = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'IMO船名简写
    Public Property IMOCode() As String
        Get
            Return strIMOCode
        End Get
        Set(ByVal value As String)
            If strIMOCode <> value Then
                strIMOCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '标识短驳货物过磅后，自动设置货物的重量
    Public Property ConOverFlag() As Integer
        Get
            Return lConOverFlag
        End Get
        Set(ByVal value As Integer)
            ' Setting this flag only stores it and marks the row edited. Nothing in this class
            ' changes ConWt, ConOverDate or ConOverPersonNo in response, so the caller sets those
            ' fields itself.
            If lConOverFlag <> value Then
                lConOverFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '短驳过磅日期
    Public Property ConOverDate() As Date
        Get
            Return dtConOverDate
        End Get
        Set(ByVal value As Date)
            If dtConOverDate <> value Then
                dtConOverDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '短驳过磅人员
    Public Property ConOverPersonNo() As String
        Get
            Return strConOverPersonNo
        End Get
        Set(ByVal value As String)
            If strConOverPersonNo <> value Then
                strConOverPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '毛利行号
    Public Property OrderProfitID() As Integer
        Get
            Return lOrderProfitID
        End Get
        Set(ByVal value As Integer)
            If lOrderProfitID <> value Then
                lOrderProfitID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '工具箱单状态
    Public Property ConBillStatus() As Integer
        Get
            Return lConBillStatus
        End Get
        Set(ByVal value As Integer)
            ' This integer is saved as a column value. Apart from the usual edit marking, it has
            ' no effect on lObjStatus or on which statement SaveToDB issues.
            If lConBillStatus <> value Then
                lConBillStatus = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '成本行号
    Public Property ConMConID() As Integer
        Get
            Return lConMConID
        End Get
        Set(ByVal value As Integer)
            If lConMConID <> value Then
                lConMConID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '拖车回单行号
    Public Property TrkCarBillID() As Integer
        Get
            Return lTrkCarBillID
        End Get
        Set(ByVal value As Integer)
            If lTrkCarBillID <> value Then
                lTrkCarBillID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物前长
    Public Property LenFront() As Decimal
        Get
            Return cLenFront
        End Get
        Set(ByVal value As Decimal)
            ' The five length fields are independent decimals with no sign or range check;
            ' ClearData resets each to 0.
            If cLenFront <> value Then
                cLenFront = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物后长
    Public Property LenBack() As Decimal
        Get
            Return cLenBack
        End Get
        Set(ByVal value As Decimal)
            If cLenBack <> value Then
                cLenBack = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物左长
    Public Property LenLeft() As Decimal
        Get
            Return cLenLeft
        End Get
        Set(ByVal value As Decimal)
            If cLenLeft <> value Then
                cLenLeft = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物右长
    Public Property LenRight() As Decimal
        Get
            Return cLenRight
        End Get
        Set(ByVal value As Decimal)
            If cLenRight <> value Then
                cLenRight = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物上长
    Public Property LenOver() As Decimal
        Get
            Return cLenOver
        End Get
        Set(ByVal value As Decimal)
            If cLenOver <> value Then
                cLenOver = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'EDI标识
    Public Property EDIFlag() As Integer
        Get
            Return lEDIFlag
        End Get
        Set(ByVal value As Integer)
            ' EDIFlag, EDIDate and EDIPersonNo are set separately; changing the flag does not
            ' stamp the date or the person.
            If lEDIFlag <> value Then
                lEDIFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'EDI日期
    Public Property EDIDate() As Date
        Get
            Return dtEDIDate
        End Get
        Set(ByVal value As Date)
            ' A date the caller never sets stays at 1900-01-01 from ClearData and is saved as
            ' '1900-01-01 00:00:00'. The SQL builders never write a null here.
            If dtEDIDate <> value Then
                dtEDIDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'EDI处理人员
    Public Property EDIPersonNo() As String
        Get
            Return strEDIPersonNo
        End Get
        Set(ByVal value As String)
            If strEDIPersonNo <> value Then
                strEDIPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'SOC货物标识
    Public Property SOCFlag() As Integer
        Get
            Return lSOCFlag
        End Get
        Set(ByVal value As Integer)
            If lSOCFlag <> value Then
                lSOCFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物名称
    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal value As String)
            If strCargoName <> value Then
                strCargoName = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '包装
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal value As String)
            If strPackage <> value Then
                strPackage = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物净重
    Public Property NetWT() As Decimal
        Get
            Return cNetWT
        End Get
        Set(ByVal value As Decimal)
            If cNetWT <> value Then
                cNetWT = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '特殊要求
    Public Property SPRemarks() As String
        Get
            Return strSPRemarks
        End Get
        Set(ByVal value As String)
            If strSPRemarks <> value Then
                strSPRemarks = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    'HS编码
    Public Property HSCODE() As String
        Get
            Return strHSCODE
        End Get
        Set(ByVal value As String)
            ' Held as text, so leading zeros in the code survive in the field; nothing here checks
            ' its format.
            If strHSCODE <> value Then
                strHSCODE = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    '货物皮重
    Public Property ConSkinWeight() As Decimal
        Get
            Return cConSkinWeight
        End Get
        Set(ByVal value As Decimal)
            If cConSkinWeight <> value Then
                cConSkinWeight = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property


#End Region

#Region "方法"

    '用键值加载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A missing or negative argument falls back to the current ConBillID. ClearData sets that
        ' to -1, so calling LoadFromDB() on a fresh object returns False at once, with no query
        ' and no clearing. A key of 0 passes both checks and is queried.
        If lKey < 0 Then lKey = lConBillID
        If lKey < 0 Then Return False
        '加载
        If LoadDataFromDB(lKey) Then
            ' LoadDataFromDB fills the fields but not the key or the status. This method sets
            ' both, so the object matches the row it just read.
            lConBillID = lKey
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjInsert
            ' ObjInsert marks an object in step with its row. A later edit moves it to ObjByKey, so
            ' SaveToDB issues an UPDATE only then.
            Return True
        Else
            ' Clearing matters here because LoadDataFromDB may have overwritten some fields before
            ' an exception. Afterwards the object is ObjNew with ConBillID -1, so a following
            ' SaveToDB would insert the defaults as a new row rather than touch the requested one.
            Call ClearData()
            Return False
        End If
    End Function

    '根据主键加载到另外一个单元
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lConBillID
        ' A negative key returns False before any load and leaves the current fields intact,
        ' unlike a failed load further down, which clears them.
        If lKey < 0 Then Return False

        '相同主键不再加载,直接返回
        If lKey = lConBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjInsert Then
            ' With -1 and ObjNew, the next SaveToDB inserts these values as a separate row and
            ' leaves the source row untouched. Example: after LoadFromDB(25), CopyFromDB() gives
            ' ConBillID -1, and saving inserts a new row and stores the key DB_GetInsertID
            ' returns.
            lConBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
            Return True
        End If

        '加载
        If LoadFromDB(lKey) Then
            '主键设置为新的
            lConBillID = -1
            '状态测为新的
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
            Return True
        Else
            ' LoadFromDB has already cleared every field on this path, so the object no longer
            ' holds what it had before the call.
            Return False
        End If

    End Function

    '保存数据到数据库
    Public Function SaveToDB() As Boolean
        Const cProcName As String = "SaveToDB"
        Dim strSQL As String = String.Empty
        Try
            ' The status decides the statement. ObjNew inserts and ObjByKey updates. ObjInsert
            ' means nothing has changed since the last successful load or save, so it returns True
            ' with no database call. Any other status, ObjDelete included, fails with a message.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                    ' The INSERT leaves out ConBillID; the value DB_GetInsertID returns is taken
                    ' as the row's key, and only a value above 0 counts as success.
                    strSQL = GetInsertSQL()
                    ' The result is stored before it is checked. On failure ConBillID holds the
                    ' non-positive value that came back, the status stays ObjNew, and a retry
                    ' sends the INSERT again.
                    lConBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lConBillID > 0 Then
                        ' With ObjInsert set, a second SaveToDB with no edits does nothing, and
                        ' the next property change turns the object into an update of the row just
                        ' created.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjInsert
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.ObjByKey
                    ' The UPDATE rewrites every column of the row with the current ConBillID, not
                    ' just the edited ones. Values changed in the database elsewhere since the
                    ' load are replaced by this object's copy.
                    strSQL = GetUpdateSQL()
                    ' Only a True result returns the status to ObjInsert. On False or an exception
                    ' the object stays ObjByKey, so its edits are kept and SaveToDB can be called
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjInsert
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.ObjInsert

                    Return True
                Case Else
                    '其他状态不正确!
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' An exception while building SQL or calling the service becomes a False return, with
            ' the exception text in ErrorMessage; the status is left as it was before the call.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    '删除当前数据在数据库的值
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Const cProcName As String = "Delele"
        Dim strSQL As String = String.Empty
        ' Same key fallback as LoadFromDB; a negative key fails with a message and nothing is
        ' deleted.
        If lKey < 0 Then lKey = lConBillID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        '读取旧的数据
        If Not Me.LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' From here the object points at the key being deleted. If the DELETE fails, the object
        ' keeps the freshly loaded values and this key, while its status stays whatever it was
        ' before the call.
        lConBillID = lKey

        '删除数据
        strSQL = "Delete From SvcConBill Where ConBillID= " & lKey
        Try
            ' On success ClearData empties the fields, sets ConBillID to -1 and sets the status to
            ' ObjNew. Saving the object afterwards would insert a fresh row of defaults rather
            ' than restore the deleted one.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch ex As Exception
            ' An exception from the service ends in False with its message; the fields still hold
            ' the row loaded above.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '通过输入的数据库KEY值加载具体值
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Const cProcName As String = "LoadDataFromDB"
        Dim strSQL As String
        Dim tbTable As DataTable
        Try
            ' Selects every column of the row whose ConBillID equals the key. Only Rows(0) is read
            ' below, so any further matching rows are ignored.
            strSQL = "Select * From SvcConBill Where ConBillID= " & lKey
            tbTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' A Nothing table and an empty table both mean the row was not found. No field has
            ' been touched yet at this point, so the object keeps its previous values.
            If tbTable Is Nothing Then
                Return (False)
            End If
            If tbTable.Rows.Count = 0 Then
                Return (False)
            End If
            '委托编号
            lOrderBillID = G_objService.SB_MyVal(tbTable.Rows(0)("OrderBillID"))
            '工具箱类别编号
            strContainerTypeNo = G_objService.SB_MyTrim(tbTable.Rows(0)("ContainerTypeNo"))
            '工具箱号码
            strContainerCode = G_objService.SB_MyTrim(tbTable.Rows(0)("ContainerCode"))
            '封志号
            strSealCode = G_objService.SB_MyTrim(tbTable.Rows(0)("SealCode"))
            '装箱日期
            dtPackingDate = G_objService.DB_MyDate(tbTable.Rows(0)("PackingDate"))
            '拖车车牌号
            strTruckCode = G_objService.SB_MyTrim(tbTable.Rows(0)("TruckCode"))
            '件数
            lTotalQty = G_objService.SB_MyVal(tbTable.Rows(0)("TotalQty"))
            '毛重公斤
            cTotalWt = G_objService.SB_MyVal(tbTable.Rows(0)("TotalWt"))
            '体积立方米
            cTotalVol = G_objService.SB_MyVal(tbTable.Rows(0)("TotalVol"))
            '货物重量
            cConWt = G_objService.SB_MyVal(tbTable.Rows(0)("ConWt"))
            '备注
            strConBillNote = G_objService.SB_MyTrim(tbTable.Rows(0)("ConBillNote"))
            '货物单号
            lHBillID = G_objService.SB_MyVal(tbTable.Rows(0)("HBillID"))
            '船名
            strVessleCode = G_objService.SB_MyTrim(tbTable.Rows(0)("VessleCode"))
            '报关公司
            strCustomCode = G_objService.SB_MyTrim(tbTable.Rows(0)("CustomCode"))
            '0= Empty,1=Full 空全箱标识
            lFullEmptyFlag = G_objService.SB_MyVal(tbTable.Rows(0)("FullEmptyFlag"))
            '箱号
            strConObjNo = G_objService.SB_MyTrim(tbTable.Rows(0)("ConObjNo"))
            '设备交接单号
            strEIRCode = G_objService.SB_MyTrim(tbTable.Rows(0)("EIRCode"))
            '是海运还是空运
            lConTruckType = G_objService.SB_MyVal(tbTable.Rows(0)("ConTruckType"))
            '主管提单编号
            lTruckBillID = G_objService.SB_MyVal(tbTable.Rows(0)("TruckBillID"))
            '工具箱装货地点
            strLoadingAddress = G_objService.SB_MyTrim(tbTable.Rows(0)("LoadingAddress"))
            '工具箱联系人
            strConLinkMan = G_objService.SB_MyTrim(tbTable.Rows(0)("ConLinkMan"))
            '工具箱电话
            strConTel = G_objService.SB_MyTrim(tbTable.Rows(0)("ConTel"))
            '工具箱传真
            strConFax = G_objService.SB_MyTrim(tbTable.Rows(0)("ConFax"))
            '航次编号
            lOrderVslvoyageID = G_objService.SB_MyVal(tbTable.Rows(0)("OrderVslvoyageID"))
            '航线编号
            lOrderPortID = G_objService.SB_MyVal(tbTable.Rows(0)("OrderPortID"))
            '设置华氏温度
            strTempratureF = G_objService.SB_MyTrim(tbTable.Rows(0)("TempratureF"))
            '设置摄氏温度
            strTempratureC = G_objService.SB_MyTrim(tbTable.Rows(0)("TempratureC"))
            '危险品类等级(国内)
            strDGClass = G_objService.SB_MyTrim(tbTable.Rows(0)("DGClass"))
            'IMDG
            strDGIMDG = G_objService.SB_MyTrim(tbTable.Rows(0)("DGIMDG"))
            '危险品UN号
            strDGUNNo = G_objService.SB_MyTrim(tbTable.Rows(0)("DGUNNo"))
            '危险品闪电点
            strDGFlashPoint = G_objService.SB_MyTrim(tbTable.Rows(0)("DGFlashPoint"))
            '工具箱备注（操作）
            strConOPNote = G_objService.SB_MyTrim(tbTable.Rows(0)("ConOPNote"))
            '工具箱状态
            strConTrkStatus = G_objService.SB_MyTrim(tbTable.Rows(0)("ConTrkStatus"))
            'IMO船名简写
            strIMOCode = G_objService.SB_MyTrim(tbTable.Rows(0)("IMOCode"))
            '标识短驳货物过磅后，自动设置货物的重量
            lConOverFlag = G_objService.SB_MyVal(tbTable.Rows(0)("ConOverFlag"))
            '短驳过磅日期
            dtConOverDate = G_objService.DB_MyDate(tbTable.Rows(0)("ConOverDate"))
            '短驳过磅人员
            strConOverPersonNo = G_objService.SB_MyTrim(tbTable.Rows(0)("ConOverPersonNo"))
            '毛利行号
            lOrderProfitID = G_objService.SB_MyVal(tbTable.Rows(0)("OrderProfitID"))
            '工具箱单状态
            lConBillStatus = G_objService.SB_MyVal(tbTable.Rows(0)("ConBillStatus"))
            '成本行号
            lConMConID = G_objService.SB_MyVal(tbTable.Rows(0)("ConMConID"))
            '拖车回单行号
            lTrkCarBillID = G_objService.SB_MyVal(tbTable.Rows(0)("TrkCarBillID"))
            '货物前长
            cLenFront = G_objService.SB_MyVal(tbTable.Rows(0)("LenFront"))
            '货物后长
            cLenBack = G_objService.SB_MyVal(tbTable.Rows(0)("LenBack"))
            '货物左长
            cLenLeft = G_objService.SB_MyVal(tbTable.Rows(0)("LenLeft"))
            '货物右长
            cLenRight = G_objService.SB_MyVal(tbTable.Rows(0)("LenRight"))
            '货物上长
            cLenOver = G_objService.SB_MyVal(tbTable.Rows(0)("LenOver"))
            'EDI标识
            lEDIFlag = G_objService.SB_MyVal(tbTable.Rows(0)("EDIFlag"))
            'EDI日期
            dtEDIDate = G_objService.DB_MyDate(tbTable.Rows(0)("EDIDate"))
            'EDI处理人员
            strEDIPersonNo = G_objService.SB_MyTrim(tbTable.Rows(0)("EDIPersonNo"))
            'SOC货物标识
            lSOCFlag = G_objService.SB_MyVal(tbTable.Rows(0)("SOCFlag"))
            '货物名称
            strCargoName = G_objService.SB_MyTrim(tbTable.Rows(0)("CargoName"))
            '包装
            strPackage = G_objService.SB_MyTrim(tbTable.Rows(0)("Package"))
            '货物净重
            cNetWT = G_objService.SB_MyVal(tbTable.Rows(0)("NetWT"))
            '特殊要求
            strSPRemarks = G_objService.SB_MyTrim(tbTable.Rows(0)("SPRemarks"))
            'HS编码
            strHSCODE = G_objService.SB_MyTrim(tbTable.Rows(0)("HSCODE"))
            '货物皮重
            cConSkinWeight = G_objService.SB_MyVal(tbTable.Rows(0)("ConSkinWeight"))

            ' Only the fields are filled here; ConBillID and the status are left to the caller.
            ' LoadFromDB sets both, while Delete sets only the key.
            Return (True)
        Catch ex As Exception
            ' Failures, such as a column name the DataRow indexer cannot find, go to
            ' Sys_WriteDebug, not ErrorMessage. Fields assigned before the failing column already
            ' hold the new row's values, which is why LoadFromDB clears the object after a False.
            Call G_objService.Sys_WriteDebug("SvcConBill." & cProcName, ex.Message)
            Return (False)
        End Try
    End Function


    '得到要更新的内容
    Public Function GetUpdateSQL() As String
        ' Builds one UPDATE that sets every data column from the current fields. Strings are
        ' quoted around SB_FormatSQLString, dates are formatted as yyyy-MM-dd HH:mm:ss, and
        ' numbers are appended as they are. In this class only SaveToDB uses it, but it is public
        ' and reads the fields without checking the status.
        Dim strSQL As String
        '更新
        strSQL = "Update SvcConBill Set "
        '委托编号
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        '工具箱类别编号
        strSQL = strSQL & "ContainerTypeNo ='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        '工具箱号码
        strSQL = strSQL & "ContainerCode ='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        '封志号
        strSQL = strSQL & "SealCode ='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        '装箱日期
        strSQL = strSQL & "PackingDate ='" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '拖车车牌号
        strSQL = strSQL & "TruckCode ='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        '件数
        strSQL = strSQL & "TotalQty =" & lTotalQty & ","
        '毛重公斤
        strSQL = strSQL & "TotalWt =" & cTotalWt & ","
        '体积立方米
        strSQL = strSQL & "TotalVol =" & cTotalVol & ","
        '货物重量
        strSQL = strSQL & "ConWt =" & cConWt & ","
        '备注
        strSQL = strSQL & "ConBillNote ='" & G_objService.SB_FormatSQLString(strConBillNote) & "',"
        '货物单号
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        '船名
        strSQL = strSQL & "VessleCode ='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        '报关公司
        strSQL = strSQL & "CustomCode ='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        '0= Empty,1=Full 空全箱标识
        strSQL = strSQL & "FullEmptyFlag =" & lFullEmptyFlag & ","
        '箱号
        strSQL = strSQL & "ConObjNo ='" & G_objService.SB_FormatSQLString(strConObjNo) & "',"
        '设备交接单号
        strSQL = strSQL & "EIRCode ='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        '是海运还是空运
        strSQL = strSQL & "ConTruckType =" & lConTruckType & ","
        '主管提单编号
        strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
        '工具箱装货地点
        strSQL = strSQL & "LoadingAddress ='" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        '工具箱联系人
        strSQL = strSQL & "ConLinkMan ='" & G_objService.SB_FormatSQLString(strConLinkMan) & "',"
        '工具箱电话
        strSQL = strSQL & "ConTel ='" & G_objService.SB_FormatSQLString(strConTel) & "',"
        '工具箱传真
        strSQL = strSQL & "ConFax ='" & G_objService.SB_FormatSQLString(strConFax) & "',"
        '航次编号
        strSQL = strSQL & "OrderVslvoyageID =" & lOrderVslvoyageID & ","
        '航线编号
        strSQL = strSQL & "OrderPortID =" & lOrderPortID & ","
        '设置华氏温度
        strSQL = strSQL & "TempratureF ='" & G_objService.SB_FormatSQLString(strTempratureF) & "',"
        '设置摄氏温度
        strSQL = strSQL & "TempratureC ='" & G_objService.SB_FormatSQLString(strTempratureC) & "',"
        '危险品类等级(国内)
        strSQL = strSQL & "DGClass ='" & G_objService.SB_FormatSQLString(strDGClass) & "',"
        'IMDG
        strSQL = strSQL & "DGIMDG ='" & G_objService.SB_FormatSQLString(strDGIMDG) & "',"
        '危险品UN号
        strSQL = strSQL & "DGUNNo ='" & G_objService.SB_FormatSQLString(strDGUNNo) & "',"
        '危险品闪电点
        strSQL = strSQL & "DGFlashPoint ='" & G_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        '工具箱备注（操作）
        strSQL = strSQL & "ConOPNote ='" & G_objService.SB_FormatSQLString(strConOPNote) & "',"
        '工具箱状态
        strSQL = strSQL & "ConTrkStatus ='" & G_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        'IMO船名简写
        strSQL = strSQL & "IMOCode ='" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        '标识短驳货物过磅后，自动设置货物的重量
        strSQL = strSQL & "ConOverFlag =" & lConOverFlag & ","
        '短驳过磅日期
        strSQL = strSQL & "ConOverDate ='" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '短驳过磅人员
        strSQL = strSQL & "ConOverPersonNo ='" & G_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        '毛利行号
        strSQL = strSQL & "OrderProfitID =" & lOrderProfitID & ","
        '工具箱单状态
        strSQL = strSQL & "ConBillStatus =" & lConBillStatus & ","
        '成本行号
        strSQL = strSQL & "ConMConID =" & lConMConID & ","
        '拖车回单行号
        strSQL = strSQL & "TrkCarBillID =" & lTrkCarBillID & ","
        '货物前长
        strSQL = strSQL & "LenFront =" & cLenFront & ","
        '货物后长
        strSQL = strSQL & "LenBack =" & cLenBack & ","
        '货物左长
        strSQL = strSQL & "LenLeft =" & cLenLeft & ","
        '货物右长
        strSQL = strSQL & "LenRight =" & cLenRight & ","
        '货物上长
        strSQL = strSQL & "LenOver =" & cLenOver & ","
        'EDI标识
        strSQL = strSQL & "EDIFlag =" & lEDIFlag & ","
        'EDI日期
        strSQL = strSQL & "EDIDate ='" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        'EDI处理人员
        strSQL = strSQL & "EDIPersonNo ='" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        'SOC货物标识
        strSQL = strSQL & "SOCFlag =" & lSOCFlag & ","
        '货物名称
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        '包装
        strSQL = strSQL & "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        '货物净重
        strSQL = strSQL & "NetWT =" & cNetWT & ","
        '特殊要求
        strSQL = strSQL & "SPRemarks ='" & G_objService.SB_FormatSQLString(strSPRemarks) & "',"
        'HS编码
        strSQL = strSQL & "HSCODE ='" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        '货物皮重
        strSQL = strSQL & "ConSkinWeight =" & cConSkinWeight & ""
        ' The WHERE clause uses the in-memory ConBillID. The last SET item before it has no
        ' trailing comma, so a column added at the end needs a comma on the item before it.
        ' Example: for ConBillID 25 and a tare weight of 0, the statement ends 'ConSkinWeight =0
        ' Where ConBillID =25'.
        strSQL = strSQL & " Where ConBillID =" & lConBillID

        Return strSQL
    End Function

    '得到要插入的数据
    Public Function GetInsertSQL() As String
        ' Builds an INSERT that names 56 columns, then a Values list in exactly the same order.
        ' ConBillID is left out because SaveToDB takes the new key from DB_GetInsertID.
        Dim strSQL As String
        strSQL = "Insert Into SvcConBill ("
        ' Each column here pairs with the value at the same position after Values(. Adding or
        ' moving a column in one list without the other shifts every later value into the wrong
        ' column.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "SealCode,"
        ' PackingDate pairs with a quoted, formatted date; a date left at its ClearData default
        ' goes in as '1900-01-01 00:00:00'.
        strSQL = strSQL & "PackingDate,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "TotalQty,"
        strSQL = strSQL & "TotalWt,"
        strSQL = strSQL & "TotalVol,"
        strSQL = strSQL & "ConWt,"
        strSQL = strSQL & "ConBillNote,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "CustomCode,"
        strSQL = strSQL & "FullEmptyFlag,"
        strSQL = strSQL & "ConObjNo,"
        strSQL = strSQL & "EIRCode,"
        strSQL = strSQL & "ConTruckType,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "LoadingAddress,"
        strSQL = strSQL & "ConLinkMan,"
        strSQL = strSQL & "ConTel,"
        strSQL = strSQL & "ConFax,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TempratureF,"
        strSQL = strSQL & "TempratureC,"
        strSQL = strSQL & "DGClass,"
        strSQL = strSQL & "DGIMDG,"
        strSQL = strSQL & "DGUNNo,"
        strSQL = strSQL & "DGFlashPoint,"
        strSQL = strSQL & "ConOPNote,"
        strSQL = strSQL & "ConTrkStatus,"
        strSQL = strSQL & "IMOCode,"
        strSQL = strSQL & "ConOverFlag,"
        strSQL = strSQL & "ConOverDate,"
        strSQL = strSQL & "ConOverPersonNo,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "ConBillStatus,"
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "LenFront,"
        strSQL = strSQL & "LenBack,"
        strSQL = strSQL & "LenLeft,"
        strSQL = strSQL & "LenRight,"
        strSQL = strSQL & "LenOver,"
        strSQL = strSQL & "EDIFlag,"
        strSQL = strSQL & "EDIDate,"
        strSQL = strSQL & "EDIPersonNo,"
        strSQL = strSQL & "SOCFlag,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "NetWT,"
        strSQL = strSQL & "SPRemarks,"
        strSQL = strSQL & "HSCODE,"
        ' This last column has no trailing comma, and neither does the last value further down.
        strSQL = strSQL & "ConSkinWeight"
        strSQL = strSQL & ") Values("
        ' Numeric fields are appended without quotes. For a cleared object OrderBillID is -1, so
        ' the list starts 'Values(-1,', and linked IDs such as HBillID and TruckBillID likewise go
        ' in as -1.
        strSQL = strSQL & lOrderBillID & ","
        ' Text values are wrapped in single quotes around the result of SB_FormatSQLString; any
        ' handling of the text itself is left to that method.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & "'" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & lTotalQty & ","
        strSQL = strSQL & cTotalWt & ","
        strSQL = strSQL & cTotalVol & ","
        strSQL = strSQL & cConWt & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConBillNote) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & lFullEmptyFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConObjNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & lConTruckType & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConLinkMan) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConFax) & "',"
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTempratureF) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTempratureC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGClass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGIMDG) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGUNNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConOPNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & lConOverFlag & ","
        strSQL = strSQL & "'" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lConBillStatus & ","
        strSQL = strSQL & lConMConID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & cLenFront & ","
        strSQL = strSQL & cLenBack & ","
        strSQL = strSQL & cLenLeft & ","
        strSQL = strSQL & cLenRight & ","
        strSQL = strSQL & cLenOver & ","
        strSQL = strSQL & lEDIFlag & ","
        strSQL = strSQL & "'" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        strSQL = strSQL & lSOCFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & cNetWT & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSPRemarks) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        strSQL = strSQL & cConSkinWeight & ""
        strSQL = strSQL & ")"
        ' The statement is only returned here; SaveToDB runs it and records the returned key.
        Return strSQL
    End Function
    '对数据进行清空
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to ObjNew with ConBillID -1: linked IDs become -1; counts, flags,
        ' weights and lengths become 0; texts become empty; dates become 1900-01-01 through an
        ' implicit string-to-Date conversion. Fields are set directly rather than through the
        ' properties, so no setter logic runs. ErrorMessage is not cleared.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
        '箱货单号
        lConBillID = -1
        '委托编号
        lOrderBillID = -1
        '工具箱类别编号
        strContainerTypeNo = ""
        '工具箱号码
        strContainerCode = ""
        '封志号
        strSealCode = ""
        '装箱日期
        dtPackingDate = "1900-01-01"
        '拖车车牌号
        strTruckCode = ""
        '件数
        lTotalQty = 0
        '毛重公斤
        cTotalWt = 0.0#
        '体积立方米
        cTotalVol = 0.0#
        '货物重量
        cConWt = 0.0#
        '备注
        strConBillNote = ""
        '货物单号
        lHBillID = -1
        '船名
        strVessleCode = ""
        '报关公司
        strCustomCode = ""
        '0= Empty,1=Full 空全箱标识
        lFullEmptyFlag = 0
        '箱号
        strConObjNo = ""
        '设备交接单号
        strEIRCode = ""
        '是海运还是空运
        lConTruckType = 0
        '主管提单编号
        lTruckBillID = -1
        '工具箱装货地点
        strLoadingAddress = ""
        '工具箱联系人
        strConLinkMan = ""
        '工具箱电话
        strConTel = ""
        '工具箱传真
        strConFax = ""
        '航次编号
        lOrderVslvoyageID = -1
        '航线编号
        lOrderPortID = -1
        '设置华氏温度
        strTempratureF = ""
        '设置摄氏温度
        strTempratureC = ""
        '危险品类等级(国内)
        strDGClass = ""
        'IMDG
        strDGIMDG = ""
        '危险品UN号
        strDGUNNo = ""
        '危险品闪电点
        strDGFlashPoint = ""
        '工具箱备注（操作）
        strConOPNote = ""
        '工具箱状态
        strConTrkStatus = ""
        'IMO船名简写
        strIMOCode = ""
        '标识短驳货物过磅后，自动设置货物的重量
        lConOverFlag = 0
        '短驳过磅日期
        dtConOverDate = "1900-01-01"
        '短驳过磅人员
        strConOverPersonNo = ""
        '毛利行号
        lOrderProfitID = -1
        '工具箱单状态
        lConBillStatus = 0
        '成本行号
        lConMConID = -1
        '拖车回单行号
        lTrkCarBillID = -1
        '货物前长
        cLenFront = 0.0#
        '货物后长
        cLenBack = 0.0#
        '货物左长
        cLenLeft = 0.0#
        '货物右长
        cLenRight = 0.0#
        '货物上长
        cLenOver = 0.0#
        'EDI标识
        lEDIFlag = 0
        'EDI日期
        dtEDIDate = "1900-01-01"
        'EDI处理人员
        strEDIPersonNo = ""
        'SOC货物标识
        lSOCFlag = 0
        '货物名称
        strCargoName = ""
        '包装
        strPackage = ""
        '货物净重
        cNetWT = 0.0#
        '特殊要求
        strSPRemarks = ""
        'HS编码
        strHSCODE = ""
        '货物皮重
        cConSkinWeight = 0.0#

    End Sub
    '设置默认数据
    Private Sub SetDefaultNew()
        ' The constructor reaches ClearData through here, so a new object starts as ObjNew with
        ' ConBillID -1 and all defaults, the same state as after a failed load or a delete.
        Call Me.ClearData()
    End Sub

    '修改数据后的事件,内容为:状态是否为By键
    Private Sub ChangeObjStatus()
        ' Every data setter calls this after a real change. Only ObjInsert, which means the object
        ' matches a stored row, is promoted to ObjByKey, so the next SaveToDB updates that row.
        Select Case lObjStatus
            ' A new object stays ObjNew because its first save inserts every field anyway, later
            ' edits included.
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                'do nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjByKey
                'do nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjInsert
                ' Example: after LoadFromDB(25) the status is ObjInsert. Setting TotalQty from 10
                ' to 12 reaches this line and gives ObjByKey; SaveToDB then updates row 25 and
                ' sets ObjInsert again.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjByKey
            ' An object marked ObjDelete stays that way through edits, so SaveToDB keeps refusing
            ' it; statuses not listed here are also left unchanged.
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjDelete
                'Do nothing
        End Select
    End Sub

#End Region

End Class
