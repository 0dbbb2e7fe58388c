' Holds one row of the MTLocation table as an in-memory record, with one private field and one
' property per column, and moves it to and from the database through G_objService. The status in
' lObjStatus drives saving. A new or cleared object is SysObj_Empty, LoadFromDB sets SysObj_Read,
' and any setter that really changes a value turns Read into SysObj_Update. SaveToDB then inserts
' for Empty, updates for Update and writes nothing for Read. SetService must succeed before any
' database method, since every query here goes through G_objService. MakeLocationOccupy and the
' two MakeLocationRelease overloads change a location's pallet and status columns directly in the
' database and write a log entry through SysAccLog.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports Fennoza.CalvoBex
Imports Fennoza.SysFormItm
Imports Fennoza.SysFormItmBase
Imports Fennoza.AWSysPrevlige

''' <summary>
''' The instance is reusable: ClearData, a failed load or a successful delete resets every field, so
''' one object can be loaded, edited, saved and loaded again in turn.
''' </summary>
Public Class MTLocation
    Inherits SysBaseCargo

    ''' <summary>
    ''' Save state of the record. SaveToDB succeeds only for SysObj_Empty, SysObj_Update and
    ''' SysObj_Read; SysObj_Create or any other value makes it fail with a state error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text for the caller. Error handlers append to it rather than replace it, so text from
    ''' an earlier failure stays in front unless a method assigns a fresh message first.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. Loads, updates and existence checks all key on it, and an empty
    ''' value at insert time is replaced by a generated number.
    ''' </summary>
    Private strLocationNo As String
    Private strLocationNameC As String
    Private strLocationNameE As String
    Private strRemberCode As String
    Private lValidFlag As Int32
    Private lDeleteFlag As Int32
    Private strNote As String
    Private lSubLevel As Int32
    Private strFatherNo As String
    Private lLocationType As Int32
    Private strWareHouseNo As String
    Private strStandarCode As String
    Private strLCRegion As String
    Private strLCLocation As String
    Private strLCFloor As String
    ''' <summary>
    ''' PalletID, PrePalletID and FixPackageID start at -1 after ClearData, whereas the other
    ''' numeric fields start at 0 or 1.
    ''' </summary>
    Private lPalletID As Int32
    Private lPrePalletID As Int32
    Private lLocationClass As Int32
    Private lMixCargoFlag As Int32
    Private strFixCargoNo As String
    Private lFixPackageID As Int32
    Private dLCVolumn As Double
    Private dLCWeight As Double
    Private strLineOut As String
    Private strLineCheck As String
    Private lLCStatus As Int32
    Private strBarCode As String
    Private strSectionNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' MakingDate and LCLockDate default to 1900-01-01, so GetInsertSQL and GetUpdateSQL always
    ''' have a date to format.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String
    Private strRalateLocationNo As String
    Private cLocationLength As Decimal
    Private cLocationWidth As Decimal
    Private cLocationHeight As Decimal
    Private dLCTop As Double
    Private dLCLeft As Double
    Private dLCLen As Double
    Private dLCWid As Double
    Private dtLCLockDate As Date
    Private strCargoNoY As String
    Private strCargoNoN As String
    Private lLCInnerType As Int32
    Private lMixOrderFlag As Int32
    Private strCustomerNo As String
    Private lMixPalletFlag As Int32
    Private strLCColumn As String
    Private lLCTemType As Int32
    Private lCargoType As Int32


    ''' <summary>
    ''' A new instance carries the ClearData defaults and SysObj_Empty, so saving it without loading
    ''' first inserts a new row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the given service only when DB_IsConnect reports a connection. Otherwise it returns
    ''' False and G_objService keeps whatever it held before. Call this before LoadFromDB, SaveToDB,
    ''' Delete or the occupy and release methods.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Lets callers force a state. Setting SysObj_Empty after a load makes the next
            ' SaveToDB insert instead of update. Setting SysObj_Read drops a pending change, so
            ' SaveToDB then returns True without writing.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Read this after any method returns False. Some failures, such as LoadFromDB with no
            ' key at all, add nothing to it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '库位编号
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal value As String)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so renaming a
            ' loaded record keeps it at SysObj_Read and SaveToDB writes nothing. In SysObj_Update
            ' state the new number becomes the WHERE key of GetUpdateSQL, so the update targets
            ' that row instead of the loaded one.
            strLocationNo = value
        End Set
    End Property
    '库位名称C
    Public Property LocationNameC() As String
        Get
            LocationNameC = strLocationNameC
        End Get
        Set(ByVal value As String)
            ' Pattern shared by the setters below: the field is written and the record marked
            ' changed only when the new value differs, so assigning an equal value to a
            ' SysObj_Read record keeps SaveToDB a no-op. VB string comparison treats Nothing and
            ' an empty string as equal, so swapping one for the other marks no change.
            If strLocationNameC <> value Then
                strLocationNameC = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位名称E
    Public Property LocationNameE() As String
        Get
            LocationNameE = strLocationNameE
        End Get
        Set(ByVal value As String)
            If strLocationNameE <> value Then
                strLocationNameE = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '助记码
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal value As String)
            If strRemberCode <> value Then
                strRemberCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '有效标志
    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Int32)
            If lValidFlag <> value Then
                lValidFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '删除标志
    Public Property DeleteFlag() As Int32
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal value As Int32)
            If lDeleteFlag <> value Then
                lDeleteFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '备注
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal value As String)
            If strNote <> value Then
                strNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '级别码
    Public Property SubLevel() As Int32
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal value As Int32)
            If lSubLevel <> value Then
                lSubLevel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '直接上级编号
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal value As String)
            If strFatherNo <> value Then
                strFatherNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位属性
    Public Property LocationType() As Int32
        Get
            LocationType = lLocationType
        End Get
        Set(ByVal value As Int32)
            If lLocationType <> value Then
                lLocationType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属仓库
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal value As String)
            If strWareHouseNo <> value Then
                strWareHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '标准编码
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal value As String)
            If strStandarCode <> value Then
                strStandarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属库区
    Public Property LCRegion() As String
        Get
            LCRegion = strLCRegion
        End Get
        Set(ByVal value As String)
            If strLCRegion <> value Then
                strLCRegion = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属巷道
    Public Property LCLocation() As String
        Get
            LCLocation = strLCLocation
        End Get
        Set(ByVal value As String)
            If strLCLocation <> value Then
                strLCLocation = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属层
    Public Property LCFloor() As String
        Get
            LCFloor = strLCFloor
        End Get
        Set(ByVal value As String)
            If strLCFloor <> value Then
                strLCFloor = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '主托盘
    Public Property PalletID() As Int32
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal value As Int32)
            ' MakeLocationOccupy writes PalletID and PrePalletID directly in the table, so values
            ' held here can lag behind the database until LoadFromDB runs again.
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '前主托盘
    Public Property PrePalletID() As Int32
        Get
            PrePalletID = lPrePalletID
        End Get
        Set(ByVal value As Int32)
            If lPrePalletID <> value Then
                lPrePalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位等级
    Public Property LocationClass() As Int32
        Get
            LocationClass = lLocationClass
        End Get
        Set(ByVal value As Int32)
            If lLocationClass <> value Then
                lLocationClass = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '是否混放
    Public Property MixCargoFlag() As Int32
        Get
            MixCargoFlag = lMixCargoFlag
        End Get
        Set(ByVal value As Int32)
            If lMixCargoFlag <> value Then
                lMixCargoFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '定放货品
    Public Property FixCargoNo() As String
        Get
            FixCargoNo = strFixCargoNo
        End Get
        Set(ByVal value As String)
            If strFixCargoNo <> value Then
                strFixCargoNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '定放包装ID
    Public Property FixPackageID() As Int32
        Get
            FixPackageID = lFixPackageID
        End Get
        Set(ByVal value As Int32)
            If lFixPackageID <> value Then
                lFixPackageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位容积
    Public Property LCVolumn() As Double
        Get
            LCVolumn = dLCVolumn
        End Get
        Set(ByVal value As Double)
            ' The comparison on Double is exact, so a value that differs only in its last digits
            ' still marks the record changed.
            If dLCVolumn <> value Then
                dLCVolumn = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位承重
    Public Property LCWeight() As Double
        Get
            LCWeight = dLCWeight
        End Get
        Set(ByVal value As Double)
            If dLCWeight <> value Then
                dLCWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '出货线别
    Public Property LineOut() As String
        Get
            LineOut = strLineOut
        End Get
        Set(ByVal value As String)
            If strLineOut <> value Then
                strLineOut = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '盘点线别
    Public Property LineCheck() As String
        Get
            LineCheck = strLineCheck
        End Get
        Set(ByVal value As String)
            If strLineCheck <> value Then
                strLineCheck = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位状态
    Public Property LCStatus() As Int32
        Get
            LCStatus = lLCStatus
        End Get
        Set(ByVal value As Int32)
            ' MakeLocationOccupy sets this column to 1 and MakeLocationRelease sets it to 0
            ' directly in the database; neither goes through this property.
            If lLCStatus <> value Then
                lLCStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '条码
    Public Property BarCode() As String
        Get
            BarCode = strBarCode
        End Get
        Set(ByVal value As String)
            If strBarCode <> value Then
                strBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属部门1
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属部门2
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '建档日期
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '建档人员
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属班组
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal value As String)
            If strClassNo <> value Then
                strClassNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '关联库位编号
    Public Property RalateLocationNo() As String
        Get
            RalateLocationNo = strRalateLocationNo
        End Get
        Set(ByVal value As String)
            If strRalateLocationNo <> value Then
                strRalateLocationNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位长度
    Public Property LocationLength() As Decimal
        Get
            LocationLength = cLocationLength
        End Get
        Set(ByVal value As Decimal)
            ' The three Decimal dimensions are stored apart from the Double layout values LCTop,
            ' LCLeft, LCLen and LCWid; no value in this class is computed from another.
            If cLocationLength <> value Then
                cLocationLength = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位宽度
    Public Property LocationWidth() As Decimal
        Get
            LocationWidth = cLocationWidth
        End Get
        Set(ByVal value As Decimal)
            If cLocationWidth <> value Then
                cLocationWidth = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位高度
    Public Property LocationHeight() As Decimal
        Get
            LocationHeight = cLocationHeight
        End Get
        Set(ByVal value As Decimal)
            If cLocationHeight <> value Then
                cLocationHeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位位置:上
    Public Property LCTop() As Double
        Get
            LCTop = dLCTop
        End Get
        Set(ByVal value As Double)
            If dLCTop <> value Then
                dLCTop = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位位置:左
    Public Property LCLeft() As Double
        Get
            LCLeft = dLCLeft
        End Get
        Set(ByVal value As Double)
            If dLCLeft <> value Then
                dLCLeft = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位位置:宽
    Public Property LCLen() As Double
        Get
            LCLen = dLCLen
        End Get
        Set(ByVal value As Double)
            If dLCLen <> value Then
                dLCLen = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位位置:高
    Public Property LCWid() As Double
        Get
            LCWid = dLCWid
        End Get
        Set(ByVal value As Double)
            If dLCWid <> value Then
                dLCWid = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位锁定日期
    Public Property LCLockDate() As Date
        Get
            LCLockDate = dtLCLockDate
        End Get
        Set(ByVal value As Date)
            If dtLCLockDate <> value Then
                dtLCLockDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '可放货品属性
    Public Property CargoNoY() As String
        Get
            CargoNoY = strCargoNoY
        End Get
        Set(ByVal value As String)
            If strCargoNoY <> value Then
                strCargoNoY = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '不可放货品属性
    Public Property CargoNoN() As String
        Get
            CargoNoN = strCargoNoN
        End Get
        Set(ByVal value As String)
            If strCargoNoN <> value Then
                strCargoNoN = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '库位内单分类
    Public Property LCInnerType() As Int32
        Get
            LCInnerType = lLCInnerType
        End Get
        Set(ByVal value As Int32)
            If lLCInnerType <> value Then
                lLCInnerType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '是否单内混放
    Public Property MixOrderFlag() As Int32
        Get
            MixOrderFlag = lMixOrderFlag
        End Get
        Set(ByVal value As Int32)
            If lMixOrderFlag <> value Then
                lMixOrderFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '专属客户
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '是否允许客户混放
    Public Property MixPalletFlag() As Int32
        Get
            MixPalletFlag = lMixPalletFlag
        End Get
        Set(ByVal value As Int32)
            If lMixPalletFlag <> value Then
                lMixPalletFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '所属列
    Public Property LCColumn() As String
        Get
            LCColumn = strLCColumn
        End Get
        Set(ByVal value As String)
            If strLCColumn <> value Then
                strLCColumn = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCTemType() As Int32
        Get
            Return lLCTemType
        End Get
        Set(ByVal value As Int32)
            If lLCTemType <> value Then
                lLCTemType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '库位货品分类：1--良品库位 2--不良品库位
    Public Property CargoType() As Int32
        Get
            CargoType = lCargoType
        End Get
        Set(ByVal value As Int32)
            ' ClearData sets 0, which is neither of the two values listed above, so a new record
            ' carries neither class until this is set.
            If lCargoType <> value Then
                lCargoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills every field from the row whose LocationNo is strKey, or the object's own LocationNo
    ''' when strKey is empty. If both are empty it returns False without touching ErrorMessage. On
    ''' success the status becomes SysObj_Read. A missing row, a lost connection or a runtime error
    ''' all jump to ErrorHandle, which wipes the object through ClearData, LocationNo included.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim strMySQL As String

        On Error GoTo ErrorHandle
        If strKey = "" Then
            strKey = strLocationNo
        End If
        If strKey = "" Then
            Return False
        End If

        LoadFromDB = False
        ' The connection is tested on each call, not only once in SetService.
        If (G_objService.DB_IsConnect() = True) Then
            If (LoadDataFromDB(strKey) = False) Then
                GoTo ErrorHandle
            End If
            strLocationNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Reached only after a successful load. On failure, ClearData in the handler sets
        ' SysObj_Empty instead, so a failed load followed by SaveToDB would attempt an insert.
        lObjStatus = SysObjStatusConstants.SysObj_Read

        Exit Function
ErrorHandle:
        ' ClearData runs before the message is built, so the object never keeps a half-filled row
        ' from LoadDataFromDB. ClearData leaves strErrorMsg alone, so the message survives.
        ClearData()
        ' Appends the text of any pending runtime error after whatever message the failing step
        ' already set.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Finds a location with ValidFlag=1 and the given barcode, then loads it through LoadFromDB.
    ''' If several valid rows share the barcode, ORDER BY LocationNo DESC picks the highest number:
    ''' with rows L001 and L002 on the same barcode, L002 is loaded. Rows with any other ValidFlag
    ''' are never found.
    ''' </summary>
    Public Function LoadFromDBByBarCode(ByVal strBarCode As String) As Boolean
        Dim SPStorage As Recordset
        Dim strMySQL As String
        If strBarCode.Length = 0 Then
            strErrorMsg = "库位条码不能为空!"
            Return False
        End If
        ' The barcode passes through SB_FormatSQLString before being quoted into the WHERE clause,
        ' like every string value this class puts into SQL.
        strMySQL = "Select LocationNo From MTLocation Where ValidFlag=1 And BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "' Order By LocationNo DESC"
        SPStorage = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If SPStorage.EOF = False Then
            ' Delegating to LoadFromDB gives the same status handling and failure behaviour as a
            ' load by number, including ClearData on failure.
            Return LoadFromDB(G_objService.SB_MyTrim(SPStorage.Fields("LocationNo").Value))
        Else
            ' On this path the fields keep whatever they held before; only LoadFromDB's failure
            ' path clears them.
            strErrorMsg = "未找到条码为" & strBarCode & "的库位!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record. On success the fields hold the row's values but
    ''' the status is SysObj_Empty, so SaveToDB inserts. Because strLocationNo still holds the
    ''' source number, SaveToDB's existence check rejects that insert unless the caller first
    ''' assigns a new LocationNo, or an empty one so that a number is generated.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        ' Val parses only a leading number. A key such as "-3" therefore falls back to the
        ' object's own number, while a key such as "A01" parses to 0 and goes through unchanged.
        If Val(strKey) < 0 Then
            strKey = strLocationNo
        End If
        If Val(strKey) < 0 Then
            CopyFromDB = False
        Else
            ' When the requested key is the record already loaded, no query runs: the loaded
            ' values are reused and only the status is reset.
            If strKey = strLocationNo And lObjStatus = SysObjStatusConstants.SysObj_Read Then
                lObjStatus = SysObjStatusConstants.SysObj_Empty
                CopyFromDB = True
            ElseIf LoadFromDB(strKey) = True Then
                lObjStatus = SysObjStatusConstants.SysObj_Empty
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the SQL from lObjStatus: SysObj_Empty inserts, SysObj_Update updates the row keyed
    ''' by strLocationNo, SysObj_Read returns True without writing, and any other status fails.
    ''' After a successful write the status is SysObj_Read, so a second call without changes writes
    ''' nothing. A failed write leaves the status as it was, so the call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strMySQL As String
        Dim lngErrNo As Long
        Dim strErrMsg As String
        On Error GoTo ErrorHandle

        SaveToDB = False
        '如果数据库联结是好的
        If (G_objService.DB_IsConnect() = True) Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObj_Empty
                    If strLocationNo.Length = 0 Then
                        ' An empty number is filled from SB_GetNextIndex, passing the two field
                        ' names MT_GetMaintainFieldName returns for WMS_LOCNO together with "" and
                        ' "001". The generated number stays in strLocationNo even if the insert
                        ' later fails, so a retry reuses it instead of requesting another.
                        strLocationNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.WMS_LOCNO, 0), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.WMS_LOCNO, 1), "", "001")
                    End If
                    ' An insert with a number that already exists is refused before any SQL runs.
                    ' This is also what stops a CopyFromDB copy that kept its source number.
                    If SubCheckKeyExist(strLocationNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    strMySQL = GetInsertSQL()
                    If (G_objService.DB_ExecUpdateSQL(strMySQL, False) = True) Then
                        lObjStatus = SysObjStatusConstants.SysObj_Read
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Only changes made through the property setters move a loaded record into this
                ' case. Changes made by MakeLocationOccupy or MakeLocationRelease never do, and
                ' this UPDATE overwrites those columns with the values held here.
                Case SysObjStatusConstants.SysObj_Update
                    strMySQL = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strMySQL, False) = True) Then
                        lObjStatus = SysObjStatusConstants.SysObj_Read
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.SysObj_Read
                    'already saved
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row named by strKey, not the object's own number; with the default empty key,
    ''' SubCheckDelete refuses. A row is deleted only when no WMSPallet row names the location.
    ''' After a successful delete, ClearData empties this object even when strKey named a different
    ''' row from the one it held.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strMySQL As String = ""

        On Error GoTo ErrorHandle
        If strKey.Length < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If (G_objService.DB_IsConnect() = True) Then
            If Not SubCheckDelete(strKey) Then
                Return False
            End If

            ' strMySQL starts empty, so the statement sent is just this DELETE.
            strMySQL = strMySQL & "Delete MTLocation Where LocationNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strMySQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObj_Empty
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' ClearData runs only on the success path; after a failure the object keeps its fields and
        ' status.
        ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with SELECT * and copies each column into its field by name, bypassing the
    ''' setters so that LoadFromDB can set the status. Strings pass through SB_MyTrim, numbers
    ''' through SB_MyVal and dates through DB_MyDate. Returns False with no message when no row
    ''' matches. A runtime error part way through, such as a missing column name, returns False with
    ''' the error text and leaves earlier fields already overwritten; LoadFromDB then clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim strMySQL As String
        Dim SPStorage As Recordset
        On Error GoTo ErrorHandle
        strMySQL = "Select * From MTLocation Where LocationNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
        SPStorage = G_objService.DB_ExecSelectSQL(strMySQL, False)
        ' The recordset is closed on both exits; the no-row exit closes it here before leaving.
        If SPStorage.EOF = True Then
            LoadDataFromDB = False
            SPStorage.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' The key is stored as it was passed in, not as read back from the row.
        strLocationNo = strKey
        strLocationNameC = G_objService.SB_MyTrim(SPStorage.Fields("LocationNameC").Value)
        strLocationNameE = G_objService.SB_MyTrim(SPStorage.Fields("LocationNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(SPStorage.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(SPStorage.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(SPStorage.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(SPStorage.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(SPStorage.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(SPStorage.Fields("FatherNo").Value)
        lLocationType = G_objService.SB_MyVal(SPStorage.Fields("LocationType").Value)
        strWareHouseNo = G_objService.SB_MyTrim(SPStorage.Fields("WareHouseNo").Value)
        strStandarCode = G_objService.SB_MyTrim(SPStorage.Fields("StandarCode").Value)
        strLCRegion = G_objService.SB_MyTrim(SPStorage.Fields("LCRegion").Value)
        strLCLocation = G_objService.SB_MyTrim(SPStorage.Fields("LCLocation").Value)
        strLCFloor = G_objService.SB_MyTrim(SPStorage.Fields("LCFloor").Value)
        lPalletID = G_objService.SB_MyVal(SPStorage.Fields("PalletID").Value)
        lPrePalletID = G_objService.SB_MyVal(SPStorage.Fields("PrePalletID").Value)
        lLocationClass = G_objService.SB_MyVal(SPStorage.Fields("LocationClass").Value)
        lMixCargoFlag = G_objService.SB_MyVal(SPStorage.Fields("MixCargoFlag").Value)
        strFixCargoNo = G_objService.SB_MyTrim(SPStorage.Fields("FixCargoNo").Value)
        lFixPackageID = G_objService.SB_MyVal(SPStorage.Fields("FixPackageID").Value)
        dLCVolumn = G_objService.SB_MyVal(SPStorage.Fields("LCVolumn").Value)
        dLCWeight = G_objService.SB_MyVal(SPStorage.Fields("LCWeight").Value)
        strLineOut = G_objService.SB_MyTrim(SPStorage.Fields("LineOut").Value)
        strLineCheck = G_objService.SB_MyTrim(SPStorage.Fields("LineCheck").Value)
        lLCStatus = G_objService.SB_MyVal(SPStorage.Fields("LCStatus").Value)
        strBarCode = G_objService.SB_MyTrim(SPStorage.Fields("BarCode").Value)
        strSectionNo = G_objService.SB_MyTrim(SPStorage.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(SPStorage.Fields("DepartmentNo").Value)
        dtMakingDate = G_objService.DB_MyDate(SPStorage.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(SPStorage.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(SPStorage.Fields("ClassNo").Value)
        strRalateLocationNo = G_objService.SB_MyTrim(SPStorage.Fields("RalateLocationNo").Value)
        ' SB_MyVal's result is converted to Decimal for the three dimensions and to Double or
        ' Int32 elsewhere, following each field's declared type.
        cLocationLength = G_objService.SB_MyVal(SPStorage.Fields("LocationLength").Value)
        cLocationWidth = G_objService.SB_MyVal(SPStorage.Fields("LocationWidth").Value)
        cLocationHeight = G_objService.SB_MyVal(SPStorage.Fields("LocationHeight").Value)
        dLCTop = G_objService.SB_MyVal(SPStorage.Fields("LCTop").Value)
        dLCLeft = G_objService.SB_MyVal(SPStorage.Fields("LCLeft").Value)
        dLCLen = G_objService.SB_MyVal(SPStorage.Fields("LCLen").Value)
        dLCWid = G_objService.SB_MyVal(SPStorage.Fields("LCWid").Value)
        dtLCLockDate = G_objService.DB_MyDate(SPStorage.Fields("LCLockDate").Value)
        strCargoNoY = G_objService.SB_MyTrim(SPStorage.Fields("CargoNoY").Value)
        strCargoNoN = G_objService.SB_MyTrim(SPStorage.Fields("CargoNoN").Value)
        lLCInnerType = G_objService.SB_MyVal(SPStorage.Fields("LCInnerType").Value)
        lMixOrderFlag = G_objService.SB_MyVal(SPStorage.Fields("MixOrderFlag").Value)
        strCustomerNo = G_objService.SB_MyTrim(SPStorage.Fields("CustomerNo").Value)
        lMixPalletFlag = G_objService.SB_MyVal(SPStorage.Fields("MixPalletFlag").Value)
        strLCColumn = G_objService.SB_MyTrim(SPStorage.Fields("LCColumn").Value)
        lLCTemType = G_objService.SB_MyVal(SPStorage.Fields("LCTemType").Value)
        lCargoType = G_objService.SB_MyVal(SPStorage.Fields("CargoType").Value)

        SPStorage.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only when it exists and is still open, since the error may have
        ' come before the query returned or after the normal close.
        If Not SPStorage Is Nothing AndAlso SPStorage.State = ADODB.ObjectStateEnum.adStateOpen Then SPStorage.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites all 49 non-key columns from the fields, whether or not each
    ''' changed, and keys it on strLocationNo. String fields pass through SB_FormatSQLString inside
    ''' single quotes, numbers are concatenated bare, and the two dates are formatted as yyyy-MM-dd
    ''' HH:mm:ss, so the default date is written as 1900-01-01 00:00:00.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strMySQL As String = "Update MTLocation Set "
        strMySQL = strMySQL & "LocationNameC='" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strMySQL = strMySQL & "LocationNameE='" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strMySQL = strMySQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strMySQL = strMySQL & "ValidFlag=" & lValidFlag & ","
        strMySQL = strMySQL & "DeleteFlag=" & lDeleteFlag & ","
        strMySQL = strMySQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strMySQL = strMySQL & "SubLevel=" & lSubLevel & ","
        strMySQL = strMySQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strMySQL = strMySQL & "LocationType=" & lLocationType & ","
        strMySQL = strMySQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strMySQL = strMySQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strMySQL = strMySQL & "LCRegion='" & G_objService.SB_FormatSQLString(strLCRegion) & "',"
        strMySQL = strMySQL & "LCLocation='" & G_objService.SB_FormatSQLString(strLCLocation) & "',"
        strMySQL = strMySQL & "LCFloor='" & G_objService.SB_FormatSQLString(strLCFloor) & "',"
        strMySQL = strMySQL & "PalletID=" & lPalletID & ","
        strMySQL = strMySQL & "PrePalletID=" & lPrePalletID & ","
        strMySQL = strMySQL & "LocationClass=" & lLocationClass & ","
        strMySQL = strMySQL & "MixCargoFlag=" & lMixCargoFlag & ","
        strMySQL = strMySQL & "FixCargoNo='" & G_objService.SB_FormatSQLString(strFixCargoNo) & "',"
        strMySQL = strMySQL & "FixPackageID=" & lFixPackageID & ","
        strMySQL = strMySQL & "LCVolumn=" & dLCVolumn & ","
        strMySQL = strMySQL & "LCWeight=" & dLCWeight & ","
        strMySQL = strMySQL & "LineOut='" & G_objService.SB_FormatSQLString(strLineOut) & "',"
        strMySQL = strMySQL & "LineCheck='" & G_objService.SB_FormatSQLString(strLineCheck) & "',"
        strMySQL = strMySQL & "LCStatus=" & lLCStatus & ","
        strMySQL = strMySQL & "BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strMySQL = strMySQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strMySQL = strMySQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strMySQL = strMySQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strMySQL = strMySQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strMySQL = strMySQL & "RalateLocationNo='" & G_objService.SB_FormatSQLString(strRalateLocationNo) & "',"
        strMySQL = strMySQL & "LocationLength=" & cLocationLength & ","
        strMySQL = strMySQL & "LocationWidth=" & cLocationWidth & ","
        strMySQL = strMySQL & "LocationHeight=" & cLocationHeight & ","
        strMySQL = strMySQL & "LCTop=" & dLCTop & ","
        strMySQL = strMySQL & "LCLeft=" & dLCLeft & ","
        strMySQL = strMySQL & "LCLen=" & dLCLen & ","
        strMySQL = strMySQL & "LCWid=" & dLCWid & ","
        strMySQL = strMySQL & "LCLockDate='" & Format(dtLCLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "CargoNoY='" & G_objService.SB_FormatSQLString(strCargoNoY) & "',"
        strMySQL = strMySQL & "CargoNoN='" & G_objService.SB_FormatSQLString(strCargoNoN) & "',"
        strMySQL = strMySQL & "LCInnerType=" & lLCInnerType & ","
        strMySQL = strMySQL & "MixOrderFlag=" & lMixOrderFlag & ","
        strMySQL = strMySQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strMySQL = strMySQL & "MixPalletFlag=" & lMixPalletFlag & ","
        strMySQL = strMySQL & "LCColumn='" & G_objService.SB_FormatSQLString(strLCColumn) & "',"
        strMySQL = strMySQL & "LCTemType=" & lLCTemType & ","
        ' The last column has no trailing comma; a column added after it needs one placed here.
        strMySQL = strMySQL & "CargoType=" & lCargoType & ""
        strMySQL = strMySQL & " Where LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "'"
        GetUpdateSQL = strMySQL
    End Function

    ''' <summary>
    ''' Builds one INSERT that names all 50 columns, then a VALUES list in the same order. The two
    ''' lists are matched only by position, so a new column must go at the same place in both, as
    ''' well as in LoadDataFromDB and GetUpdateSQL. Quoting and date formatting follow GetUpdateSQL,
    ''' and LocationNo is the one column written here that GetUpdateSQL never writes.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strMySQL As String
        strMySQL = "Insert Into MTLocation ("
        strMySQL = strMySQL & "LocationNo,"
        strMySQL = strMySQL & "LocationNameC,"
        strMySQL = strMySQL & "LocationNameE,"
        strMySQL = strMySQL & "RemberCode,"
        strMySQL = strMySQL & "ValidFlag,"
        strMySQL = strMySQL & "DeleteFlag,"
        strMySQL = strMySQL & "Note,"
        strMySQL = strMySQL & "SubLevel,"
        strMySQL = strMySQL & "FatherNo,"
        strMySQL = strMySQL & "LocationType,"
        strMySQL = strMySQL & "WareHouseNo,"
        strMySQL = strMySQL & "StandarCode,"
        strMySQL = strMySQL & "LCRegion,"
        strMySQL = strMySQL & "LCLocation,"
        strMySQL = strMySQL & "LCFloor,"
        strMySQL = strMySQL & "PalletID,"
        strMySQL = strMySQL & "PrePalletID,"
        strMySQL = strMySQL & "LocationClass,"
        strMySQL = strMySQL & "MixCargoFlag,"
        strMySQL = strMySQL & "FixCargoNo,"
        strMySQL = strMySQL & "FixPackageID,"
        strMySQL = strMySQL & "LCVolumn,"
        strMySQL = strMySQL & "LCWeight,"
        strMySQL = strMySQL & "LineOut,"
        strMySQL = strMySQL & "LineCheck,"
        strMySQL = strMySQL & "LCStatus,"
        strMySQL = strMySQL & "BarCode,"
        strMySQL = strMySQL & "SectionNo,"
        strMySQL = strMySQL & "DepartmentNo,"
        strMySQL = strMySQL & "MakingDate,"
        strMySQL = strMySQL & "MakingPersonNo,"
        strMySQL = strMySQL & "ClassNo,"
        strMySQL = strMySQL & "RalateLocationNo,"
        strMySQL = strMySQL & "LocationLength,"
        strMySQL = strMySQL & "LocationWidth,"
        strMySQL = strMySQL & "LocationHeight,"
        strMySQL = strMySQL & "LCTop,"
        strMySQL = strMySQL & "LCLeft,"
        strMySQL = strMySQL & "LCLen,"
        strMySQL = strMySQL & "LCWid,"
        strMySQL = strMySQL & "LCLockDate,"
        strMySQL = strMySQL & "CargoNoY,"
        strMySQL = strMySQL & "CargoNoN,"
        strMySQL = strMySQL & "LCInnerType,"
        strMySQL = strMySQL & "MixOrderFlag,"
        strMySQL = strMySQL & "CustomerNo,"
        strMySQL = strMySQL & "MixPalletFlag,"
        strMySQL = strMySQL & "LCColumn,"
        strMySQL = strMySQL & "LCTemType,"
        strMySQL = strMySQL & "CargoType"
        strMySQL = strMySQL & ") Values("
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLocationNameC) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLocationNameE) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strMySQL = strMySQL & "" & lValidFlag & ","
        strMySQL = strMySQL & "" & lDeleteFlag & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strMySQL = strMySQL & "" & lSubLevel & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strMySQL = strMySQL & "" & lLocationType & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLCRegion) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLCLocation) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLCFloor) & "',"
        strMySQL = strMySQL & "" & lPalletID & ","
        strMySQL = strMySQL & "" & lPrePalletID & ","
        strMySQL = strMySQL & "" & lLocationClass & ","
        strMySQL = strMySQL & "" & lMixCargoFlag & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFixCargoNo) & "',"
        strMySQL = strMySQL & "" & lFixPackageID & ","
        strMySQL = strMySQL & "" & dLCVolumn & ","
        strMySQL = strMySQL & "" & dLCWeight & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLineOut) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLineCheck) & "',"
        strMySQL = strMySQL & "" & lLCStatus & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strMySQL = strMySQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strRalateLocationNo) & "',"
        strMySQL = strMySQL & "" & cLocationLength & ","
        strMySQL = strMySQL & "" & cLocationWidth & ","
        strMySQL = strMySQL & "" & cLocationHeight & ","
        strMySQL = strMySQL & "" & dLCTop & ","
        strMySQL = strMySQL & "" & dLCLeft & ","
        strMySQL = strMySQL & "" & dLCLen & ","
        strMySQL = strMySQL & "" & dLCWid & ","
        strMySQL = strMySQL & "'" & Format(dtLCLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strCargoNoY) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strCargoNoN) & "',"
        strMySQL = strMySQL & "" & lLCInnerType & ","
        strMySQL = strMySQL & "" & lMixOrderFlag & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strMySQL = strMySQL & "" & lMixPalletFlag & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strLCColumn) & "',"
        strMySQL = strMySQL & "" & lLCTemType & ","
        strMySQL = strMySQL & "" & lCargoType & ""

        strMySQL = strMySQL & ")"
        GetInsertSQL = strMySQL
    End Function

    ''' <summary>
    ''' Resets every field to the values a new record gets and sets the status to SysObj_Empty,
    ''' leaving strErrorMsg untouched. The defaults are ValidFlag 1, DeleteFlag 0, LocationType 1,
    ''' all three Mix flags 1, LCStatus 0, and -1 for the pallet and package IDs.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysObjStatusConstants.SysObj_Empty
        strLocationNo = ""
        strLocationNameC = ""
        strLocationNameE = ""
        strRemberCode = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        lLocationType = 1
        strWareHouseNo = ""
        strStandarCode = ""
        strLCRegion = ""
        strLCLocation = ""
        strLCFloor = ""
        lPalletID = -1
        lPrePalletID = -1
        lLocationClass = 0
        lMixCargoFlag = 1
        strFixCargoNo = ""
        lFixPackageID = -1
        dLCVolumn = 0
        dLCWeight = 0
        strLineOut = ""
        strLineCheck = ""
        lLCStatus = 0
        strBarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strClassNo = ""
        strRalateLocationNo = ""
        cLocationLength = 0
        cLocationWidth = 0
        cLocationHeight = 0
        dLCTop = 0
        dLCLeft = 0
        dLCLen = 0
        dLCWid = 0
        dtLCLockDate = CDate("1900-01-01")
        strCargoNoY = ""
        strCargoNoN = ""
        lLCInnerType = 0
        lMixOrderFlag = 1
        strCustomerNo = ""
        lMixPalletFlag = 1
        strLCColumn = ""
        lLCTemType = 0
        lCargoType = 0
    End Sub

    ''' <summary>
    ''' This is the constructor's only step, so a new instance matches a cleared one exactly.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by the setters after a real change. Only SysObj_Read moves, to SysObj_Update; an
    ''' Empty record stays Empty so it is still inserted, and Update and Create stay as they are.
    ''' For example, LoadFromDB then Note = "x" gives Update, while ClearData then Note = "x" stays
    ''' Empty.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObj_Empty
                'do not change status
            Case SysObjStatusConstants.SysObj_Update
                'do not change status
            Case SysObjStatusConstants.SysObj_Read
                lObjStatus = SysObjStatusConstants.SysObj_Update
            Case SysObjStatusConstants.SysObj_Create
                'do not change status
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when any row has this LocationNo; SaveToDB uses it before inserting. Only EOF
    ''' on the recordset is tested.
    ''' </summary>
    Private Function SubCheckKeyExist(ByVal strNo As String) As Boolean
        Dim uploadName As Recordset
        uploadName = G_objService.DB_ExecSelectSQL("Select LocationNo From MTLocation Where LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

        If uploadName.EOF = False Then
            SubCheckKeyExist = True
        Else
            SubCheckKeyExist = False
        End If
    End Function

    ''' <summary>
    ''' Marks a location as holding lNewPalletID directly in the database, without reading or
    ''' changing this instance's fields or status, and then logs the action. The location need not
    ''' be the one loaded here, and the number is not checked against the table first.
    ''' </summary>
    Public Function MakeLocationOccupy(ByVal strMyLocationNo As String, ByVal lOpType As Int32, ByVal lNewPalletID As Int32) As Boolean
        Dim strMySQL As String
        ' Two statements are sent as one batch, separated by vbCrLf. The first copies the current
        ' PalletID into PrePalletID and must run before the second overwrites PalletID. For
        ' example, with PalletID 15 and lNewPalletID 22, the row ends with PrePalletID 15,
        ' PalletID 22 and LCStatus 1.
        strMySQL = "Update MTLocation Set PrePalletID=PalletID Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'" + vbCrLf
        strMySQL = strMySQL & "Update MTLocation Set LCStatus=1,PalletID=" & lNewPalletID & " Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
        If G_objService.DB_ExecUpdateSQL(strMySQL, False) Then
            Dim strTemp As String = ""
            Dim objPrevlige As New SysAccLog
            objPrevlige.SetService(G_objService)
            ' lOpType only chooses the label in the log note: PutInWhReport gives "移位" and any
            ' other value gives "上架".
            Select Case lOpType
                Case PrevligeOprType.PutInWhReport
                    strTemp = "移位"
                Case Else
                    strTemp = "上架"
            End Select
            ' The log entry carries AccLogType 2500, the location number and the new pallet ID.
            ' Its SaveToDB result is not checked, so the True below depends only on the location
            ' update.
            objPrevlige.AccLogType = 2500
            objPrevlige.MstType = AccLogMstType.WMS
            objPrevlige.MTKeyNo = strMyLocationNo
            objPrevlige.MTType = MaintainTypeConstants.WMS_LOCNO
            objPrevlige.WMSPalletID = lNewPalletID
            objPrevlige.OperateNote = "占有库位(" & strTemp & ") LocationNo=" & strMyLocationNo & " PalletID=" & lNewPalletID
            objPrevlige.SaveToDB()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Frees a location only when nothing is left on it. After confirming the location exists, it
    ''' looks for pallet detail rows on that location that belong to a confirmed inbound order
    ''' (ConfirmFlag=1) and still have quantity left. Returns True whenever the location exists,
    ''' whether or not the status was reset, so the result does not tell the caller whether the
    ''' location was freed.
    ''' </summary>
    Public Function MakeLocationRelease(ByVal strMyLocationNo As String, ByVal lOpType As Int32) As Boolean

        ' A separate instance does the existence check, so the load does not change this object's
        ' fields or status.
        Dim objLocation As New MTLocation
        objLocation.SetService(G_objService)

        If objLocation.LoadFromDB(strMyLocationNo) Then

            Dim strMySQL As String = "Select PalletDtlID From WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPalletDtl.PalletID=WMSPallet.PalletID "
            strMySQL = strMySQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID"
            ' Remaining quantity is PalletInCount minus OutPcsQty. A detail with 10 in and 10 out
            ' leaves 0 and does not block release; one with 10 in and 4 out leaves 6 and keeps the
            ' location occupied. Details on unconfirmed orders never block.
            strMySQL = strMySQL & " And WMSInMain.ConfirmFlag=1 And (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 And WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
            Dim SPStorage As Recordset = G_objService.DB_ExecSelectSQL(strMySQL, False)
            If SPStorage.EOF Then
                ' Only LCStatus is reset; PalletID and PrePalletID keep the values
                ' MakeLocationOccupy wrote.
                strMySQL = "Update MTLocation Set LCStatus=0 Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
                If G_objService.DB_ExecUpdateSQL(strMySQL, False) Then
                    Dim strTemp As String = ""
                    Dim objPrevlige As New SysAccLog
                    objPrevlige.SetService(G_objService)
                    ' lOpType only picks the log label: PutInWhReport gives "移位",
                    ' CancelPutInWhReport gives "取消入库", and any other value gives "出库".
                    Select Case lOpType
                        Case PrevligeOprType.PutInWhReport
                            strTemp = "移位"
                        Case PrevligeOprType.CancelPutInWhReport
                            strTemp = "取消入库"
                        Case Else
                            strTemp = "出库"
                    End Select

                    ' Unlike MakeLocationOccupy, this log entry sets no AccLogType or pallet ID,
                    ' and its save result is not checked.
                    objPrevlige.MstType = AccLogMstType.WMS
                    objPrevlige.MTKeyNo = strMyLocationNo
                    objPrevlige.MTType = MaintainTypeConstants.WMS_LOCNO
                    objPrevlige.OperateNote = "释放库位(" & strTemp & ") LocationNo=" & strMyLocationNo
                    objPrevlige.SaveToDB()
                End If
            End If
            Return True
        Else
            strErrorMsg = "库位不存在，请检查!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds the location of the pallet that owns the given detail row, then delegates to the
    ''' string overload. If no such detail or pallet is found, it fails with a message and changes
    ''' nothing.
    ''' </summary>
    Public Function MakeLocationRelease(ByVal lPalletDtlID As Int32, ByVal lOpType As Int32) As Boolean
        Dim strMyLocationNo As String = ""
        Dim objLocation As New MTLocation
        objLocation.SetService(G_objService)
        Dim strMySQL As String
        ' The Int32 ID is concatenated unquoted. The join through PalletID yields the owning
        ' pallet's LocationNo, and only the first returned row is used.
        strMySQL = "Select LocationNo From WMSPallet,WMSPalletDtl Where  WMSPalletDtl.PalletID=WMSPallet.PalletID And (WMSPalletDtl.PalletDtlID=" & lPalletDtlID & ")"
        Dim adoFind As Recordset = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If adoFind.EOF = False Then
            strMyLocationNo = G_objService.SB_MyTrim(adoFind.Fields("LocationNo").Value)
            Return MakeLocationRelease(strMyLocationNo, lOpType)
        Else
            strErrorMsg = "未找到PalletDtlID对应的库位!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Guards Delete: it refuses an empty number and any location that at least one WMSPallet row
    ''' still names, whatever quantity that pallet holds. This is stricter than MakeLocationRelease,
    ''' which counts only details with quantity left on confirmed orders, so a location can be
    ''' released yet still not be deletable.
    ''' </summary>
    Private Function SubCheckDelete(ByVal strMyLocationNo As String) As Boolean
        If strMyLocationNo.Length = 0 Then
            strErrorMsg = "库位编号不能为空!"
            Return False
        End If
        Dim strMySQL As String
        Dim SPStorage As Recordset
        strMySQL = "Select Count(*) AS PltQty From WMSPallet Where LocationNo='" & G_objService.SB_FormatSQLString(strMyLocationNo) & "'"
        SPStorage = G_objService.DB_ExecSelectSQL(strMySQL, False)
        ' A COUNT query normally returns one row; if it returns none, the location is treated as
        ' having no pallets and the delete is allowed.
        If SPStorage.EOF = False Then
            If G_objService.SB_MyVal(SPStorage.Fields("PltQty").Value) > 0 Then
                strErrorMsg = "此库位已使用，不可删除!"
                SPStorage.Close()
                Return False
            Else
                SPStorage.Close()
                Return True
            End If
        Else
            SPStorage.Close()
            Return True
        End If
    End Function
End Class
