' Keeps one MTFeeGroup table row in private fields and moves it to and from the database through
' the shared G_objService connection. Reads use ADODB recordsets and writes use SQL text built
' here. Each property setter that really changes a value calls ChangeObjStatus, so a loaded
' (stored) object becomes updated and SaveToDB then issues an UPDATE; an object in the new status
' is written with an INSERT after its key is generated and checked for duplicates. LoadFromDB and
' CopyFromDB set the status that SaveToDB branches on, and DoCopyFeeGroup uses the same methods to
' duplicate a row, and the TsInputFee rows pointing at it, under a new number. Failures come back
' as False with text in ErrorMessage, and Option Strict Off permits the implicit conversions used
' for dates, enums and recordset values.
Option Strict Off
Option Explicit On

Imports System.String
Imports ADODB
Imports System
Imports CalvoBex.SysConst

Public Class MTFeeGroup
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB. It is 0 after ClearData, stored after a load or save, and updated once a
    ''' setter changes a stored object. The case labels in ChangeObjStatus read 0 new, 1 stored, 2
    ''' updated, 3 deleted.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     '对象状态

    ''' <summary>
    ''' Text of the last failure. The error handlers append ErrorToString() to it and ClearData
    ''' leaves it untouched, so earlier text can remain ahead of the new text.
    ''' </summary>
    Private strErrorMsg As String

    '=========================================================================
    '成员变量

    '------------------------------------------
    '声明成员变量

    Private strFeeGroupNo As String                     '编号
    Private strFeeGroupNameC As String                  '中文名称
    Private strRemberCode As String                     '快速索引
    Private strFeeGroupNameE As String                  '英文名称
    Private lValidFlag As Integer                       '是否可用
    Private lDeleteFlag As Integer                      '是否已删除
    Private strNote As String                           '备注
    Private lSubLevel As Integer                        '子女数目
    Private strFatherNo As String                       '父亲编号
    Private strStandarCode As String                    '标准城市代码
    Private strDepartmentNo As String                   '所属部门编号
    Private strSectionNo As String                      '所属科室编号
    Private dtMakingDate As Date                        '制单日期
    Private strMakingPersonNo As String                 '制单人
    Private strClassNo As String                        '分类
    Private lFeeGroupType As Integer                    '规则类型(0:运输1:收派)
    Private strCustomerNo As String                     '委托客户
    Private strLinerNo As String                        '承运人
    Private lCreditDebitType As Integer                 '借贷方向(0:借方1:贷方)
    Private lCurrencyType As Integer                    '币别(0:人民币 1: 美元2: 日元)
    Private strDeliveryPortNo As String                 '交货地
    Private lFeeGroupObjType As Integer                 '票型(0:单票 1:转单)
    Private strFeeGroupScript As String                 '规则脚本
    Private dtBeginDate As Date                         '生效日期
    Private dtOverDate As Date                          '失效日期
    Private lInnerType As Integer                       '内配外配(0内配,1外配,2岸-岸,3代理)
    Private lAirSeaType As Integer                      '空运海运(0,空运,1海运)
    Private lImExType As Integer                        '进出口(0,进口,1出口)
    Private strAgentNo As String                        '代理人
    Private strContractCode As String                   '合同编码

    '实例初始化
    Public Sub New()
        ' A new instance starts from the ClearData defaults: status 0, ValidFlag 1, empty strings
        ' and the 1900-01-01 dates.
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Only a connected service is accepted. When DB_IsConnect is false, the current G_objService
    ''' is kept and False comes back, so callers need to check the result before loading or saving.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    '操作对象属性

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status directly, without ChangeObjStatus, so a caller can force any
            ' value. DoCopyFeeGroup relies on this to turn a loaded object back into a new one.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '编号(FeeGroupNo)
    Public Property FeeGroupNo() As String
        Get
            FeeGroupNo = strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            ' The key setter has no equality check and never calls ChangeObjStatus. Changing only
            ' the number leaves a stored object stored, so SaveToDB writes nothing. When other
            ' fields have marked it updated, the UPDATE matches rows on whatever number is held at
            ' save time.
            strFeeGroupNo = Value
        End Set
    End Property

    '中文名称(FeeGroupNameC)
    Public Property FeeGroupNameC() As String
        Get
            FeeGroupNameC = strFeeGroupNameC
        End Get
        Set(ByVal Value As String)
            ' Each setter from here on returns early on an equal value, so assigning the same data
            ' never moves a stored object to updated; only a real change reaches ChangeObjStatus.
            If strFeeGroupNameC = Value Then Exit Property
            strFeeGroupNameC = Value
            ChangeObjStatus()
        End Set
    End Property

    '快速索引(RemberCode)
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property

    '英文名称(FeeGroupNameE)
    Public Property FeeGroupNameE() As String
        Get
            FeeGroupNameE = strFeeGroupNameE
        End Get
        Set(ByVal Value As String)
            If strFeeGroupNameE = Value Then Exit Property
            strFeeGroupNameE = Value
            ChangeObjStatus()
        End Set
    End Property

    '是否可用(ValidFlag)
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    '是否已删除(DeleteFlag)
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    '备注(Note)
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property
            strNote = Value
            ChangeObjStatus()
        End Set
    End Property

    '子女数目(SubLevel)
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    '父亲编号(FatherNo)
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '标准城市代码(StandarCode)
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Exit Property
            strStandarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    '所属部门编号(DepartmentNo)
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '所属科室编号(SectionNo)
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Exit Property
            strSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '制单人(MakingPersonNo)
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '制单日期(MakingDate)
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            ' Years before 1900 are dropped silently: assigning a date in 1899 keeps the old
            ' MakingDate and the current status. BeginDate and OverDate have no such floor.
            If Year(Value) < 1900 Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property


    '分类(ClassNo)
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '规则类型(FeeGroupType)
    Public Property FeeGroupType() As Integer
        Get
            FeeGroupType = lFeeGroupType
        End Get
        Set(ByVal Value As Integer)
            If lFeeGroupType = Value Then Exit Property
            lFeeGroupType = Value
            ChangeObjStatus()
        End Set
    End Property

    '委托客户(CustomerNo)
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Exit Property
            strCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '承运人(LinerNo)
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo = Value Then Exit Property
            strLinerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '借贷方向(CreditDebitType)
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType = Value Then Exit Property
            lCreditDebitType = Value
            ChangeObjStatus()
        End Set
    End Property

    '币别(CurrencyType)
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType = Value Then Exit Property
            lCurrencyType = Value
            ChangeObjStatus()
        End Set
    End Property

    '交货地(DeliveryPortNo)
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo = Value Then Exit Property
            strDeliveryPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '票型(FeeGroupObjType)
    Public Property FeeGroupObjType() As Integer
        Get
            FeeGroupObjType = lFeeGroupObjType
        End Get
        Set(ByVal Value As Integer)
            If lFeeGroupObjType = Value Then Exit Property
            lFeeGroupObjType = Value
            ChangeObjStatus()
        End Set
    End Property


    '规则脚本(FeeGroupScript)
    Public Property FeeGroupScript() As String
        Get
            FeeGroupScript = strFeeGroupScript
        End Get
        Set(ByVal Value As String)
            If strFeeGroupScript = Value Then Exit Property
            strFeeGroupScript = Value
            ChangeObjStatus()
        End Set
    End Property

    '生效日期(BeginDate)
    Public Property BeginDate() As Date
        Get
            BeginDate = dtBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtBeginDate = Value Then Exit Property
            dtBeginDate = Value
            ChangeObjStatus()
        End Set
    End Property

    '失效日期(OverDate)
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate = Value Then Exit Property
            dtOverDate = Value
            ChangeObjStatus()
        End Set
    End Property


    '内配外配(InnerType)
    Public Property InnerType() As Integer
        Get
            InnerType = lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType = Value Then Exit Property
            lInnerType = Value
            ChangeObjStatus()
        End Set
    End Property

    '空运海运(AirSeaType)
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType = Value Then Exit Property
            lAirSeaType = Value
            ChangeObjStatus()
        End Set
    End Property

    '进出口(ImExType)
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType = Value Then Exit Property
            lImExType = Value
            ChangeObjStatus()
        End Set
    End Property

    '代理人(AgentNo)
    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo = Value Then Exit Property
            strAgentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '合同编码(ContractCode)
    Public Property ContractCode() As String
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode = Value Then Exit Property
            strContractCode = Value
            ChangeObjStatus()
        End Set
    End Property


    '从数据库联接装入对象
    '参数: 数据库联接, 编号
    '返回:  True - 成功, False - 失败
    '      对象属性:  0  - 未知状态;
    '                1   - 已经存盘对象
    '                2  - 已经更改未存盘对象
    '                3  - 已经删除对象
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean 'TRUE -- Loaded FLASE - Not Loaded

        ' Any raised error or failed step lands at LLoadFromDB, which calls ClearData. A failed
        ' load therefore wipes every field, the key included, and resets the status to 0.
        On Error GoTo LLoadFromDB

        ' An empty argument falls back to the current key. With both empty, the function returns
        ' its default False without touching the fields or ErrorMessage.
        If strKey = "" Then strKey = strFeeGroupNo
        If strKey = "" Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB returns False when no row matches, and that also ends in the clearing
            ' handler. No message is set for that case, so only the ErrorToString() text gets
            ' appended.
            If LoadDataFromDB(strKey) Then
                strFeeGroupNo = strKey
                LoadFromDB = True
            Else
                GoTo LLoadFromDB
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LLoadFromDB
        End If

        ' Marks the freshly read data as stored, so later setters switch it to updated and
        ' SaveToDB issues an UPDATE.
        lObjStatus = SysObjStatusConstants.ObjStatusStore
        Exit Function

LLoadFromDB:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a row into a template for a new record: the data is loaded or kept, and the status is
    ''' set to new so the next SaveToDB inserts. The key stays the source number. Before saving, the
    ''' caller has to assign a different FeeGroupNo, or set it empty to get a generated one;
    ''' otherwise CheckKeyExist finds the source row and the save fails.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean  'TRUE -- Loaded FLASE - Not Loaded

        If strKey = "" Then strKey = strFeeGroupNo
        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strFeeGroupNo And lObjStatus = SysObjStatusConstants.ObjStatusStore Then
            lObjStatus = SysObjStatusConstants.ObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.ObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function


    '保存到数据库
    '参数: 数据库联接,
    '返回:  True - 成功, False - 失败
    Public Function SaveToDB() As Boolean
        ' Branches on lObjStatus. On any failure the status is left unchanged, so the same save
        ' can be retried after its cause is dealt with.
        On Error GoTo LSaveToDB

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatusNew
                    ' A blank key on a new object is replaced by the next number from
                    ' SB_GetNextIndex. The field names come from MT_GetMaintainFieldName for the
                    ' fee group type, with "001" as the last argument. The generated number stays
                    ' on the object even if the insert later fails.
                    If strFeeGroupNo.Length = 0 Then
                        strFeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MaintainTypeFeeGroup, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MaintainTypeFeeGroup, 1), "", "001")
                    End If
                    ' Duplicate numbers are rejected before the INSERT runs. The existence check
                    ' and the insert are two separate statements.
                    If CheckKeyExist(strFeeGroupNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' Defaults are filled only on insert. An empty ClassNo takes
                    ' LG_GetParaStr(106), and CheckInitDep fills an empty DepartmentNo. These
                    ' assignments bypass the setters, and the status becomes stored right after
                    ' the INSERT succeeds.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    CheckInitDep()
                    strSQL = Me.GetInsertSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjStatusStore
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LSaveToDB
                    End If
                ' An updated object rewrites every non-key column from the current fields, matched
                ' on strFeeGroupNo.
                Case SysObjStatusConstants.ObjStatusUpdated
                    strSQL = Me.GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjStatusStore
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LSaveToDB
                    End If
                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' reports success.
                Case SysObjStatusConstants.ObjStatusStore
                    SaveToDB = True
                ' Any status not listed above is refused with an error message, and nothing is
                ' written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LSaveToDB
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LSaveToDB
        End If

        Exit Function

LSaveToDB:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '从数据库删除本对象
    '参数: 数据库联接,
    '返回:  True - 成功, False - 失败
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String

        ' Removes the row for the given key, or for this object's own key when none is given. On
        ' success the in-memory data is cleared even when the deleted key differs from the one
        ' held here.
        On Error GoTo LDelete

        If strKey.Length = 0 Then strKey = strFeeGroupNo
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key goes through SB_FormatSQLString before being placed between quotes, as in
            ' every statement this class builds.
            strSQL = "Delete MTFeeGroup Where FeeGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' This status is overwritten straight away by ClearData below, which leaves 0.
                lObjStatus = SysObjStatusConstants.ObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo LDelete
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LDelete
        End If

        ' Reached only on success. A failed delete keeps the fields and status as they were.
        ClearData()
        Exit Function

LDelete:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '装入数据 
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Reads the single row for the key into the fields without going through the setters, so
        ' ChangeObjStatus is not triggered. Setting the status is left to LoadFromDB.
        On Error GoTo LMyLoadFromDB

        Dim rsTemp As Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From MTFeeGroup Where FeeGroupNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' When no row matches, the result is False with no error text, and the recordset is closed
        ' before leaving.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        strFeeGroupNo = strKey
        'Load Data

        strFeeGroupNameC = G_objService.SB_MyTrim(rsTemp.Fields("FeeGroupNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        strFeeGroupNameE = G_objService.SB_MyTrim(rsTemp.Fields("FeeGroupNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        lFeeGroupType = G_objService.SB_MyVal(rsTemp.Fields("FeeGroupType").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTemp.Fields("LinerNo").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsTemp.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsTemp.Fields("CurrencyType").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsTemp.Fields("DeliveryPortNo").Value)
        lFeeGroupObjType = G_objService.SB_MyVal(rsTemp.Fields("FeeGroupObjType").Value)
        strFeeGroupScript = G_objService.SB_MyTrim(rsTemp.Fields("FeeGroupScript").Value)
        dtBeginDate = G_objService.DB_MyDate(rsTemp.Fields("BeginDate").Value)
        dtOverDate = G_objService.DB_MyDate(rsTemp.Fields("OverDate").Value)
        lInnerType = G_objService.SB_MyVal(rsTemp.Fields("InnerType").Value)
        lAirSeaType = G_objService.SB_MyVal(rsTemp.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsTemp.Fields("ImExType").Value)
        strAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("AgentNo").Value)
        strContractCode = G_objService.SB_MyTrim(rsTemp.Fields("ContractCode").Value)
        rsTemp.Close()
        Exit Function

LMyLoadFromDB:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was created and is still open, since the error may have
        ' come from the query itself.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

    '获取更新语句
    Private Function GetUpdateSQL() As String

        ' Builds one UPDATE that sets every column except FeeGroupNo, which appears only in the
        ' WHERE clause. Strings are escaped with SB_FormatSQLString and quoted, integers are
        ' written bare, and dates use yyyy-MM-dd HH:mm:ss, so the ClearData default becomes
        ' '1900-01-01 00:00:00'.
        Dim strSQL As String
        strSQL = "Update MTFeeGroup Set "
        strSQL = strSQL & "FeeGroupNameC='" & G_objService.SB_FormatSQLString(strFeeGroupNameC) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "FeeGroupNameE='" & G_objService.SB_FormatSQLString(strFeeGroupNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "FeeGroupType=" & lFeeGroupType & ","
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "FeeGroupObjType=" & lFeeGroupObjType & ","
        strSQL = strSQL & "FeeGroupScript='" & G_objService.SB_FormatSQLString(strFeeGroupScript) & "',"
        ' MakingDate is written back with the value held in the object; it is not refreshed to the
        ' current time on update.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InnerType=" & lInnerType & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "'"
        strSQL = strSQL & " Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "'"
        GetUpdateSQL = strSQL
    End Function

    '获取新增语句
    Private Function GetInsertSQL() As String

        ' The column list and the value list must stay in the same order, and that order differs
        ' from GetUpdateSQL: the three dates follow SectionNo, and FeeGroupScript sits near the
        ' end. A new column has to go in at matching positions in both lists, and also into
        ' GetUpdateSQL, LoadDataFromDB and ClearData.
        Dim strSQL As String

        'Build insert
        strSQL = "Insert Into MTFeeGroup ("
        strSQL = strSQL & "FeeGroupNo,"
        strSQL = strSQL & "FeeGroupNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "FeeGroupNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "BeginDate,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "FeeGroupType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "FeeGroupObjType,"
        strSQL = strSQL & "InnerType,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "FeeGroupScript,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "ContractCode"

        strSQL = strSQL & ") Values("
        ' The key comes first. On this path SaveToDB has already generated it when it was empty.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNameE) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lFeeGroupType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lFeeGroupObjType & ","
        strSQL = strSQL & lInnerType & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupScript) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function


    '清除对象内容(注意，这里对数据库不起作用!)
    Public Sub ClearData()

        '初始化为空数据

        lObjStatus = 0

        ' Resets every field to its empty value, with ValidFlag as the one field starting at 1.
        ' The status was set to 0 just above. strErrorMsg is left as it is, and nothing is written
        ' to the database.
        strFeeGroupNo = ""
        strFeeGroupNameC = ""
        strRemberCode = ""
        strFeeGroupNameE = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strMakingPersonNo = ""
        ' The string is converted to a Date implicitly. This year is the lowest the MakingDate
        ' setter accepts, and the SQL builders write this value when no date was set.
        dtMakingDate = "1900-01-01"
        strClassNo = ""
        lFeeGroupType = 0
        strCustomerNo = ""
        strLinerNo = ""
        lCreditDebitType = 0
        lCurrencyType = 0
        strDeliveryPortNo = ""
        lFeeGroupObjType = 0
        strFeeGroupScript = ""
        dtBeginDate = "1900-01-01"
        dtOverDate = "1900-01-01"
        lInnerType = 0
        lAirSeaType = 0
        lImExType = 0
        strAgentNo = ""
        strContractCode = ""

    End Sub

    '产生新的信息
    Private Sub SetDefaultNew()
        '初始化为空数据
        ClearData()

    End Sub

    ''' <summary>
    ''' Only a stored object moves, and it moves to updated. A new object stays new so all its edits
    ''' go into the later INSERT, an updated one stays updated, and 3 is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0  'StatusNew
            Case 2  'StatusUpdated
            Case 1 'StatusStore
                lObjStatus = SysObjStatusConstants.ObjStatusUpdated
            Case 3 'StatusDeleted
        End Select

    End Sub

    ''' <summary>
    ''' Reports only whether a row with this number exists, reading just the key column. It has no
    ''' error handler of its own, so a failing query raises into the caller's handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTemp As Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select FeeGroupNo From MTFeeGroup Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsTemp.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsTemp.Close()
    End Function

    ''' <summary>
    ''' Len treats Nothing as 0, so both a missing and an empty department take the value of
    ''' LG_GetParaStr(100).
    ''' </summary>
    Private Sub CheckInitDep()
        If Len(strDepartmentNo) = 0 Then
            strDepartmentNo = G_objService.LG_GetParaStr(100)
        End If
    End Sub

    ''' <summary>
    ''' Duplicates a stored fee group under a new number using a second MTFeeGroup instance, so this
    ''' object's fields stay as they are and only strErrorMsg is set here. The ByRef strFeeGroupNo
    ''' and the strCustomerNo parameter hide the fields of the same names. After a successful header
    ''' save, the caller's variable receives the new number.
    ''' </summary>
    Public Function DoCopyFeeGroup(ByRef strFeeGroupNo As String, Optional ByVal strCustomerNo As String = "") As Boolean
        If strFeeGroupNo.Length = 0 Then
            strErrorMsg = "编号不能为空！"
            DoCopyFeeGroup = False
            Exit Function
        End If
        Dim objFG As MTFeeGroup
        objFG = New MTFeeGroup
        objFG.SetService(G_objService)
        ' A missing source row ends the copy before any number is generated.
        If Not objFG.LoadFromDB(strFeeGroupNo) Then
            strErrorMsg = "未找到对应的计费规则！"
            Return False
        End If
        ' The copy always gets a generated number, here with "000001" as the last argument rather
        ' than the "001" SaveToDB uses. Because the key is now non-empty, SaveToDB will not
        ' generate another.
        objFG.FeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MaintainTypeFeeGroup, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MaintainTypeFeeGroup, 1), "", "000001")

        ' With a customer number, that number must load through MTObject first and then becomes
        ' the copy's CustomerNo. Without one, the Chinese name and RemberCode are blanked while
        ' the other fields keep the source values.
        If strCustomerNo.Length > 0 Then
            Dim objMT As MTObject
            objMT = New MTObject
            objMT.SetService(G_objService)
            If Not objMT.LoadFromDB(strCustomerNo) Then
                Me.strErrorMsg = "未找到新的计费对象！"
                DoCopyFeeGroup = False
                Exit Function
            End If
            objFG.CustomerNo = strCustomerNo
        Else
            objFG.FeeGroupNameC = ""
            objFG.RemberCode = ""
        End If
        ' The setters here moved the loaded copy from stored to updated, which would make SaveToDB
        ' issue an UPDATE for a number that has no row yet. Resetting the status to 0, the value
        ' ChangeObjStatus labels as new, sends it down the path for a new record instead.
        objFG.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objFG.MakingDate = Now
        objFG.ValidFlag = 1
        objFG.ObjStatus = 0
        If objFG.SaveToDB() Then
            Dim rsTemp As ADODB.Recordset
            Dim blnEntriesOK As Boolean = True
            ' The detail rows are looked up by the source number, which strFeeGroupNo still holds
            ' here; it is overwritten only after the loop.
            rsTemp = G_objService.DB_ExecSelectSQL("Select InputFeeID From  TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "'", False)
            While Not rsTemp.EOF
                Dim objInputFee As TsInputFee
                objInputFee = New TsInputFee
                objInputFee.SetService(G_objService)
                ' Each row is reloaded through TsInputFee, given status 0 and the new group
                ' number, and saved as a new row. A row that fails to load is skipped without
                ' marking failure. A failed save clears blnEntriesOK but the loop goes on, so some
                ' detail rows can end up copied and others not.
                If objInputFee.LoadFromDB(rsTemp.Fields("InputFeeID").Value) Then
                    objInputFee.ObjStatus = 0
                    objInputFee.FeeGroupNo = objFG.FeeGroupNo
                    If Not objInputFee.SaveToDB() Then
                        blnEntriesOK = False
                    End If
                End If
                rsTemp.MoveNext()
            End While
            rsTemp.Close()
            ' The caller gets the new number even when some detail rows failed, because the header
            ' row it names exists in either case.
            strFeeGroupNo = objFG.FeeGroupNo
            If blnEntriesOK Then
                DoCopyFeeGroup = True
            Else
                Me.strErrorMsg = "计费规则拷贝错误！"
                DoCopyFeeGroup = False
            End If
        Else
            ' When the header save fails, no detail rows are copied and the caller's number is
            ' unchanged. The copy's own ErrorMessage is appended to the text.
            Me.strErrorMsg = "计费规则拷贝错误！" & objFG.ErrorMessage
            DoCopyFeeGroup = False
        End If
    End Function

End Class
