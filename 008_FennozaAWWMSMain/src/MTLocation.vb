' Represents one storage-location row of the MTLocation table as an editable object, and also
' carries warehouse routines that act on locations by number. Database access here goes through
' the service in G_objService, so SetService must succeed before LoadFromDB, SaveToDB, Delete or
' any Make... routine runs. Property setters move the object from Saved to Unsaved on a real
' change, and SaveToDB uses that status to choose INSERT for EmptyNew, UPDATE for Unsaved, or
' nothing for Saved; LoadFromDB and ClearData set the status back. The occupy, release, check and
' create routines change rows directly with SQL, often batched with SysAccLog insert statements
' into one DB_ExecUpdateSQL call, and they change no field of this instance except the error text.
Option Strict Off
Option Explicit On

imports Fennoza.CalvoBex.SysConst
Imports ADODB
Imports Fennoza.AWSysPrevlige

''' <summary>
''' 库位
''' </summary>
Public Class MTLocation
    Inherits CalvoBex.SysBaseCargo

#Region "对象属性定义"
    ''' <summary>
    ''' Lifecycle state that SaveToDB reads. ClearData and Delete set it to EmptyNew, a successful
    ''' load or save sets it to Saved, and ChangeObjStatus or CopyFromDB set it to Unsaved.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Error text for the caller. Some failure paths replace it, and the L0/L1 handlers append
    ''' ErrorToString to it. ClearData does not reset it, so it can keep text from earlier failed
    ''' calls on the same instance.
    ''' </summary>
    Private strErrorMsg As String

    Private strLocationNo As String '库位编号
    Private strLocationNameC As String '中文名称
    Private strLocationNameE As String '英文名称
    Private strRemberCode As String '记忆码
    Private lValidFlag As Integer '有效标志
    Private lDeleteFlag As Integer '删除标志
    Private strNote As String '说明
    Private lSubLevel As Integer '子目录级数
    Private strFatherNo As String '上级分类编号
    Private lLocationType As Integer '库位类型
    Private strWareHouseNo As String '所属仓库
    Private strStandarCode As String '标准化编码
    Private strLCRegion As String '库区
    Private strLCLocation As String '库位
    Private strLCFloor As String '层
    ''' <summary>
    ''' ClearData sets this to -1. The occupy routines write the PalletID column directly in SQL, so
    ''' an instance loaded earlier keeps its old value until it is reloaded.
    ''' </summary>
    Private lPalletID As Integer '当前放置的托盘ID
    ''' <summary>
    ''' The occupy routines fill this in the database by copying the old PalletID into PrePalletID
    ''' before they write the new pallet.
    ''' </summary>
    Private lPrePalletID As Integer '库位占用的前一个托盘ID
    Private lLocationClass As Integer '暂时没有用
    Private lMixCargoFlag As Integer '是否允许混放不同商品
    Private strFixCargoNo As String 
    Private lFixPackageID As Integer '暂时没有用
    Private dLCVolumn As Double '库位容量
    Private dLCWeight As Double '库位承重
    Private strLineOut As String   '专用生产线
    Private strLineCheck As String '质检区域
    ''' <summary>
    ''' SQL elsewhere in this class drives this value: occupying writes 1, releasing writes 0, and
    ''' MakeLocationCheck forces it to 0 or 1 from the stock found on the location.
    ''' </summary>
    Private lLCStatus As Integer '库位状态
    Private strBarCode As String '条码
    Private strSectionNo As String '仓位
    Private strDepartmentNo As String '库区类型
    Private dtMakingDate As Date '操作时间
    Private strMakingPersonNo As String '操作人员编号
    Private strClassNo As String '班组编号
    Private strRalateLocationNo As String
    ''' <summary>
    ''' The three size fields are Decimal, while capacity, weight and device coordinates are Double.
    ''' Both builders concatenate all of them into the SQL text.
    ''' </summary>
    Private cLocationLength As Decimal '长度
    Private cLocationWidth As Decimal '宽度
    Private cLocationHeight As Decimal '高度
    Private dLCTop As Double        '设备坐标
    Private dLCLeft As Double       '设备坐标
    Private dLCLen As Double        '设备坐标
    Private dLCWid As Double        '设备坐标
    Private dtLCLockDate As Date   '锁定日期
    Private strCargoNoY As String  '锁定货物
    Private strCargoNoN As String  '限制货物
    Private lLCInnerType As Integer '库位内类别
    ''' <summary>
    ''' ClearData sets this to 1, the same default as lMixCargoFlag and lMixPalletFlag.
    ''' </summary>
    Private lMixOrderFlag As Integer
    Private strCustomerNo As String '客户编号
    Private lMixPalletFlag As Integer
    Private strLCColumn As String '库位列
    Private lLCTemType As Integer '温度管理类型
    Private lCargoType As Integer '特殊货物类型
    Private lLCOwnType As Integer '库位所属性质
    
#End Region

    ''' <summary>
    ''' The constructor starts the object as an EmptyNew record with ClearData's defaults, so a
    ''' SaveToDB with no prior load inserts a new row.
    ''' </summary>
    Public Sub New()
        '缺省设置库位对象
        SetDefaultNew()
        
    End Sub

    ''' <summary>
    '''设置对象服务
    ''' </summary>
    ''' <param name="objSvc"></param>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A service without a live connection is refused and the previous G_objService is kept.
        ' Every database method below relies on this having succeeded at least once.
        If objSvc.DB_IsConnect = False Then Return False
        G_objService = objSvc
        Return True
    End Function

#Region "对象属性"
    ''' <summary>
    ''' Lets callers force the lifecycle state, for example to Unsaved so that SaveToDB issues an
    ''' UPDATE. Unlike the data setters, it writes the status directly without going through
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '<doc>获取最后一次的错误信息</doc>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '<doc>库位编号</doc>
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            ' The key setter does not call ChangeObjStatus, so changing only the number leaves a
            ' Saved object Saved. On an Unsaved object, the next UPDATE targets the new number,
            ' because GetUpdateSQL puts strLocationNo in its WHERE clause.
            strLocationNo = Value
        End Set
    End Property

    '<doc>中文名称</doc>
    Public Property LocationNameC() As String
        Get
            LocationNameC = strLocationNameC
        End Get
        Set(ByVal Value As String)
            ' Each data setter follows this pattern: it stores the value and calls ChangeObjStatus
            ' only when the value differs. Assigning the value already held therefore keeps a
            ' Saved object Saved and SaveToDB does nothing.
            If strLocationNameC <> Value Then
                strLocationNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>英文名称</doc>
    Public Property LocationNameE() As String
        Get
            LocationNameE = strLocationNameE
        End Get
        Set(ByVal Value As String)
            If strLocationNameE <> Value Then
                strLocationNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>记忆码</doc>
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>有效标志</doc>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            ' LoadFromDBByBarCode only finds rows whose ValidFlag is 1, which is the value
            ' ClearData sets for a new object.
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>删除标志</doc>
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>说明</doc>
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>子目录级数</doc>
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>上级分类编号</doc>
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            ' MakeLocationCreate fills this with the region code passed to it, so generated
            ' locations point at their region.
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>库位类型</doc>
    Public Property LocationType() As Integer
        Get
            LocationType = lLocationType
        End Get
        Set(ByVal Value As Integer)
            If lLocationType <> Value Then
                lLocationType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>所属仓库</doc>
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>标准化编码</doc>
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>库区</doc>
    Public Property LCRegion() As String
        Get
            LCRegion = strLCRegion
        End Get
        Set(ByVal Value As String)
            If strLCRegion <> Value Then
                strLCRegion = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>库位</doc>
    Public Property LCLocation() As String
        Get
            LCLocation = strLCLocation
        End Get
        Set(ByVal Value As String)
            ' MakeLocationCreate uses this value, LCFloor and LCColumn as the parts of the
            ' generated location code.
            If strLCLocation <> Value Then
                strLCLocation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>层</doc>
    Public Property LCFloor() As String
        Get
            LCFloor = strLCFloor
        End Get
        Set(ByVal Value As String)
            If strLCFloor <> Value Then
                strLCFloor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>当前放置的托盘ID</doc>
    Public Property PalletID() As Integer
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning a pallet here only changes the in-memory record. The occupy routines
            ' instead update PalletID and PrePalletID in the database in one step.
            If lPalletID <> Value Then
                lPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位占用的前一个托盘ID</doc>
    Public Property PrePalletID() As Integer
        Get
            PrePalletID = lPrePalletID
        End Get
        Set(ByVal Value As Integer)
            If lPrePalletID <> Value Then
                lPrePalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>暂时没有用</doc>
    Public Property LocationClass() As Integer
        Get
            LocationClass = lLocationClass
        End Get
        Set(ByVal Value As Integer)
            If lLocationClass <> Value Then
                lLocationClass = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>是否允许混放不同商品</doc>
    Public Property MixCargoFlag() As Integer
        Get
            MixCargoFlag = lMixCargoFlag
        End Get
        Set(ByVal Value As Integer)
            If lMixCargoFlag <> Value Then
                lMixCargoFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixCargoNo() As String
        Get
            FixCargoNo = strFixCargoNo
        End Get
        Set(ByVal Value As String)
            If strFixCargoNo <> Value Then
                strFixCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>暂时没有用</doc>
    Public Property FixPackageID() As Integer
        Get
            FixPackageID = lFixPackageID
        End Get
        Set(ByVal Value As Integer)
            If lFixPackageID <> Value Then
                lFixPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位容量</doc>
    Public Property LCVolumn() As Double
        Get
            LCVolumn = dLCVolumn
        End Get
        Set(ByVal Value As Double)
            If dLCVolumn <> Value Then
                dLCVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位承重</doc>
    Public Property LCWeight() As Double
        Get
            LCWeight = dLCWeight
        End Get
        Set(ByVal Value As Double)
            If dLCWeight <> Value Then
                dLCWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>专用生产线</doc>
    Public Property LineOut() As String
        Get
            LineOut = strLineOut
        End Get
        Set(ByVal Value As String)
            If strLineOut <> Value Then
                strLineOut = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>质检区域</doc>
    Public Property LineCheck() As String
        Get
            LineCheck = strLineCheck
        End Get
        Set(ByVal Value As String)
            If strLineCheck <> Value Then
                strLineCheck = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位状态</doc>
    Public Property LCStatus() As Integer
        Get
            LCStatus = lLCStatus
        End Get
        Set(ByVal Value As Integer)
            ' MakeLocationCreate sets this from its lMyLCStatus argument for every generated row.
            ' The occupy, release and check routines change it only in the database.
            If lLCStatus <> Value Then
                lLCStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>条码</doc>
    Public Property BarCode() As String
        Get
            BarCode = strBarCode
        End Get
        Set(ByVal Value As String)
            ' MakeLocationCreate sets the bar code to the full location number, so
            ' LoadFromDBByBarCode can find generated locations by that text.
            If strBarCode <> Value Then
                strBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>仓位</doc>
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>库区类型</doc>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>操作时间</doc>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Compared and stored as a full date-time. GetInsertSQL and GetUpdateSQL write it as
            ' yyyy-MM-dd HH:mm:ss, so parts below a second are not saved.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>操作人员编号</doc>
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '<doc>班组编号</doc>
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RalateLocationNo() As String
        Get
            RalateLocationNo = strRalateLocationNo
        End Get
        Set(ByVal Value As String)
            If strRalateLocationNo <> Value Then
                strRalateLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>长度</doc>
    Public Property LocationLength() As Decimal
        Get
            LocationLength = cLocationLength
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is exact, so even a tiny difference counts as a change and marks
            ' a Saved object Unsaved.
            If cLocationLength <> Value Then
                cLocationLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>宽度</doc>
    Public Property LocationWidth() As Decimal
        Get
            LocationWidth = cLocationWidth
        End Get
        Set(ByVal Value As Decimal)
            If cLocationWidth <> Value Then
                cLocationWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>高度</doc>
    Public Property LocationHeight() As Decimal
        Get
            LocationHeight = cLocationHeight
        End Get
        Set(ByVal Value As Decimal)
            If cLocationHeight <> Value Then
                cLocationHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>设备位置</doc>
    Public Property LCTop As Double
        Get
            Return dLCTop
        End Get
        Set(value As Double)
            If dLCTop <> value Then
                dLCTop = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>设备位置</doc>
    Public Property LCLeft As Double
        Get
            Return dLCLeft
        End Get
        Set(value As Double)
            If dLCLeft <> value Then
                dLCLeft = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>设备位置</doc>
    Public Property LCLen As Double
        Get
            Return dLCLen
        End Get
        Set(value As Double)
            If dLCLen <> value Then
                dLCLen = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>设备位置</doc>
    Public Property LCWid As Double
        Get
            Return dLCWid
        End Get
        Set(value As Double)
            If dLCWid <> value Then
                dLCWid = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>锁定日期</doc>
    Public Property LCLockDate As Date
        Get
            Return dtLCLockDate
        End Get
        Set(value As Date)
            ' ClearData sets this to 1900-01-01. It is written with the same date-time format as
            ' MakingDate.
            If dtLCLockDate <> value Then
                dtLCLockDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>锁定货物</doc>
    Public Property CargoNoY As String
        Get
            Return strCargoNoY
        End Get
        Set(value As String)
            If strCargoNoY <> value Then
                strCargoNoY = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>限制货物</doc>
    Public Property CargoNoN As String
        Get
            Return strCargoNoN
        End Get
        Set(value As String)
            If strCargoNoN <> value Then
                strCargoNoN = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位内类别</doc>
    Public Property LCInnerType As Integer
        Get
            Return lLCInnerType
        End Get
        Set(value As Integer)
            If lLCInnerType <> value Then
                lLCInnerType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MixOrderFlag() As Integer
        Get
            MixOrderFlag = lMixOrderFlag
        End Get
        Set(ByVal Value As Integer)
            If lMixOrderFlag <> Value Then
                lMixOrderFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>客户编号</doc>
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MixPalletFlag() As Integer
        Get
            MixPalletFlag = lMixPalletFlag
        End Get
        Set(ByVal Value As Integer)
            If lMixPalletFlag <> Value Then
                lMixPalletFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位列</doc>
    Public Property LCColumn() As String
        Get
            LCColumn = strLCColumn
        End Get
        Set(ByVal Value As String)
            ' Only rack locations (type 0) built by MakeLocationCreate get a column. For other
            ' types the column stays empty.
            If strLCColumn <> Value Then
                strLCColumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '<doc>温度管理类型</doc>
    Public Property LCTemType() As Integer
        Get
            LCTemType = lLCTemType
        End Get
        Set(ByVal Value As Integer)
            If lLCTemType <> Value Then
                lLCTemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>货物类型(保存的是货物状态的大类)</doc>
    Public Property CargoType As Integer
        Get
            Return lCargoType
        End Get
        Set(value As Integer)
            ' Both SQL builders include this column. GetUpdateSQL lists it last and GetInsertSQL
            ' lists it before LCOwnType; only the INSERT depends on column order.
            If lCargoType <> value Then
                lCargoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '<doc>库位所属性质</doc>
    Public Property LCOwnType() As Integer
        Get
            LCOwnType = lLCOwnType
        End Get
        Set(ByVal Value As Integer)
            If lLCOwnType <> Value Then
                lLCOwnType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' 从数据中读取库位对象的数据
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which clears the object, so a failed load does not leave
        ' fields half filled.
        On Error GoTo L1
        ' An empty argument reloads the current number. If there is no current number either, the
        ' function returns False without touching the fields, the status or the error text.
        If strKey = "" Then strKey = strLocationNo
        If strKey = "" Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) = True Then
                strLocationNo = strKey
                LoadFromDB = True
            Else
                ' A missing row also goes through L1, so the fields are cleared and the status
                ' becomes EmptyNew.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load marks the object Saved; setter calls made after this turn it
        ' Unsaved.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved
        Exit Function
L1:
        ' ClearData resets the status to EmptyNew, so a SaveToDB after a failed load inserts a new
        ' row instead of updating.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' 根据条码号读取库位数据
    ''' </summary>
    ''' <param name="strBarCode"></param>
    ''' <returns></returns>
    Public Function LoadFromDBByBarCode(strBarCode As String) As Boolean
        Dim rsTempT As ADODB.Recordset
        ' The parameter has the same name as the strBarCode field and hides it here. The lookup
        ' uses only the argument, and the field is filled afterwards by LoadFromDB.
        If strBarCode.Length = 0 Then
            strErrorMsg = "库位条码不能为空!"
            Return False
        End If
        ' Only valid rows are searched. If several rows share the bar code, the DESC ordering
        ' makes the highest LocationNo win; for example, rows L-02 and L-10 with the same code
        ' load L-10.
        rsTempT = G_objService.DB_ExecSelectSQL("Select LocationNo From MTLocation Where ValidFlag=1 And BarCode='" &
                                                G_objService.SB_FormatSQLString(strBarCode) & "' Order By LocationNo DESC")
        If rsTempT.EOF = False Then
            ' The full load goes through LoadFromDB, so status handling, clearing on failure and
            ' error text are the same as for a load by number.
            Return LoadFromDB(G_objService.SB_MyTrim(rsTempT.Fields("LocationNo").Value))
        Else
            strErrorMsg = "未找到条码为" & strBarCode & "的库位!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' 另存当前库位对象的数据到其它的记录
    ''' <param name="strKey">另存的目标记录的编号</param>
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strLocationNo
        If strKey = "" Then CopyFromDB = False : Exit Function
        ' When the key is the record already loaded, no reload is needed. Marking it Unsaved makes
        ' the next SaveToDB write all fields back with an UPDATE.
        If strKey = strLocationNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Unsaved
            Return True
        Else
            ' Otherwise the other record is loaded first and then marked Unsaved. If that load
            ' fails, LoadFromDB has already cleared this object and set the error text.
            If LoadFromDB(strKey) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Unsaved
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' 保存当前对象的数据到数据库中
    ''' </summary>
    ''' <returns></returns>
    Public Function SaveToDB() As Boolean
        ' Errors and explicit failures both end in L1, which appends ErrorToString and returns
        ' False. The status is left as it was, so a retry takes the same INSERT or UPDATE path.
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.EmptyNew  '空白对象
                    If strLocationNo.Length = 0 Then
                        ' A new object without a number gets one from SB_GetNextIndex, using the
                        ' key field names the service reports for the MTLocation maintenance type.
                        strLocationNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MTLocation, 0),
                                    G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MTLocation, 1), , "001")
                    End If

                    '检查时需要检查所有的分类！
                    If SubCheckKeyExist(strLocationNo) Then
                        ' A number that already exists stops the insert before any SQL runs. This
                        ' path exits directly, so the message gets no ErrorToString suffix.
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    Dim strSQL1 As String
                    ' GetInsertSQL writes every field, including ClearData defaults such as -1 for
                    ' PalletID and 1900-01-01 for the dates.
                    strSQL1 = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL1) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Unsaved '需保存。更新数据库!
                    Dim strSQL2 As String
                    ' The UPDATE rewrites every column from the in-memory fields. Any column
                    ' changed in the database since the load, such as PalletID or LCStatus set by
                    ' the occupy and release routines, is written back with the loaded value.
                    strSQL2 = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL2) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so no SQL is issued and the
                ' result is True.
                Case CalvoBex.SysConst.SysObjStatusConstants.Saved '已保存
                    SaveToDB = True

                ' Any other status, such as Deleted, is treated as an error and goes to L1.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' 从数据库中删除指定编号的记录
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1
        If strKey.Length < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' SubCheckDelete rejects an empty key and any location still referenced by a WMSPallet
            ' row. Its False is returned directly, without going through L1.
            If SubCheckDelete(strKey) = False Then Return False
            ' The key argument is used as given and does not fall back to strLocationNo the way
            ' LoadFromDB does. A call with no argument is therefore refused by SubCheckDelete.
            strSQL = strSQL & "Delete MTLocation Where LocationNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EmptyNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the in-memory fields are also reset, leaving an EmptyNew
        ' object whose next SaveToDB would insert.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills every field from the MTLocation row with this key, converting values through
    ''' SB_MyTrim, SB_MyVal and DB_MyDate. It does not set the status, and it does not clear fields
    ''' when no row exists; LoadFromDB handles both.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From MTLocation Where LocationNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"

        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        ' When no row exists, the recordset is closed and False is returned without an error
        ' message; LoadFromDB then clears the object.
        If rsTemp.EOF = True Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        ' The True result is set before the fields are copied. An error in any copy jumps to L0,
        ' which sets the result back to False.
        LoadDataFromDB = True
        strLocationNo = strKey '库位编号
        strLocationNameC = G_objService.SB_MyTrim(rsTemp.Fields("LocationNameC").Value) '中文名称
        strLocationNameE = G_objService.SB_MyTrim(rsTemp.Fields("LocationNameE").Value) '英文名称
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value) '记忆码
        ' Numeric fields pass through SB_MyVal. With Option Strict Off, each result is converted
        ' on assignment to the field's own type: Integer, Double or Decimal.
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value) '有效标志
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value) '删除标志
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value) '说明
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value) '子目录级数
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value) '上级分类编号
        lLocationType = G_objService.SB_MyVal(rsTemp.Fields("LocationType").Value) '库位类型
        strWareHouseNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value) '所属仓库
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value) '标准化编码
        strLCRegion = G_objService.SB_MyTrim(rsTemp.Fields("LCRegion").Value) '库区
        strLCLocation = G_objService.SB_MyTrim(rsTemp.Fields("LCLocation").Value) '库位
        strLCFloor = G_objService.SB_MyTrim(rsTemp.Fields("LCFloor").Value) '层
        lPalletID = G_objService.SB_MyVal(rsTemp.Fields("PalletID").Value) '当前放置的托盘ID
        lPrePalletID = G_objService.SB_MyVal(rsTemp.Fields("PrePalletID").Value) '库位占用的前一个托盘ID
        lLocationClass = G_objService.SB_MyVal(rsTemp.Fields("LocationClass").Value) '库位等级
        lMixCargoFlag = G_objService.SB_MyVal(rsTemp.Fields("MixCargoFlag").Value) '是否允许混放不同商品
        strFixCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("FixCargoNo").Value) '固定货物编号
        lFixPackageID = G_objService.SB_MyVal(rsTemp.Fields("FixPackageID").Value) '固定包装编号
        dLCVolumn = G_objService.SB_MyVal(rsTemp.Fields("LCVolumn").Value) '库位容量
        dLCWeight = G_objService.SB_MyVal(rsTemp.Fields("LCWeight").Value) '库位承重
        strLineOut = G_objService.SB_MyTrim(rsTemp.Fields("LineOut").Value) '出货通道
        strLineCheck = G_objService.SB_MyTrim(rsTemp.Fields("LineCheck").Value) '入货通道
        lLCStatus = G_objService.SB_MyVal(rsTemp.Fields("LCStatus").Value) '库位状态
        strBarCode = G_objService.SB_MyTrim(rsTemp.Fields("BarCode").Value) '条码
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value) '仓位
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value) '库区类型
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value) '操作时间
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value) '操作人员编号
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value) '班组编号
        strRalateLocationNo = G_objService.SB_MyTrim(rsTemp.Fields("RalateLocationNo").Value)
        cLocationLength = G_objService.SB_MyVal(rsTemp.Fields("LocationLength").Value) '长度
        cLocationWidth = G_objService.SB_MyVal(rsTemp.Fields("LocationWidth").Value) '宽度
        cLocationHeight = G_objService.SB_MyVal(rsTemp.Fields("LocationHeight").Value) '高度

        dLCTop = G_objService.SB_MyVal(rsTemp.Fields("LCTop").Value) '设备位置
        dLCLeft = G_objService.SB_MyVal(rsTemp.Fields("LCLeft").Value) '设备位置
        dLCLen = G_objService.SB_MyVal(rsTemp.Fields("LCLen").Value) '设备位置
        dLCWid = G_objService.SB_MyVal(rsTemp.Fields("LCWid").Value) '设备位置
        dtLCLockDate = G_objService.DB_MyDate(rsTemp.Fields("LCLockDate").Value) '锁定日期
        strCargoNoY = G_objService.SB_MyTrim(rsTemp.Fields("CargoNoY").Value) '锁定货物
        strCargoNoN = G_objService.SB_MyTrim(rsTemp.Fields("CargoNoN").Value) '限制货物
        lLCInnerType = G_objService.SB_MyVal(rsTemp.Fields("LCInnerType").Value) '库位内类别

        lMixOrderFlag = G_objService.SB_MyVal(rsTemp.Fields("MixOrderFlag").Value) '是否允许混放不同单
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value) '客户编号
        lMixPalletFlag = G_objService.SB_MyVal(rsTemp.Fields("MixPalletFlag").Value) '是否允许混放不同单
        strLCColumn = G_objService.SB_MyTrim(rsTemp.Fields("LCColumn").Value) '库位列
        lLCTemType = G_objService.SB_MyVal(rsTemp.Fields("LCTemType").Value) '温度管理类型
        lCargoType = G_objService.SB_MyVal(rsTemp.Fields("CargoType").Value) '货物类型(暂不用)
        lLCOwnType = G_objService.SB_MyVal(rsTemp.Fields("LCOwnType").Value) '库位所属性质
        rsTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may not exist if the query call itself failed, so it is checked before it
        ' is closed.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE for every column except LocationNo. Strings pass through
    ''' SB_FormatSQLString, numbers are concatenated as text and dates use yyyy-MM-dd HH:mm:ss. It
    ''' is Friend so other classes in the assembly can build the statement without running it.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL1 As String
        strSQL1 = "Update MTLocation Set "
        strSQL1 = strSQL1 & "LocationNameC='" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strSQL1 = strSQL1 & "LocationNameE='" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strSQL1 = strSQL1 & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL1 = strSQL1 & "ValidFlag=" & lValidFlag & ","
        strSQL1 = strSQL1 & "DeleteFlag=" & lDeleteFlag & ","
        strSQL1 = strSQL1 & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL1 = strSQL1 & "SubLevel=" & lSubLevel & ","
        strSQL1 = strSQL1 & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL1 = strSQL1 & "LocationType=" & lLocationType & ","
        strSQL1 = strSQL1 & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL1 = strSQL1 & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL1 = strSQL1 & "LCRegion='" & G_objService.SB_FormatSQLString(strLCRegion) & "',"
        strSQL1 = strSQL1 & "LCLocation='" & G_objService.SB_FormatSQLString(strLCLocation) & "',"
        strSQL1 = strSQL1 & "LCFloor='" & G_objService.SB_FormatSQLString(strLCFloor) & "',"
        strSQL1 = strSQL1 & "PalletID=" & lPalletID & ","
        strSQL1 = strSQL1 & "PrePalletID=" & lPrePalletID & ","
        strSQL1 = strSQL1 & "LocationClass=" & lLocationClass & ","
        strSQL1 = strSQL1 & "MixCargoFlag=" & lMixCargoFlag & ","
        strSQL1 = strSQL1 & "FixCargoNo='" & G_objService.SB_FormatSQLString(strFixCargoNo) & "',"
        strSQL1 = strSQL1 & "FixPackageID=" & lFixPackageID & ","
        strSQL1 = strSQL1 & "LCVolumn=" & dLCVolumn & ","
        strSQL1 = strSQL1 & "LCWeight=" & dLCWeight & ","
        strSQL1 = strSQL1 & "LineOut='" & G_objService.SB_FormatSQLString(strLineOut) & "',"
        strSQL1 = strSQL1 & "LineCheck='" & G_objService.SB_FormatSQLString(strLineCheck) & "',"
        strSQL1 = strSQL1 & "LCStatus=" & lLCStatus & ","
        strSQL1 = strSQL1 & "BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strSQL1 = strSQL1 & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL1 = strSQL1 & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL1 = strSQL1 & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL1 = strSQL1 & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL1 = strSQL1 & "RalateLocationNo='" & G_objService.SB_FormatSQLString(strRalateLocationNo) & "',"
        strSQL1 = strSQL1 & "LocationLength=" & cLocationLength & ","
        strSQL1 = strSQL1 & "LocationWidth=" & cLocationWidth & ","
        strSQL1 = strSQL1 & "LocationHeight=" & cLocationHeight & ","
        strSQL1 = strSQL1 & "LCTop=" & dLCTop & ","
        strSQL1 = strSQL1 & "LCLeft=" & dLCLeft & ","
        strSQL1 = strSQL1 & "LCLen=" & dLCLen & ","
        strSQL1 = strSQL1 & "LCWid=" & dLCWid & ","
        strSQL1 = strSQL1 & "LCLockDate='" & Format(dtLCLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & "CargoNoY='" & G_objService.SB_FormatSQLString(strCargoNoY) & "',"
        strSQL1 = strSQL1 & "CargoNoN='" & G_objService.SB_FormatSQLString(strCargoNoN) & "',"
        strSQL1 = strSQL1 & "LCInnerType=" & lLCInnerType & ","
        strSQL1 = strSQL1 & "MixOrderFlag=" & lMixOrderFlag & ","
        strSQL1 = strSQL1 & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL1 = strSQL1 & "MixPalletFlag=" & lMixPalletFlag & ","
        strSQL1 = strSQL1 & "LCColumn='" & G_objService.SB_FormatSQLString(strLCColumn) & "',"
        strSQL1 = strSQL1 & "LCTemType=" & lLCTemType & ","
        strSQL1 = strSQL1 & "LCOwnType=" & lLCOwnType & ","
        ' This last assignment has no trailing comma. A column added after it needs a comma added
        ' here first.
        strSQL1 = strSQL1 & "CargoType=" & lCargoType & ""

        ' The WHERE clause uses the current strLocationNo, so the row updated is whatever number
        ' the object holds at the time of the call.
        strSQL1 = strSQL1 & " Where LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "'"
        Return strSQL1
    End Function

    ''' <summary>
    ''' Produces an INSERT for the current fields without running it. SaveToDB runs it alone, and
    ''' MakeLocationCreate joins many of them into one batch separated by semicolons.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL1 As String

        ' The column list and the value list below are matched by position. They must keep the
        ' same order and the same count, or values land in the wrong columns.
        strSQL1 = "Insert Into MTLocation ("
        strSQL1 = strSQL1 & "LocationNo,"
        strSQL1 = strSQL1 & "LocationNameC,"
        strSQL1 = strSQL1 & "LocationNameE,"
        strSQL1 = strSQL1 & "RemberCode,"
        strSQL1 = strSQL1 & "ValidFlag,"
        strSQL1 = strSQL1 & "DeleteFlag,"
        strSQL1 = strSQL1 & "Note,"
        strSQL1 = strSQL1 & "SubLevel,"
        strSQL1 = strSQL1 & "FatherNo,"
        strSQL1 = strSQL1 & "LocationType,"
        strSQL1 = strSQL1 & "WareHouseNo,"
        strSQL1 = strSQL1 & "StandarCode,"
        strSQL1 = strSQL1 & "LCRegion,"
        strSQL1 = strSQL1 & "LCLocation,"
        strSQL1 = strSQL1 & "LCFloor,"
        strSQL1 = strSQL1 & "PalletID,"
        strSQL1 = strSQL1 & "PrePalletID,"
        strSQL1 = strSQL1 & "LocationClass,"
        strSQL1 = strSQL1 & "MixCargoFlag,"
        strSQL1 = strSQL1 & "FixCargoNo,"
        strSQL1 = strSQL1 & "FixPackageID,"
        strSQL1 = strSQL1 & "LCVolumn,"
        strSQL1 = strSQL1 & "LCWeight,"
        strSQL1 = strSQL1 & "LineOut,"
        strSQL1 = strSQL1 & "LineCheck,"
        strSQL1 = strSQL1 & "LCStatus,"
        strSQL1 = strSQL1 & "BarCode,"
        strSQL1 = strSQL1 & "SectionNo,"
        strSQL1 = strSQL1 & "DepartmentNo,"
        strSQL1 = strSQL1 & "MakingDate,"
        strSQL1 = strSQL1 & "MakingPersonNo,"
        strSQL1 = strSQL1 & "ClassNo,"
        strSQL1 = strSQL1 & "RalateLocationNo,"
        strSQL1 = strSQL1 & "LocationLength,"
        strSQL1 = strSQL1 & "LocationWidth,"
        strSQL1 = strSQL1 & "LocationHeight,"

        strSQL1 = strSQL1 & "LCTop,"
        strSQL1 = strSQL1 & "LCLeft,"
        strSQL1 = strSQL1 & "LCLen,"
        strSQL1 = strSQL1 & "LCWid,"
        strSQL1 = strSQL1 & "LCLockDate,"
        strSQL1 = strSQL1 & "CargoNoY,"
        strSQL1 = strSQL1 & "CargoNoN,"
        strSQL1 = strSQL1 & "LCInnerType,"

        strSQL1 = strSQL1 & "MixOrderFlag,"
        strSQL1 = strSQL1 & "CustomerNo,"
        strSQL1 = strSQL1 & "MixPalletFlag,"
        strSQL1 = strSQL1 & "LCColumn,"
        strSQL1 = strSQL1 & "LCTemType,"
        ' CargoType comes before LCOwnType here, and the value list further down follows the same
        ' order.
        strSQL1 = strSQL1 & "CargoType,"
        strSQL1 = strSQL1 & "LCOwnType"

        strSQL1 = strSQL1 & ") Values("
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL1 = strSQL1 & lValidFlag & ","
        strSQL1 = strSQL1 & lDeleteFlag & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL1 = strSQL1 & lSubLevel & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL1 = strSQL1 & lLocationType & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLCRegion) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLCLocation) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLCFloor) & "',"
        strSQL1 = strSQL1 & lPalletID & ","
        strSQL1 = strSQL1 & lPrePalletID & ","
        strSQL1 = strSQL1 & lLocationClass & ","
        strSQL1 = strSQL1 & lMixCargoFlag & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strFixCargoNo) & "',"
        strSQL1 = strSQL1 & lFixPackageID & ","
        strSQL1 = strSQL1 & dLCVolumn & ","
        strSQL1 = strSQL1 & dLCWeight & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLineOut) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLineCheck) & "',"
        strSQL1 = strSQL1 & lLCStatus & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL1 = strSQL1 & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strRalateLocationNo) & "',"
        strSQL1 = strSQL1 & cLocationLength & ","
        strSQL1 = strSQL1 & cLocationWidth & ","
        strSQL1 = strSQL1 & cLocationHeight & ","

        strSQL1 = strSQL1 & dLCTop & ","
        strSQL1 = strSQL1 & dLCLeft & ","
        strSQL1 = strSQL1 & dLCLen & ","
        strSQL1 = strSQL1 & dLCWid & ","
        strSQL1 = strSQL1 & "'" & Format(dtLCLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strCargoNoY) & "',"
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strCargoNoN) & "',"
        strSQL1 = strSQL1 & lLCInnerType & ","

        strSQL1 = strSQL1 & lMixOrderFlag & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL1 = strSQL1 & lMixPalletFlag & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strLCColumn) & "',"
        strSQL1 = strSQL1 & lLCTemType & ","
        ' This value pairs with CargoType in the column list, and the next value pairs with
        ' LCOwnType.
        strSQL1 = strSQL1 & lCargoType & ","
        strSQL1 = strSQL1 & lLCOwnType & ""

        strSQL1 = strSQL1 & ")"
        Return strSQL1
    End Function

    ''' <summary>
    ''' 清空所有的数据
    ''' </summary>
    Public Sub ClearData()
        ' Resetting the status to EmptyNew makes the next SaveToDB insert a new row. The error
        ' text is left untouched.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EmptyNew
        strLocationNo = "" '库位编号
        strLocationNameC = "" '中文名称
        strLocationNameE = "" '英文名称
        strRemberCode = "" '记忆码
        ' A new location starts valid (1) and with LocationType 1. The three Mix flags further
        ' down also start at 1.
        lValidFlag = 1 '有效标志
        lDeleteFlag = 0 '删除标志
        strNote = "" '说明
        lSubLevel = 0 '子目录级数
        strFatherNo = "" '上级分类编号
        lLocationType = 1 '库位类型
        strWareHouseNo = "" '所属仓库
        strStandarCode = "" '标准化编码
        strLCRegion = "" '库区
        strLCLocation = "" '库位
        strLCFloor = "" '层
        ' -1 marks "no pallet" for both the current and the previous pallet ID, as it does for
        ' FixPackageID.
        lPalletID = -1 '当前放置的托盘ID
        lPrePalletID = -1 '库位占用的前一个托盘ID
        lLocationClass = 0 '库位等级
        lMixCargoFlag = 1 '是否允许混放不同商品
        strFixCargoNo = "" '固定货物编号
        lFixPackageID = -1 '固定包装编号
        dLCVolumn = 0 '库位容量
        dLCWeight = 0 '库位承重
        strLineOut = "" '出货通道
        strLineCheck = "" '入货通道
        lLCStatus = 0 '库位状态0可用,1锁定,2自己下架，3自己二次上架不要了,10实际下架
        strBarCode = "" '条码
        strSectionNo = "" '仓位
        strDepartmentNo = "" '库区类型
        ' With Option Strict Off, the string is converted to a Date. This 1900-01-01 value is what
        ' GetInsertSQL writes unless MakingDate is set.
        dtMakingDate = "1900-01-01" '操作时间
        strMakingPersonNo = "" '操作人员编号
        strClassNo = "" '班组编号
        strRalateLocationNo = ""
        cLocationLength = 0 '长度
        cLocationWidth = 0 '宽度
        cLocationHeight = 0 '高度
        dLCTop = 0 '设备位置
        dLCLeft = 0 '设备位置
        dLCLen = 0 '设备位置
        dLCWid = 0 '设备位置
        dtLCLockDate = "1900-01-01" '锁定日期
        strCargoNoY = "" '锁定货物
        strCargoNoN = "" '限制货物
        lLCInnerType = 0 '库位内类别

        lMixOrderFlag = 1 '暂定
        strCustomerNo = "" '客户编号 
        lMixPalletFlag = 1 '暂定
        strLCColumn = "" '库位列
        lLCTemType = 0 '温度管理类型
        lCargoType = 0 '货物类型(暂不用)
        lLCOwnType = 0 '库位所属性质
    End Sub

    ''' <summary>
    ''' Used by the constructor. ClearData is also public so that an instance can be reused, as
    ''' MakeLocationCreate does with its single objLC.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by setters after a real change. Only Saved becomes Unsaved: EmptyNew must stay
    ''' EmptyNew so that SaveToDB still inserts, and Unsaved and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.EmptyNew     '空白数据!
            Case CalvoBex.SysConst.SysObjStatusConstants.Unsaved '未保存数据
            Case CalvoBex.SysConst.SysObjStatusConstants.Saved  '已保存数据
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Unsaved
            Case CalvoBex.SysConst.SysObjStatusConstants.Deleted '已删除数据
        End Select
    End Sub

    Private Function SubCheckKeyExist(ByVal strNo As String) As Boolean
        '是否已经存在此编号的记录
        Dim rsTemp As ADODB.Recordset
        ' Matches the number exactly as stored and returns True for any existing row, whatever its
        ' ValidFlag or DeleteFlag.
        rsTemp = G_objService.DB_ExecSelectSQL("Select LocationNo From MTLocation Where LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "'")
        If rsTemp.EOF = True Then
            SubCheckKeyExist = False
        Else
            SubCheckKeyExist = True
        End If
    End Function

    ''' <summary>
    ''' 锁定库位
    ''' </summary>
    ''' <param name="strMyLocationNo"></param>
    ''' <param name="lOpType">操作类型(10为移位)</param>
    ''' <param name="lNewPalletID"></param>
    ''' <returns></returns>
    Public Function MakeLocationOccupy(strMyLocationNo As String, lOpType As Integer, lNewPalletID As Integer) As Boolean
        Dim strSQL1 As String
        ' Copying PalletID into PrePalletID must run before the second statement overwrites
        ' PalletID. Both statements are sent in one call, separated by a line break.
        strSQL1 = "Update MTLocation Set PrePalletID=PalletID Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'" & vbCrLf
        ' Occupying sets LCStatus to 1 and stores the new pallet, whatever the previous status
        ' was, and the location is not loaded first.
        strSQL1 = strSQL1 & "Update MTLocation Set LCStatus=1,PalletID=" & lNewPalletID & " Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"

        Dim lResultCode As Boolean
        lResultCode = G_objService.DB_ExecUpdateSQL(strSQL1)
        ' The audit entry is written only after the location update succeeds. The result of the
        ' log's own SaveToDB does not change the return value.
        If lResultCode = True Then

            Dim strOpType As String = ""
            Dim objAccLog As New SysAccLog
            objAccLog.SetService(G_objService)
            ' lOpType 10 is logged as a move (移位); every other value is logged as a put-away (上架).
            Select Case lOpType
                Case 10
                    strOpType = "移位"
                Case Else
                    strOpType = "上架"
            End Select

            objAccLog.AccLogType = 2500
            objAccLog.MstType = 1
            objAccLog.MTKeyNo = strMyLocationNo
            objAccLog.MTType = 102
            objAccLog.WMSPalletID = lNewPalletID
            objAccLog.OperateNote = "占有库位(" & strOpType & ") 库位编号=" & strMyLocationNo & " PalletID=" & lNewPalletID
            objAccLog.SaveToDB()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' For each non-empty location number, builds the same two statements as the single version
    ''' plus an audit-log INSERT, and runs them all in one DB_ExecUpdateSQL call.
    ''' </summary>
    Public Function MakeLocationOccupy(oArrLocationNo() As String, lOpType As Integer, ArrNewPalletID() As Integer) As Boolean
        Dim objAccLog As New SysAccLog
        objAccLog.SetService(G_objService)
        Dim strALLSQL As String = ""
        Dim strSQL1 As String = ""
        ' ArrNewPalletID is read at the same index as oArrLocationNo, so it must have at least as
        ' many elements.
        For i = 0 To oArrLocationNo.Length - 1
            ' Empty entries are skipped, and their pallet IDs are ignored. If every entry is
            ' empty, nothing runs and the result is True.
            If oArrLocationNo(i).Length > 0 Then
                strSQL1 = "Update MTLocation Set PrePalletID=PalletID Where LocationNo='" & G_objService.SB_FormatSQLString(oArrLocationNo(i)) & "';"
                strSQL1 = strSQL1 & "Update MTLocation Set LCStatus=1,PalletID=" & ArrNewPalletID(i) & " Where LocationNo='" & G_objService.SB_FormatSQLString(oArrLocationNo(i)) & "';"

                ' The one SysAccLog instance is cleared before each entry and then given that
                ' entry's fields before its INSERT text is taken.
                objAccLog.ClearData(False)
                Select Case lOpType
                    Case 10
                        objAccLog.OperateNote = "占有库位(移位) 库位编号=" & oArrLocationNo(i) & " (PalletID=" & ArrNewPalletID(i) & ")"
                    Case Else
                        objAccLog.OperateNote = "占有库位(上架) 库位编号=" & oArrLocationNo(i) & " (PalletID=" & ArrNewPalletID(i) & ")"
                End Select
                objAccLog.AccLogType = 2500
                objAccLog.MstType = 1
                objAccLog.MTKeyNo = oArrLocationNo(i)
                objAccLog.MTType = 102
                objAccLog.WMSPalletID = ArrNewPalletID(i)

                strSQL1 = strSQL1 & objAccLog.GetInsertSQL()
                strALLSQL = strALLSQL & strSQL1 & ";"

            End If
        Next
        If strALLSQL.Length > 0 Then
            ' The result of the single batch call is the whole result; nothing reports which
            ' location failed.
            Return G_objService.DB_ExecUpdateSQL(strALLSQL)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 检查库位库存
    ''' </summary>
    ''' <param name="strMyLocationNo"></param>
    ''' <returns></returns>
    Public Function MakeLocationCheck(strMyLocationNo As String) As Boolean
        ' A separate instance is loaded so that this object's own fields and status are not
        ' changed.
        Dim objLC As New MTLocation
        objLC.SetService(G_objService)

        Dim strSQL1 As String = ""
        ' If the location cannot be loaded, control passes the End If with no Return, so the
        ' function returns its default value, False.
        If objLC.LoadFromDB(strMyLocationNo) Then
            strSQL1 = "Select PalletDtlID From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID "
            strSQL1 = strSQL1 & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
            ' Stock means any pallet detail on a pallet at this location with PalletInCount -
            ' OutPcsQty > 0; for example, 10 in and 10 out gives 0 and does not count. Unlike the
            ' release checks, no ConfirmFlag filter applies here.
            strSQL1 = strSQL1 & " And (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"

            Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL1)
            If rsTemp.EOF Then '库位上没有产品
                ' Any nonzero status, including 2, 3 or 10, is forced to 0 when the location holds
                ' no stock, and a debug line is written.
                If objLC.LCStatus <> 0 Then
                    G_objService.Sys_WriteDebug("库位没有库存，但是库位不可用", strMyLocationNo)
                    strSQL1 = "Update MTLocation Set LCStatus=0 Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
                    G_objService.DB_ExecUpdateSQL(strSQL1)
                End If
            Else
                ' Any status other than 1 is forced to 1 when stock is present, so a location
                ' holding goods always ends up occupied.
                If objLC.LCStatus <> 1 Then
                    G_objService.Sys_WriteDebug("库位有库存，但是库位可用", strMyLocationNo)
                    strSQL1 = "Update MTLocation Set LCStatus=1 Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
                    G_objService.DB_ExecUpdateSQL(strSQL1)
                End If
            End If
            ' True means the check ran. It does not say whether the status was already correct or
            ' whether the corrective update succeeded.
            Return True
        End If
    End Function

    ''' <summary>
    ''' 释放库位(1、2都有可能)，如果库位上还有产品就不能释放
    ''' </summary>
    ''' <param name="strMyLocationNo">库位编号</param>
    ''' <returns></returns>
    Public Function MakeLocationRelease(strMyLocationNo As String, lOpType As Integer) As Boolean
        Dim objLC As New MTLocation
        objLC.SetService(G_objService)

        If objLC.LoadFromDB(strMyLocationNo) Then
            Dim strSQL1 As String
            strSQL1 = "Select PalletDtlID From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID "
            strSQL1 = strSQL1 & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
            ' Only stock from inbound orders with ConfirmFlag=1 keeps the location occupied;
            ' remaining stock from unconfirmed orders does not block release.
            strSQL1 = strSQL1 & " And WMSInMain.ConfirmFlag=1 And (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"

            Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL1)
            ' When no confirmed stock remains, the status is set to 0, and after that update
            ' succeeds an audit entry is written.
            If rsTemp.EOF Then
                strSQL1 = "Update MTLocation Set LCStatus=0 Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
                If G_objService.DB_ExecUpdateSQL(strSQL1) Then
                    Dim strOpType As String = ""
                    Dim objAccLog As New SysAccLog
                    objAccLog.SetService(G_objService)
                    ' Case 5 + 5 is 10, logged as a move, and 5 + 0 is 5, logged as a cancelled
                    ' inbound. Every other code is logged as outbound.
                    Select Case lOpType
                        Case 5 + 5
                            strOpType = "移位"
                        Case 5 + 0
                            strOpType = "取消入库"
                        Case Else  '5+2,3,4,6
                            strOpType = "出库"
                    End Select

                    objAccLog.AccLogType = 2500
                    objAccLog.MstType = 1
                    objAccLog.MTKeyNo = strMyLocationNo
                    objAccLog.MTType = 102
                    objAccLog.OperateNote = "释放库位(" & strOpType & ") 库位编号=" & strMyLocationNo
                    objAccLog.SaveToDB()
                    Return True
                Else
                    ' When the status update fails, the function still returns True and no log
                    ' entry is written.
                    Return True '''测试
                End If
            Else
                ' When confirmed stock remains, the status is left unchanged and the function
                ' still returns True.
                Return True '''测试
            End If
        Else
            ' False is returned only when the location number cannot be loaded.
            strErrorMsg = "库位不存在，请检查!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' 释放库位
    ''' </summary>
    ''' <param name="lPalletDtlID">托盘明细ID</param>
    ''' <returns></returns>
    Public Function MakeLocationRelease(lPalletDtlID As Integer, lOpType As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strtempLC As String = ""
        Dim objLC As New MTLocation
        objLC.SetService(G_objService)

        ' Finds the location of the pallet that holds this detail. The release then checks the
        ' whole location, so other details still on it block the release.
        Dim strSQL1 As String = "Select LocationNo From WMSPallet,WMSPalletDtl Where " _
            & " WMSPalletDtl.PalletID=WMSPallet.PalletID And (WMSPalletDtl.PalletDtlID=" & lPalletDtlID & ")"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL1)
        If rsTemp.EOF = False Then
            strtempLC = G_objService.SB_MyTrim(rsTemp.Fields("LocationNo").Value)
            ' A detail whose pallet has no location number cannot be released and returns False.
            If strtempLC.Length > 0 Then
                Return MakeLocationRelease(strtempLC, lOpType)
            Else
                strErrorMsg = "库位号为空!"
                Return False
            End If
        Else
            strErrorMsg = "未找到PalletDtlID对应的库位!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' 释放库位(如果库位上还有产品就不能释放)
    ''' </summary>
    ''' <param name="ArrLocationNo"></param>
    ''' <param name="lOpType">操作类型5+?</param>
    ''' <returns></returns>
    Public Function MakeLocationRelease(ArrLocationNo() As String, lOpType As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strSQL1 As String = ""
        Dim strtempLC As String = ""
        Dim objAccLog As New SysAccLog
        objAccLog.SetService(G_objService)
        ' Builds an OR list of the non-empty numbers. For example, L1 and L2 give " OR
        ' WMSPallet.LocationNo='L1' OR WMSPallet.LocationNo='L2'".
        For i = 0 To ArrLocationNo.Length - 1
            If ArrLocationNo(i).Length > 0 Then strSQL1 = strSQL1 & " OR WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(ArrLocationNo(i)) & "'"
        Next
        If strSQL1.Length > 0 Then
            ' Right with Length - 4 drops the leading " OR ", so the example becomes " And
            ' (WMSPallet.LocationNo='L1' OR WMSPallet.LocationNo='L2')".
            strSQL1 = " And (" & Microsoft.VisualBasic.Right(strSQL1, strSQL1.Length - 4) & ")"
            Dim strSQL2 As String
            strSQL2 = "Select Distinct WMSPallet.LocationNo From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID "
            strSQL2 = strSQL2 & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
            strSQL2 = strSQL2 & " And WMSInMain.ConfirmFlag=1 And (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 " & strSQL1
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL2)

            ' Each location that still has confirmed stock is blanked in ArrLocationNo. An array
            ' argument refers to the caller's array, so the caller sees these blanks too and can
            ' tell which locations were kept.
            Do While rsTemp.EOF = False
                For i = 0 To ArrLocationNo.Length - 1
                    If ArrLocationNo(i).Length > 0 Then
                        ' The comparison is exact, against the trimmed database value.
                        If ArrLocationNo(i) = G_objService.SB_MyTrim(rsTemp.Fields("LocationNo").Value) Then
                            ArrLocationNo(i) = ""
                        End If
                    End If
                Next
                rsTemp.MoveNext()
            Loop

            strtempLC = ""
            ' Every entry still non-empty at this point had no confirmed stock and gets a status-0
            ' update plus a log INSERT in the same batch.
            For i = 0 To ArrLocationNo.Length - 1
                If ArrLocationNo(i).Length > 0 Then
                    strtempLC = strtempLC & "Update MTLocation Set LCStatus=0 Where LocationNo='" & G_objService.SB_FormatSQLString(ArrLocationNo(i)) & "';"

                    objAccLog.ClearData(False)
                    Select Case lOpType
                        Case 5 + 5
                            objAccLog.OperateNote = "释放库位(移位) 库位编号=" & ArrLocationNo(i)
                        Case 5 + 0
                            objAccLog.OperateNote = "释放库位(取消入库) 库位编号=" & ArrLocationNo(i)
                        ' Here, too, 5 + 5 (10) is a move and 5 + 0 (5) is a cancelled inbound;
                        ' all other codes are logged as outbound.
                        Case Else  '5+1,3,4,6,7
                            objAccLog.OperateNote = "释放库位(出库) 库位编号=" & ArrLocationNo(i)
                    End Select
                    objAccLog.AccLogType = 2500
                    objAccLog.MstType = 1
                    objAccLog.MTKeyNo = ArrLocationNo(i)
                    objAccLog.MTType = 102
                    strtempLC = strtempLC & objAccLog.GetInsertSQL() & ";"
                End If
            Next
            ' If every location still has stock, nothing runs and True is returned.
            If strtempLC.Length > 0 Then
                Return G_objService.DB_ExecUpdateSQL(strtempLC)
            End If
            Return True
        Else
            ' False is returned only when no non-empty number was passed at all.
            Return False
        End If
    End Function

    Private Function SubCheckDelete(ByVal strMyLocationNo As String) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String

        ' An empty number is refused before any query runs.
        If strMyLocationNo.Length = 0 Then
            strErrorMsg = "库位编号不能为空!"
            Return False
        End If
        ' Any pallet row pointing at this location blocks deletion, whatever its quantity; for
        ' example, PltQty 1 returns False.
        strSQL = "Select Count(*) AS PltQty From WMSPallet Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL)
        If rsTemp.EOF = False Then
            If G_objService.SB_MyVal(rsTemp.Fields("PltQty").Value) > 0 Then
                strErrorMsg = "此库位已使用，不可删除!"
                rsTemp.Close()
                Return False
            End If
        End If
        rsTemp.Close()
        Return True
    End Function

    ''' <summary>
    ''' 创建库位
    ''' </summary>
    ''' <param name="strMyWareHouseNo">仓库编号</param>
    ''' <param name="strMyWHCode">仓库编码</param>
    ''' <param name="strMyRegionCode">库区编码</param>
    ''' <param name="lMyValidFlag">是否有效</param>
    ''' <param name="lMyLocationType">库位类型 0货架库位 1地堆库位</param>
    ''' <param name="lMyLCStatus">库位状态 0可用 1锁定  -1不可用</param>
    ''' <param name="strXFrom">库位列开始</param>
    ''' <param name="strXTo">库位列结束</param>
    ''' <param name="strYFrom">层开始</param>
    ''' <param name="strYTo">层结束</param>
    ''' <param name="strZFrom">深度开始</param>
    ''' <param name="strZTo">深度结束</param>
    ''' <returns>成功则返回创建的库位数量,失败则返回0</returns>
    Public Function MakeLocationCreate(strMyWareHouseNo As String, strMyWHCode As String, strMyRegionCode As String,
                                       lMyValidFlag As Integer, lMyLocationType As Integer, lMyLCStatus As Integer,
                                       strXFrom As String, strXTo As String,
                                       strYFrom As String, strYTo As String,
                                       strZFrom As String, strZTo As String) As Integer

        ' One instance is reused for every generated row, only to fill fields and produce INSERT
        ' text; it is never saved on its own.
        Dim objLC As New MTLocation
        Dim strSQL1 As String
        Dim lCreateLCCount As Integer = 0
        ' The loops use each count as the number of values to generate on that axis, so a count
        ' below 1 is rejected below.
        Dim iCountFixX As Integer = G_objService.SB_GetTwoStringSubstractCount(strXFrom, strXTo)
        Dim iCountFixY As Integer = G_objService.SB_GetTwoStringSubstractCount(strYFrom, strYTo)
        Dim iCountFixZ As Integer = G_objService.SB_GetTwoStringSubstractCount(strZFrom, strZTo)

        ' A warehouse is required; the region and warehouse code may be empty.
        If strMyWareHouseNo.Length = 0 Then
            strErrorMsg = "所属仓库不能为空!"
            Return 0
        End If
        If iCountFixX < 1 Then
            strErrorMsg = "X坐标值错误，请检查!"
            Return 0
        End If
        If iCountFixY < 1 Then
            strErrorMsg = "Y坐标值错误，请检查!"
            Return 0
        End If
        ' Type 0 needs the Z range and is capped at 5000 locations; for example, 20 x 10 x 30 =
        ' 6000 is refused. Other types ignore Z and are capped at 2000; for example, 50 x 41 =
        ' 2050 is refused while 50 x 40 passes.
        If lMyLocationType = 0 Then
            If iCountFixZ < 1 Then
                strErrorMsg = "Z坐标值错误，请检查!"
                Return 0
            Else
                If (iCountFixX * iCountFixY * iCountFixZ) > 5000 Then
                    strErrorMsg = "生成的库位数量超过5000，请检查是否正确!"
                    Return 0
                End If
            End If

        Else
            If (iCountFixX * iCountFixY) > 2000 Then
                strErrorMsg = "生成的库位数量超过2000，请检查是否正确!"
                Return 0
            End If
        End If

        strSQL1 = ""
        Dim strWhCode As String = "" '库位分类编号
        Dim strLCCode As String = "" '库位分类编号
        objLC.SetService(G_objService)
        If lMyLocationType = 0 Then
            For lx As Integer = 1 To iCountFixX
                For ly As Integer = 1 To iCountFixY
                    For lz As Integer = 1 To iCountFixZ
                        ' ClearData resets every field on the shared instance to its defaults
                        ' before each location, so nothing carries over from the previous one.
                        objLC.ClearData()
                        objLC.ValidFlag = lMyValidFlag
                        objLC.WareHouseNo = strMyWareHouseNo
                        objLC.FatherNo = strMyRegionCode
                        objLC.LocationType = lMyLocationType
                        objLC.LCStatus = lMyLCStatus
                        ' The prefix is rebuilt from the arguments on every pass. Without this,
                        ' the code appended on the previous pass would stay in the prefix.
                        If strMyWHCode.Length > 0 Then strWhCode = strMyWHCode Else strWhCode = ""
                        If strMyRegionCode.Length > 0 Then
                            If strWhCode.Length > 0 Then strWhCode = strWhCode & "-" & strMyRegionCode Else strWhCode = strMyRegionCode
                        End If
                        ' The offset passed to SB_AddStringCount is the zero-based loop index, 0
                        ' on the first pass of each axis.
                        objLC.LCLocation = G_objService.SB_AddStringCount(strXFrom, lx - 1)
                        objLC.LCFloor = G_objService.SB_AddStringCount(strYFrom, ly - 1)
                        objLC.LCColumn = G_objService.SB_AddStringCount(strZFrom, lz - 1)
                        strLCCode = objLC.LCLocation
                        ' A floor or column value of exactly A is left out of the code. For
                        ' example, LCLocation 01, LCFloor A and LCColumn B give 01-B, and with
                        ' warehouse code W1 and region R2 the LocationNo becomes W1-R2-01-B.
                        If objLC.LCFloor = "A" Then '1#"-"A" 不要
                        Else
                            strLCCode = strLCCode & "-" & objLC.LCFloor
                        End If
                        If objLC.LCColumn = "A" Then
                        Else
                            strLCCode = strLCCode & "-" & objLC.LCColumn
                        End If
                        If strWhCode.Length > 0 Then '仓库编号+库区编号+库位编号
                            strWhCode = strWhCode & "-" & strLCCode
                        Else '库位编号
                            strWhCode = strLCCode
                        End If
                        ' Bar code, standard code and both names all copy the full number, while
                        ' RemberCode keeps only the short code, such as 01-B.
                        objLC.LocationNo = strWhCode
                        objLC.BarCode = objLC.LocationNo
                        objLC.StandarCode = objLC.LocationNo
                        objLC.LocationNameC = objLC.LocationNo
                        objLC.LocationNameE = objLC.LocationNo
                        objLC.RemberCode = strLCCode '记忆码就是库位编码
                        objLC.MakingDate = Now()
                        objLC.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        ' Rows are only collected as SQL here. Unlike SaveToDB, generated numbers
                        ' are not checked with SubCheckKeyExist.
                        strSQL1 = strSQL1 & objLC.GetInsertSQL() & ";"
                        lCreateLCCount += 1
                    Next
                Next
            Next
        Else
            ' Non-rack types build one location per X/Y pair with no column part; for example, 01
            ' and floor 2 give 01-2, and floor A gives just 01.
            For lx As Integer = 1 To iCountFixX
                For ly As Integer = 1 To iCountFixY
                    objLC.ClearData()
                    objLC.ValidFlag = lMyValidFlag
                    objLC.WareHouseNo = strMyWareHouseNo
                    objLC.FatherNo = strMyRegionCode
                    objLC.LocationType = lMyLocationType
                    objLC.LCStatus = lMyLCStatus
                    If strMyWHCode.Length > 0 Then strWhCode = strMyWHCode Else strWhCode = ""
                    If strMyRegionCode.Length > 0 Then
                        If strWhCode.Length > 0 Then strWhCode = strWhCode & "-" & strMyRegionCode Else strWhCode = strMyRegionCode
                    End If
                    objLC.LCLocation = G_objService.SB_AddStringCount(strXFrom, lx - 1)
                    objLC.LCFloor = G_objService.SB_AddStringCount(strYFrom, ly - 1)

                    strLCCode = objLC.LCLocation
                    ' The same rule as for racks: a floor of A is left out of the code.
                    If objLC.LCFloor = "A" Then '1#"-"A" 不要
                    Else
                        strLCCode = strLCCode & "-" & objLC.LCFloor
                    End If

                    If strWhCode.Length > 0 Then '仓库编号+库区编号+库位编号
                        strWhCode = strWhCode & "-" & strLCCode
                    Else '库位编号
                        strWhCode = strLCCode
                    End If
                    objLC.LocationNo = strWhCode
                    objLC.BarCode = objLC.LocationNo
                    objLC.StandarCode = objLC.LocationNo
                    objLC.LocationNameC = objLC.LocationNo
                    objLC.LocationNameE = objLC.LocationNo
                    objLC.RemberCode = strLCCode '记忆码就是库位编码
                    objLC.MakingDate = Now()
                    objLC.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    strSQL1 = strSQL1 & objLC.GetInsertSQL() & ";"
                    lCreateLCCount += 1
                Next
            Next
        End If
        ' All generated inserts run in one call. On failure the function returns 0, and the count
        ' built so far is not returned.
        If strSQL1.Length > 0 Then
            If G_objService.DB_ExecUpdateSQL(strSQL1) = False Then
                strErrorMsg = "新增数据错误!"
                Return 0
            End If
        End If
        ' Returns the number of INSERT statements built, which equals X x Y, times Z for racks,
        ' once the batch call has succeeded.
        Return lCreateLCCount
    End Function

End Class
