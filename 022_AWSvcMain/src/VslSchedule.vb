' Holds one VslSchedule row in private fields and moves it between memory and the database through
' the server object that SetService stores in G_objService. The property setters and the load,
' copy, save and delete methods share lObjStatus. A row read by LoadFromDB is DBLoad, and the
' first property write with a different value makes it DBChanged. A cleared or copied object is
' Default. SaveToDB sends an INSERT for Default and an UPDATE for DBChanged, building the SQL text
' from the fields, and Delete removes the row and its rows in three child tables in one batch;
' failures return False and usually append text to ErrorMessage.
Option Strict Off
Option Explicit On
''' <summary>
''' Each stored column appears in five places that must stay in step: a field with its property,
''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData. A column missed in any one of them is
''' quietly not read, written or reset.
''' </summary>
Public Class VslSchedule
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that decides what SaveToDB does. Default means not yet stored, so it
    ''' inserts. DBLoad means the fields match the stored row, so nothing is sent. DBChanged means
    ''' edited since loading, so it updates. It is set by ChangeObjStatus, the ObjStatus setter,
    ''' ClearData and the load, copy, save and delete methods.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Methods append to this text and none of them clears it, so messages from earlier failed
    ''' calls stay at the front.
    ''' </summary>
    Private strErrorMsg As String

    '属性变量:
    Private lScheduleIndex As Integer
    ' 标识
    Private lScheduleType As Integer
    ' 船期类型
    '          0-船期表
    '          1-关单航次表
    Private strCarrierNo As String
    ' 货代
    Private strVessleName As String
    ' 船名
    Private strVessleNameC As String
    ' 中文船名
    Private strVoyage As String
    ' 船期航次号
    Private dtShippingDate As Date
    ' 开航日期
    Private strLoadingPortNo As String
    ' 装货港
    Private strLinerNo As String
    ' 船公司
    Private dtCusOverDate As Date
    ' 海关截单日
    Private dtCFSOverDate As Date
    ' 货场截单日
    Private dtCYOverDate As Date
    ' 空柜截单日
    Private strScheduleNote As String
    ' 船公司备注
    Private strPortRegion As String
    ' 航线
    Private strDischargeNote As String
    ' 卸货地注解
    Private strDeliveryPortNo As String
    ' 目的港
    Private lOrderBillID As Integer
    ' 委托单号
    Private lIssueFlag As Integer
    ' 船票发行标志
    '          0-未发行
    '          1-已发行
    Private lCloseFlag As Integer
    ' 船期作用标志
    '          0-正常
    '          1-关单
    Private dtBLIssueDate As Date
    ' 船票发行时间
    Private cUSDExchangeRate As Decimal
    ' 美元兑换人民币汇率
    Private strMstDRCode As String
    ' 目的地片区
    Private strAllPortNote As String
    ' 沿途航线
    Private lScheduleCFSID As Integer
    ' 船期表货场号码
    Private strVessleNo As String
    ' 船舶号码
    Private lValidFlag As Integer
    ' 船期状态
    Private strScheduleCode As String
    ' 船期代码
    Private dtValidFromDate As Date
    ' 有效期自
    Private dtValidToDate As Date
    ' 有效期至
    Private strDischargePortNo As String
    ' 卸货港
    Private strAllDelPortNos As String
    ' 所有目的港
    Private dtMakingDate As Date
    ' 制表时间
    Private strMakingPersonNo As String
    ' 制表人员号码
    Private strDepartmentNo As String
    ' 制表部门号码
    Private dtArriveDate As Date
    ' 抵港时间
    Private dtLocalArrDate As Date
    ' 到港的本地日期
    Private strCFSCompanyNo As String
    ' 揽货公司

    Public Sub New()
        MyBase.New()
        ' Runs after the base constructor so a fresh object starts with cleared fields,
        ' ScheduleIndex 0 and status Default, which makes its first SaveToDB an insert.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Must be called with a connected server before any load, copy, save or delete, since those
    ''' all go through G_objService. An unconnected server is rejected with False, and any server
    ''' stored earlier is kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the current status again does nothing. ChangeObjStatus runs first, but its
            ' effect is replaced at once by the assigned value.
            If lObjStatus <> Value Then
                ChangeObjStatus()
                lObjStatus = Value
                ' Forcing the status back to Default wipes every field through SetDefaultNew,
                ' including ScheduleIndex, which becomes 0. Set the status before filling fields,
                ' or the new values are lost.
                If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default Then
                    '数据被清空，取得默认数据
                    SetDefaultNew()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Read-only: the key changes only in LoadFromDB, the insert path of SaveToDB and ClearData.
    ''' </summary>
    Public ReadOnly Property ScheduleIndex() As Integer
        Get
            ScheduleIndex = lScheduleIndex
        End Get
    End Property

    Public Property ScheduleType() As Integer
        Get
            ScheduleType = lScheduleType
        End Get
        Set(ByVal Value As Integer)
            ' Every setter below follows this pattern. The field and the status change only when
            ' the value differs, so writing back an unchanged value keeps a DBLoad object from
            ' being marked DBChanged.
            If lScheduleType <> Value Then
                lScheduleType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            ' Under VB string comparison, Nothing equals an empty string, so assigning Nothing to
            ' an empty field is treated as no change.
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared with their time part, so changing only the hour still marks the
            ' object changed. When saved, they are written to the second in the yyyy-MM-dd
            ' HH:mm:ss format.
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusOverDate() As Date
        Get
            CusOverDate = dtCusOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCusOverDate <> Value Then
                dtCusOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CFSOverDate() As Date
        Get
            CFSOverDate = dtCFSOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCFSOverDate <> Value Then
                dtCFSOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CYOverDate() As Date
        Get
            CYOverDate = dtCYOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCYOverDate <> Value Then
                dtCYOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleNote() As String
        Get
            ScheduleNote = strScheduleNote
        End Get
        Set(ByVal Value As String)
            If strScheduleNote <> Value Then
                strScheduleNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegion() As String
        Get
            PortRegion = strPortRegion
        End Get
        Set(ByVal Value As String)
            If strPortRegion <> Value Then
                strPortRegion = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargeNote() As String
        Get
            DischargeNote = strDischargeNote
        End Get
        Set(ByVal Value As String)
            If strDischargeNote <> Value Then
                strDischargeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' ClearData sets this to -1 rather than 0, and if it is never assigned, that -1 is
            ' what GetInsertSQL writes.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssueFlag() As Integer
        Get
            IssueFlag = lIssueFlag
        End Get
        Set(ByVal Value As Integer)
            If lIssueFlag <> Value Then
                lIssueFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CloseFlag() As Integer
        Get
            CloseFlag = lCloseFlag
        End Get
        Set(ByVal Value As Integer)
            If lCloseFlag <> Value Then
                lCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLIssueDate() As Date
        Get
            BLIssueDate = dtBLIssueDate
        End Get
        Set(ByVal Value As Date)
            If dtBLIssueDate <> Value Then
                dtBLIssueDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate() As Decimal
        Get
            USDExchangeRate = cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            ' The Decimal is written without quotes, as its string form concatenated straight into
            ' the SQL text.
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstDRCode() As String
        Get
            MstDRCode = strMstDRCode
        End Get
        Set(ByVal Value As String)
            If strMstDRCode <> Value Then
                strMstDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllPortNote() As String
        Get
            AllPortNote = strAllPortNote
        End Get
        Set(ByVal Value As String)
            If strAllPortNote <> Value Then
                strAllPortNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleCFSID() As Integer
        Get
            ScheduleCFSID = lScheduleCFSID
        End Get
        Set(ByVal Value As Integer)
            ' Like OrderBillID, this resets to -1 after clearing.
            If lScheduleCFSID <> Value Then
                lScheduleCFSID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(ByVal Value As String)
            ' At save time, a non-empty VessleNo with an empty VessleName makes CheckDate fill
            ' both vessel names from an MTMaintain lookup.
            If strVessleNo <> Value Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleCode() As String
        Get
            ScheduleCode = strScheduleCode
        End Get
        Set(ByVal Value As String)
            ' Left empty, this is filled by SetFlowNo when the object is inserted. A non-empty
            ' code, including one kept by CopyFromDB, is saved as given.
            If strScheduleCode <> Value Then
                strScheduleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllDelPortNos() As String
        Get
            AllDelPortNos = strAllDelPortNos
        End Get
        Set(ByVal Value As String)
            ' If still empty at save time, CheckDate copies DeliveryPortNo into it. For example,
            ' DeliveryPortNo X1 with an empty AllDelPortNos saves X1 in both columns.
            If strAllDelPortNos <> Value Then
                strAllDelPortNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property ArriveDate() As Date
        Get
            ArriveDate = dtArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocalArrDate() As Date
        Get
            LocalArrDate = dtLocalArrDate
        End Get
        Set(ByVal Value As Date)
            If dtLocalArrDate <> Value Then
                dtLocalArrDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CFSCompanyNo() As String
        Get
            CFSCompanyNo = strCFSCompanyNo
        End Get
        Set(ByVal Value As String)
            If strCFSCompanyNo <> Value Then
                strCFSCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row with key lKey into the fields, or the row for the current ScheduleIndex when
    ''' lKey is omitted or negative. On success the key is stored and the status becomes DBLoad; any
    ''' failure after the key checks wipes the object through ClearData.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' For example, a fresh object has ScheduleIndex 0, so LoadFromDB() queries key 0 rather
        ' than stopping at the next check.
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If

        ' When both keys are negative, the function returns its default False with no message and
        ' leaves the fields untouched.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every field except lScheduleIndex, so the key is stored here,
            ' only after the row was found.
            If LoadDataFromDB(lKey) Then
                lScheduleIndex = lKey
                LoadFromDB = True
            Else
                ' A missing row sets no message of its own before jumping to L1.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '调用成功
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad
        ' With DBLoad, the fields count as matching the stored row, so a following SaveToDB sends
        ' nothing until a property changes.
        Exit Function

L1:
        ' ClearData resets every field, the key and the status, so after a failed load the object
        ' is blank and in Default, not the object held before.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a stored row as a template for a new record. The fields keep the loaded values but the
    ''' status becomes Default, so the next SaveToDB inserts a new row and replaces ScheduleIndex
    ''' with the new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If

        If lKey < 0 Then
            ' With no usable key, nothing is loaded and no message is set.
            CopyFromDB = False
        ElseIf lKey = lScheduleIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad Then
            '相同的数据不再取一遍，直接将状态改掉
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default
            ' For example, after LoadFromDB(42) the object holds key 42 in DBLoad, so CopyFromDB()
            ' or CopyFromDB(42) skips the query and only switches to Default. The existing
            ' ScheduleCode is kept, so SetFlowNo generates no new code for the copy.
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' This branch is reached for any other key, or for the same key when the object was
            ' edited (DBChanged). The row is then re-read, discarding unsaved edits.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default
            CopyFromDB = True
        Else
            ' On failure, LoadFromDB has already cleared the object and appended its error text.
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True when the stored row matches the
    ''' fields afterwards.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default
                    '新建数据
                    '生成单号
                    SetFlowNo()
                    ' SetFlowNo and CheckDate run before GetInsertSQL because they fill fields the
                    ' statement reads: ScheduleCode, AllDelPortNos and the vessel names. They
                    ' assign the fields directly, so the status is not touched.
                    CheckDate()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, and only a positive
                    ' key counts as success. On failure, lScheduleIndex keeps the returned value
                    ' and the status stays Default, so calling SaveToDB again attempts another
                    ' insert.
                    lScheduleIndex = G_objService.DB_GetInsertID(strSQL, False)
                    If lScheduleIndex > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBChanged
                    '更新数据
                    CheckDate()
                    ' GetUpdateSQL targets the row by lScheduleIndex and rewrites every column,
                    ' not only the changed ones.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad
                    ' Nothing was edited since loading, so no statement is sent.
                    SaveToDB = True

                Case Else
                    ' Any other status, such as SysObjStatus_Make, is refused.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

L1:
        ' Unlike LoadFromDB, a failed save keeps the fields and the status, so the caller can
        ' correct them and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current ScheduleIndex when lKey is omitted or negative,
    ''' together with its rows in VslSchedulePort, VslScheduleCFS and VslScheduleVoy.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If
        ' For example, a fresh object has ScheduleIndex 0, so Delete() is not stopped here and
        ' sends deletes for key 0.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' For key 42 the batch is Delete VslSchedule Where ScheduleIndex= 42, then a CR LF,
            ' then the three child deletes from GetAttachDelSQL, each on its own line. The whole
            ' batch goes out in the single DB_ExecUpdateSQL call below.
            strSQL = "Delete VslSchedule Where ScheduleIndex= " & lKey
            '连带删除
            strSQL = strSQL & Chr(13) & Chr(10) & GetAttachDelSQL(lKey)

            ' Success depends only on what DB_ExecUpdateSQL returns; whether a matching row
            ' existed is not checked here.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            ' After a successful delete, ClearData wipes the fields, even when lKey named a record
            ' other than the one this object holds.
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清数据
        ClearData()

        Exit Function

L1:
        ' A failed delete keeps the fields and the status as they were.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '---------------------------------------------------------------------
    '过程名称:LoadDataFromDB
    '过程参数:
    '        lKey - Long 输入参数,对象主键
    '功能描述:
    '        从数据库中取得数据
    '返回值 :
    '        成功-True 失败-False
    '---------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Sets every stored field except ScheduleIndex from the single row matching lKey,
        ' converting each column through the server's SB_MyVal, SB_MyTrim or DB_MyDate helper by
        ' column kind.
        On Error GoTo L0

        Dim objRs As ADODB.Recordset

        ' The numeric key is concatenated into the query. For example, lKey 42 gives Select * From
        ' VslSchedule Where ScheduleIndex = 42.
        objRs = G_objService.DB_ExecSelectSQL("Select * From VslSchedule Where ScheduleIndex = " & lKey, False)
        ' With no matching row, the function returns False without an error message and touches no
        ' field.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If

        '放数据
        LoadDataFromDB = True
        ' Fields are assigned one by one. An error partway through leaves earlier fields with new
        ' values and later ones with old values, until the caller's ClearData resets them all.
        lScheduleType = G_objService.SB_MyVal(objRs.Fields("ScheduleType").Value)
        strCarrierNo = G_objService.SB_MyTrim(objRs.Fields("CarrierNo").Value)
        strVessleName = G_objService.SB_MyTrim(objRs.Fields("VessleName").Value)
        strVessleNameC = G_objService.SB_MyTrim(objRs.Fields("VessleNameC").Value)
        strVoyage = G_objService.SB_MyTrim(objRs.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(objRs.Fields("ShippingDate").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(objRs.Fields("LoadingPortNo").Value)
        strLinerNo = G_objService.SB_MyTrim(objRs.Fields("LinerNo").Value)
        dtCusOverDate = G_objService.DB_MyDate(objRs.Fields("CusOverDate").Value)
        dtCFSOverDate = G_objService.DB_MyDate(objRs.Fields("CFSOverDate").Value)
        dtCYOverDate = G_objService.DB_MyDate(objRs.Fields("CYOverDate").Value)
        strScheduleNote = G_objService.SB_MyTrim(objRs.Fields("ScheduleNote").Value)
        strPortRegion = G_objService.SB_MyTrim(objRs.Fields("PortRegion").Value)
        strDischargeNote = G_objService.SB_MyTrim(objRs.Fields("DischargeNote").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(objRs.Fields("DeliveryPortNo").Value)
        ' Under Option Strict Off, each helper result is converted implicitly to the type of the
        ' field it is assigned to.
        lOrderBillID = G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value)
        lIssueFlag = G_objService.SB_MyVal(objRs.Fields("IssueFlag").Value)
        lCloseFlag = G_objService.SB_MyVal(objRs.Fields("CloseFlag").Value)
        dtBLIssueDate = G_objService.DB_MyDate(objRs.Fields("BLIssueDate").Value)
        cUSDExchangeRate = G_objService.SB_MyVal(objRs.Fields("USDExchangeRate").Value)
        strMstDRCode = G_objService.SB_MyTrim(objRs.Fields("MstDRCode").Value)
        strAllPortNote = G_objService.SB_MyTrim(objRs.Fields("AllPortNote").Value)
        lScheduleCFSID = G_objService.SB_MyVal(objRs.Fields("ScheduleCFSID").Value)
        strVessleNo = G_objService.SB_MyTrim(objRs.Fields("VessleNo").Value)
        lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
        strScheduleCode = G_objService.SB_MyTrim(objRs.Fields("ScheduleCode").Value)
        dtValidFromDate = G_objService.DB_MyDate(objRs.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(objRs.Fields("ValidToDate").Value)
        strDischargePortNo = G_objService.SB_MyTrim(objRs.Fields("DischargePortNo").Value)
        strAllDelPortNos = G_objService.SB_MyTrim(objRs.Fields("AllDelPortNos").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        dtArriveDate = G_objService.DB_MyDate(objRs.Fields("ArriveDate").Value)
        dtLocalArrDate = G_objService.DB_MyDate(objRs.Fields("LocalArrDate").Value)
        strCFSCompanyNo = G_objService.SB_MyTrim(objRs.Fields("CFSCompanyNo").Value)
        objRs.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' objRs can still be Nothing if DB_ExecSelectSQL itself raised the error, so it is checked
        ' before any attempt to close it.
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    '---------------------------------------------------------------------
    '过程名称:GetUpdateSQL()
    '功能描述:
    '        生成更新SQL语句
    '---------------------------------------------------------------------
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE that sets every column from the fields. Strings are quoted after
        ' SB_FormatSQLString, dates are quoted in yyyy-MM-dd HH:mm:ss, and numbers are unquoted.
        ' For example, ScheduleType 1 with CarrierNo AB starts the text as Update VslSchedule Set
        ' ScheduleType=1,CarrierNo='AB',
        Dim strSQL As String
        strSQL = "Update VslSchedule Set "

        strSQL = strSQL & "ScheduleType=" & lScheduleType & ","
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CusOverDate='" & Format(dtCusOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CFSOverDate='" & Format(dtCFSOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CYOverDate='" & Format(dtCYOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ScheduleNote='" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "DischargeNote='" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "IssueFlag=" & lIssueFlag & ","
        strSQL = strSQL & "CloseFlag=" & lCloseFlag & ","
        strSQL = strSQL & "BLIssueDate='" & Format(dtBLIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strSQL = strSQL & "MstDRCode='" & G_objService.SB_FormatSQLString(strMstDRCode) & "',"
        strSQL = strSQL & "AllPortNote='" & G_objService.SB_FormatSQLString(strAllPortNote) & "',"
        strSQL = strSQL & "ScheduleCFSID=" & lScheduleCFSID & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ScheduleCode='" & G_objService.SB_FormatSQLString(strScheduleCode) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LocalArrDate='" & Format(dtLocalArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last column has no trailing comma because the WHERE clause follows. Keep it that way
        ' when adding columns.
        strSQL = strSQL & "CFSCompanyNo='" & G_objService.SB_FormatSQLString(strCFSCompanyNo) & "'"
        ' lScheduleIndex picks the row, so it must hold the loaded key; after ClearData it is 0.
        strSQL = strSQL & " Where ScheduleIndex=" & lScheduleIndex

        GetUpdateSQL = strSQL
    End Function

    '---------------------------------------------------------------------
    '过程名称:GetInsertSQL()
    '功能描述:
    '        生成插入SQL语句
    '---------------------------------------------------------------------
    Private Function GetInsertSQL() As String
        ' Builds the INSERT as a column list and a value list, with each value formatted as in
        ' GetUpdateSQL. ScheduleIndex is left out; SaveToDB reads the new key back through
        ' DB_GetInsertID.
        Dim strSQL As String
        strSQL = "Insert Into VslSchedule ("
        strSQL = strSQL & "ScheduleType,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CusOverDate,"
        strSQL = strSQL & "CFSOverDate,"
        strSQL = strSQL & "CYOverDate,"
        strSQL = strSQL & "ScheduleNote,"
        strSQL = strSQL & "PortRegion,"
        strSQL = strSQL & "DischargeNote,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "IssueFlag,"
        strSQL = strSQL & "CloseFlag,"
        strSQL = strSQL & "BLIssueDate,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "MstDRCode,"
        strSQL = strSQL & "AllPortNote,"
        strSQL = strSQL & "ScheduleCFSID,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ScheduleCode,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "AllDelPortNos,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LocalArrDate,"
        strSQL = strSQL & "CFSCompanyNo"
        ' From here the values follow in exactly the column order above. A swapped pair would
        ' write values into the wrong columns or fail on a type mismatch.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lScheduleType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & Format(dtCusOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCFSOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCYOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lIssueFlag & ","
        strSQL = strSQL & lCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtBLIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllPortNote) & "',"
        strSQL = strSQL & lScheduleCFSID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScheduleCode) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLocalArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The final value has no comma, as the closing parenthesis follows.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCFSCompanyNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field, the key and the status to give a blank Default object. It is used by the
    ''' constructor and the ObjStatus setter through SetDefaultNew, by a failed LoadFromDB and by a
    ''' successful Delete.
    ''' </summary>
    Private Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default

        ' Key 0 marks an object as not stored. LoadFromDB and Delete still accept 0 as a key,
        ' because they stop only on negative keys.
        lScheduleIndex = 0
        lScheduleType = 0
        strCarrierNo = ""
        strVessleName = ""
        strVessleNameC = ""
        strVoyage = ""
        ' The string literal is converted implicitly to Date under Option Strict Off. Every date
        ' field resets to this same value, and it is what gets saved for any date that was never
        ' set.
        dtShippingDate = "1900-01-01"
        strLoadingPortNo = ""
        strLinerNo = ""
        dtCusOverDate = "1900-01-01"
        dtCFSOverDate = "1900-01-01"
        dtCYOverDate = "1900-01-01"
        strScheduleNote = ""
        strPortRegion = ""
        strDischargeNote = ""
        strDeliveryPortNo = ""
        ' The two id fields reset to -1, while the other integers reset to 0.
        lOrderBillID = -1
        lIssueFlag = 0
        lCloseFlag = 0
        dtBLIssueDate = "1900-01-01"
        cUSDExchangeRate = 0
        strMstDRCode = ""
        strAllPortNote = ""
        lScheduleCFSID = -1
        strVessleNo = ""
        lValidFlag = 0
        strScheduleCode = ""
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        strDischargePortNo = ""
        strAllDelPortNos = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strDepartmentNo = ""
        dtArriveDate = "1900-01-01"
        dtLocalArrDate = "1900-01-01"
        strCFSCompanyNo = ""

    End Sub

    ''' <summary>
    ''' The constructor and the ObjStatus setter reset a new object through here; it does nothing
    ''' besides ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        '清数据
        ClearData()

    End Sub

    ''' <summary>
    ''' Called after a field changes. Only DBLoad moves, becoming DBChanged so SaveToDB updates the
    ''' row. Default stays Default, so edits to a new or copied object still end in an insert.
    ''' DBChanged and Make are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Default
                '数据已更新，等待保存或重取
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBChanged
                '已被修改，等待更新或重取
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_DBChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Make

        End Select
    End Sub

    '---------------------------------------------------------------------
    '过程名称:GetAttachDelSQL(ByVal lKey As Integer) As String
    '功能描述:
    '        生成对象相关的删除SQL语句
    '---------------------------------------------------------------------
    Private Function GetAttachDelSQL(ByVal lKey As Integer) As String
        ' Returns three DELETE statements for the child tables, keyed by the same ScheduleIndex
        ' and separated by vbNewLine with no trailing separator. For example, key 42 gives Delete
        ' VslSchedulePort Where ScheduleIndex=42, followed by the same statement for
        ' VslScheduleCFS and VslScheduleVoy.
        Dim strSQL As String
        strSQL = "Delete VslSchedulePort Where ScheduleIndex=" & lKey & vbNewLine
        strSQL = strSQL & "Delete VslScheduleCFS Where ScheduleIndex=" & lKey & vbNewLine
        strSQL = strSQL & "Delete VslScheduleVoy Where ScheduleIndex=" & lKey

        GetAttachDelSQL = strSQL
    End Function

    '-----------------------------------------------------
    '设置自定义单号
    '-----------------------------------------------------
    Private Sub SetFlowNo()
        ' Gives a new record a generated ScheduleCode only if none was set. It is called only from
        ' the insert path of SaveToDB.
        Dim strFlow As String

        ' A code supplied by the caller, or kept by CopyFromDB, is never replaced.
        If strScheduleCode <> "" Then Exit Sub

        strFlow = G_objService.FL_GenerateFlowNo(90, "")
        ' An empty result from FL_GenerateFlowNo leaves the code empty, and the insert still goes
        ' ahead.
        If strFlow <> "" Then
            strScheduleCode = strFlow
        End If
    End Sub

    ''' <summary>
    ''' Fills derived fields just before SaveToDB builds its SQL, in both the insert and the update
    ''' path. It writes the fields directly, so no status change follows.
    ''' </summary>
    Private Sub CheckDate()
        If Len(strAllDelPortNos) = 0 Then
            strAllDelPortNos = strDeliveryPortNo
        End If

        ' The vessel lookup runs only when a vessel number is known and the name is empty, so an
        ' existing name is never overwritten.
        If Len(strVessleNo) > 0 And Len(strVessleName) = 0 Then
            Dim objMaint As MTMaintain
            objMaint = New MTMaintain
            ' A separate MTMaintain object uses this object's server and is asked for a VesselInfo
            ' entry keyed by strVessleNo.
            objMaint.SetService(G_objService)
            objMaint.MaintainType = CalvoBex.SysConst.MaintainTypeConstants.MaintainType_VesselInfo
            ' If the lookup fails, both names stay as they were and the save continues with no
            ' error recorded.
            If objMaint.LoadFromDB(strVessleNo) Then
                strVessleName = objMaint.MainName
                strVessleNameC = objMaint.SubName
            End If
        End If
    End Sub

End Class
