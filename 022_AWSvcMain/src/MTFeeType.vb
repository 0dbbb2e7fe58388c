' Maps one row of the MTFeeType table, keyed by FeeTypeNo, onto an object that callers load, edit
' through properties and write back. The object tracks a status in lObjStatus: the constructor and
' ClearData start it at SYS_NEW, a successful load or save sets SYS_READY, and each setter except
' FeeTypeNo and ObjStatus moves SYS_READY to SYS_CHANGED through ChangeObjStatus when its value
' really changes. SaveToDB reads that status to choose between an INSERT from GetInsertSQL, an
' UPDATE from GetUpdateSQL, or no database work. Every data call goes through G_objService, which
' SetService must set to a connected service before LoadFromDB, SaveToDB or Delete run, and
' failures come back as False with text in ErrorMessage.
Option Strict Off
Option Explicit On 

Imports ADODB

Public Class MTFeeType
    Inherits CalvoBex.SysBaseCargo


    '对象状态常量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '错误信息变量
    Private strErrorMsg As String
    '字段缓冲变量
    Private strFeeTypeNo As String '收费类型代码[C]/SF/SM
    Private strFeeTypeNameC As String '收费类型名称C[C]/SF/SM-C
    Private strRemberCode As String '汉语拼音[C]SMR
    Private strFeeTypeNameE As String '收费类型名称E[C]SM-E
    Private lValidFlag As Integer '有效标志[N]SME
    Private lDeleteFlag As Integer '删除标志[N]SD/U
    Private strNote As String '注意事项[C]SM
    Private lSubLevel As Integer '编号级别[N]SM
    Private strFatherNo As String '上级编号[C]SM
    Private strCdtUSDCode As String '收入会计代码美元[C]SM
    Private strCdtRMBCode As String '收入会计代码人民币[C]SM
    Private strCdtHKDCode As String '收入会计代码港币[C]SM
    Private strDbtRMBCode As String '支出会计代码人民币[C]SM
    Private strDbtUSDCode As String '支出会计代码美元[C]SM
    Private strDbtHKDCode As String '支出会计代码港币[C]SM
    Private strStandarCode As String '标准代码[C]SM
    ''' <summary>
    ''' Kept positive: ClearData starts it at 1, and CheckDataValid replaces zero or negative values
    ''' with 1 before any insert or update.
    ''' </summary>
    Private cTaxAmount As Decimal '调整系数[$]SF/SM
    Private lDefCurrType As Integer '默认币种[N]SM
    Private lDefAccType As Integer '默认科目'0现金1资金[N]SM//
    Private lDefCdtDbt As Integer '默认收付0收入1支出[N]SM
    Private lDefUnitType As Integer '默认单位[N]SM
    Private strSectionNo As String '所属科室[C]SM
    Private strDepartmentNo As String '部门代码[C]SM
    ''' <summary>
    ''' Starts at the ClearData default, whose year 1900 is the lowest year the MakingDate setter
    ''' accepts.
    ''' </summary>
    Private dtMakingDate As Date '修改制作日期[D]SM
    Private strMakingPersonNo As String '修改制作人[C]SMR
    Private strClassNo As String '分类码[C]SF/SM
    ''' <summary>
    ''' These four are carried between the row and the SQL as plain integers; no code in this class
    ''' reads or checks their values.
    ''' </summary>
    Private lBizType As Integer
    Private lUseType As Integer
    Private lInnerType As Integer
    Private lTranseferType As Integer
    Private strOPSubjectCode As String '操作科目代码 [C][2006-03-31 ADD]"

    ''' <summary>
    ''' Every instance starts as an empty SYS_NEW record with the ClearData defaults, so an object
    ''' saved without loading goes down the insert path.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置service
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is stored; on False whatever G_objService held before stays in
        ' place, and the data methods below test DB_IsConnect on that stored service.
        If objSvc.DB_IsConnect Then
            ' 保存Service,以与数据库通讯
            G_objService = objSvc
            ' 返回
            SetService = True
        Else
            ' 返回
            SetService = False
        End If
    End Function

    '对象status,是一个描述对象状态的const变量,它决定在save时的动作
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly without going through ChangeObjStatus, so a caller can force any
            ' state, including SYS_DELETED, which SaveToDB rejects as a state error.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' The error handlers below append to this text and only some failure paths assign it
            ' outright, so words from an earlier failure can still be in it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters this neither compares nor calls ChangeObjStatus, so
            ' changing the key of a SYS_READY object leaves it SYS_READY and SaveToDB writes
            ' nothing; on a SYS_CHANGED object the next UPDATE targets the row of the new key.
            strFeeTypeNo = Value
        End Set
    End Property

    Public Property FeeTypeNameC() As String
        Get
            FeeTypeNameC = strFeeTypeNameC
        End Get
        Set(ByVal Value As String)
            ' Comparing before assigning keeps a SYS_READY object from turning SYS_CHANGED when a
            ' caller writes back the value it just read; setting the same name again leaves
            ' SaveToDB with nothing to do. The same pattern repeats in the setters below.
            If strFeeTypeNameC <> Value Then
                strFeeTypeNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property FeeTypeNameE() As String
        Get
            FeeTypeNameE = strFeeTypeNameE
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNameE <> Value Then
                strFeeTypeNameE = Value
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
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CdtUSDCode() As String
        Get
            CdtUSDCode = strCdtUSDCode
        End Get
        Set(ByVal Value As String)
            If strCdtUSDCode <> Value Then
                strCdtUSDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CdtRMBCode() As String
        Get
            CdtRMBCode = strCdtRMBCode
        End Get
        Set(ByVal Value As String)
            If strCdtRMBCode <> Value Then
                strCdtRMBCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CdtHKDCode() As String
        Get
            CdtHKDCode = strCdtHKDCode
        End Get
        Set(ByVal Value As String)
            If strCdtHKDCode <> Value Then
                strCdtHKDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DbtRMBCode() As String
        Get
            DbtRMBCode = strDbtRMBCode
        End Get
        Set(ByVal Value As String)
            If strDbtRMBCode <> Value Then
                strDbtRMBCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DbtUSDCode() As String
        Get
            DbtUSDCode = strDbtUSDCode
        End Get
        Set(ByVal Value As String)
            If strDbtUSDCode <> Value Then
                strDbtUSDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DbtHKDCode() As String
        Get
            DbtHKDCode = strDbtHKDCode
        End Get
        Set(ByVal Value As String)
            If strDbtHKDCode <> Value Then
                strDbtHKDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property TaxAmount() As Decimal
        Get
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Zero or negative values are accepted here; CheckDataValid only corrects them when
            ' SaveToDB runs.
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefCurrType() As Integer
        Get
            DefCurrType = lDefCurrType
        End Get
        Set(ByVal Value As Integer)
            If lDefCurrType <> Value Then
                lDefCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefAccType() As Integer
        Get
            DefAccType = lDefAccType
        End Get
        Set(ByVal Value As Integer)
            If lDefAccType <> Value Then
                lDefAccType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefCdtDbt() As Integer
        Get
            DefCdtDbt = lDefCdtDbt
        End Get
        Set(ByVal Value As Integer)
            If lDefCdtDbt <> Value Then
                lDefCdtDbt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefUnitType() As Integer
        Get
            DefUnitType = lDefUnitType
        End Get
        Set(ByVal Value As Integer)
            If lDefUnitType <> Value Then
                lDefUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' A value whose year is below 1900 is dropped without notice: the field keeps its old
            ' value, the status is unchanged and no error is raised.
            If dtMakingDate <> Value Then
                '年份大于1900
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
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

    Public Property BizType() As Integer
        Get
            BizType = lBizType
        End Get
        Set(ByVal Value As Integer)
            If lBizType <> Value Then
                lBizType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseType() As Integer
        Get
            UseType = lUseType
        End Get
        Set(ByVal Value As Integer)
            If lUseType <> Value Then
                lUseType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerType() As Integer
        Get
            InnerType = lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType <> Value Then
                lInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TranseferType() As Integer
        Get
            TranseferType = lTranseferType
        End Get
        Set(ByVal Value As Integer)
            If lTranseferType <> Value Then
                lTranseferType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '操作科目代码 [C][2006-03-31 ADD]
    Public Property OPSubjectCode() As String
        Get
            OPSubjectCode = strOPSubjectCode
        End Get
        Set(ByVal Value As String)
            If strOPSubjectCode <> Value Then
                strOPSubjectCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reloads the object from the row whose key is strKey, or from the current FeeTypeNo when no
    ''' key is passed; with neither it returns False without touching the object. Existing values
    ''' are discarded first, so a failed load leaves an empty SYS_NEW object rather than the
    ''' previous record.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        '如果为空串，则取原代码
        If strKey = "" Then
            strKey = strFeeTypeNo
        End If

        '如果为空串，则返回错误
        If strKey = "" Then
            '返回
            LoadFromDB = False
            '退出
            Exit Function
        End If
        ' From here on every failure ends in L1, which clears the object again, so a failed load
        ' never leaves a half-filled record behind.
        LoadFromDB = False
        '初始化数据
        ClearData()
        '检查数据库连接
        If G_objService.DB_IsConnect = True Then
            '读数据
            If LoadDataFromDB(strKey) Then
                '保存编号
                strFeeTypeNo = strKey

                LoadFromDB = True
            Else
                ' LoadDataFromDB returns False both for a missing row and for a read error; both
                ' reach L1, where ClearData also empties the key.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设置状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_READY
        Exit Function
L1:
        ClearData()
        ' The message of the current runtime error is appended to any text set above, such as the
        ' no-connection message.
        strErrorMsg = strErrorMsg & ErrorToString()
        '返回
        LoadFromDB = False
        '退出
        Exit Function
    End Function


    ''' <summary>
    ''' Prepares the object to be saved as a new record holding another record's values: it ends in
    ''' SYS_NEW so SaveToDB inserts. The key is left as the source key, so FeeTypeNo must be set to
    ''' a new value, or to empty to get a generated one, before saving, or CheckKeyExist rejects the
    ''' insert. When the object already holds that key in SYS_READY, only the state is changed and
    ''' nothing is read.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '如果为空串，则取原代码
        If strKey = "" Then
            strKey = strFeeTypeNo
        End If

        If strKey = "" Then
            '返回
            CopyFromDB = False
            '退出
            Exit Function
        End If

        '如果是编号重复,则不操作
        If strKey = strFeeTypeNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_READY Then
            '设置状态
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW
            '返回
            CopyFromDB = True
            '退出
            Exit Function
        End If

        '如果正常读取成功
        If LoadFromDB(strKey) Then
            '设置状态
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW
            '返回
            CopyFromDB = True
            '退出
            Exit Function
        End If

        '返回
        CopyFromDB = False
        '退出
        Exit Function
    End Function


    ''' <summary>
    ''' Chooses its work by lObjStatus: SYS_NEW inserts, generating a key first when FeeTypeNo is
    ''' empty; SYS_CHANGED updates by key; SYS_READY returns True without SQL; any other state
    ''' fails. A successful insert or update sets SYS_READY, so a second call does nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bolRet As Boolean

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW	 '如果是新建
                    '如果编号没有,取下一个编号
                    If strFeeTypeNo.Length = 0 Then
                        ' Only an empty key is generated; SB_GetNextIndex receives the two names
                        ' MT_GetMaintainFieldName returns for MT_FEETYPE at indexes 0 and 1,
                        ' together with the literal arguments shown.
                        strFeeTypeNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MT_FEETYPE, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MT_FEETYPE, 1), "", "001")
                    End If

                    '检查编号是否已经存在
                    If CheckKeyExist(strFeeTypeNo) Then
                        '返回
                        SaveToDB = False
                        '退出
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        ' This path assigns rather than appends and exits without passing L1, so
                        ' ErrorMessage holds only this text and the state stays SYS_NEW; a
                        ' generated key has already been written into FeeTypeNo by then.
                        Exit Function
                    End If

                    ' An empty ClassNo is filled from parameter 106 of the service, so the
                    ' inserted row carries that value when the caller gave none.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    ' Must run before GetInsertSQL, because it rewrites cTaxAmount and the SQL
                    ' text reads that field.
                    CheckDataValid()

                    '取得保存命令
                    strSQL = GetInsertSQL()

                    '执行SQL, 直接到Database执行
                    bolRet = G_objService.DB_ExecUpdateSQL(strSQL, False)

                    ' On failure the state stays SYS_NEW, so a retry attempts the insert again.
                    If bolRet Then
                        '设置状态
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_READY
                        '返回
                        SaveToDB = True

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_CHANGED '如果是修改
                    ' The UPDATE covers every column, not only changed ones, so a column changed
                    ' in the database since loading is overwritten with this object's copy.
                    CheckDataValid()

                    '取得保存命令
                    strSQL = GetUpdateSQL()

                    '执行SQL, 直接到Database执行
                    bolRet = G_objService.DB_ExecUpdateSQL(strSQL, False)

                    If bolRet Then
                        '设置状态
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_READY
                        '返回
                        SaveToDB = True

                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' No SQL runs; a freshly loaded or just saved object simply reports success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_READY	' 如果未修改，返回True
                    '返回
                    SaveToDB = True
                ' Reached for SYS_DELETED or any other value forced through the ObjStatus setter.
                Case Else
                    '返回错误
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
        '返回
        SaveToDB = False
        '退出
        Exit Function
    End Function

    ''' <summary>
    ''' Removes the row with the given key, or with the object's own key when none is given, by a
    ''' DELETE statement rather than by setting DeleteFlag. Whatever key is deleted, this object is
    ''' cleared afterwards, so deleting another key also discards the values loaded here.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bolRet As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1

        '检查编号
        If strKey.Length = 0 Then
            strKey = strFeeTypeNo
        End If

        '检查编号
        If strKey.Length = 0 Then
            '返回
            Delete = False
            '退出
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then

            '取得保存命令
            strSQL = strSQL & "Delete MTFeeType" & " Where FeeTypeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            '执行SQL, 直接到Database执行
            bolRet = G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' On success the status becomes SYS_NEW, and ClearData below empties every field as
            ' well.
            If bolRet Then
                '设置状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW
                '返回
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

        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        '返回
        Delete = False
        '退出
        Exit Function

    End Function


    ''' <summary>
    ''' Reads one row by key and copies each column into its field through the service helpers:
    ''' SB_MyTrim for text, SB_MyVal for numbers and DB_MyDate for the date, so conversion happens
    ''' there and not by casts here. It returns True once a row is found; an error while copying
    ''' fields jumps to L0, which resets the result to False. lObjStatus is left to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim rsTable As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From MTFeeType Where FeeTypeNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
        rsTable = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row: the recordset is closed here because the error path below is not taken.
        If rsTable.EOF Then
            LoadDataFromDB = False
            rsTable.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' The key comes from the argument rather than from the row.
        strFeeTypeNo = strKey
        strFeeTypeNameC = G_objService.SB_MyTrim(rsTable.Fields("FeeTypeNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTable.Fields("RemberCode").Value)
        strFeeTypeNameE = G_objService.SB_MyTrim(rsTable.Fields("FeeTypeNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsTable.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTable.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTable.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTable.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTable.Fields("FatherNo").Value)
        strCdtUSDCode = G_objService.SB_MyTrim(rsTable.Fields("CdtUSDCode").Value)
        strCdtRMBCode = G_objService.SB_MyTrim(rsTable.Fields("CdtRMBCode").Value)
        strCdtHKDCode = G_objService.SB_MyTrim(rsTable.Fields("CdtHKDCode").Value)
        strDbtRMBCode = G_objService.SB_MyTrim(rsTable.Fields("DbtRMBCode").Value)
        strDbtUSDCode = G_objService.SB_MyTrim(rsTable.Fields("DbtUSDCode").Value)
        strDbtHKDCode = G_objService.SB_MyTrim(rsTable.Fields("DbtHKDCode").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTable.Fields("StandarCode").Value)
        ' No CheckDataValid runs on load, so a stored zero stays zero in the object until the next
        ' save corrects it.
        cTaxAmount = G_objService.SB_MyVal(rsTable.Fields("TaxAmount").Value)
        lDefCurrType = G_objService.SB_MyVal(rsTable.Fields("DefCurrType").Value)
        lDefAccType = G_objService.SB_MyVal(rsTable.Fields("DefAccType").Value)
        lDefCdtDbt = G_objService.SB_MyVal(rsTable.Fields("DefCdtDbt").Value)
        lDefUnitType = G_objService.SB_MyVal(rsTable.Fields("DefUnitType").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTable.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTable.Fields("DepartmentNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTable.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTable.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTable.Fields("ClassNo").Value)
        lBizType = G_objService.SB_MyVal(rsTable.Fields("BizType").Value)
        lUseType = G_objService.SB_MyVal(rsTable.Fields("UseType").Value)
        lInnerType = G_objService.SB_MyVal(rsTable.Fields("InnerType").Value)
        lTranseferType = G_objService.SB_MyVal(rsTable.Fields("TranseferType").Value)
        strOPSubjectCode = G_objService.SB_MyTrim(rsTable.Fields("OPSubjectCode").Value)

        rsTable.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' When the failure came from DB_ExecSelectSQL itself the recordset may be missing or
        ' closed, hence both checks before closing.
        If Not rsTable Is Nothing AndAlso rsTable.State = ObjectStateEnum.adStateOpen Then
            rsTable.Close()
        End If
        '返回
        LoadDataFromDB = False
        '退出
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column except the key, which appears only in the WHERE
    ''' clause; text values pass through SB_FormatSQLString and are quoted, numbers are concatenated
    ''' bare, and the date is written as formatted text.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTFeeType Set "
        strSQL = strSQL & "FeeTypeNameC='" & G_objService.SB_FormatSQLString(strFeeTypeNameC) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "FeeTypeNameE='" & G_objService.SB_FormatSQLString(strFeeTypeNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "CdtUSDCode='" & G_objService.SB_FormatSQLString(strCdtUSDCode) & "',"
        strSQL = strSQL & "CdtRMBCode='" & G_objService.SB_FormatSQLString(strCdtRMBCode) & "',"
        strSQL = strSQL & "CdtHKDCode='" & G_objService.SB_FormatSQLString(strCdtHKDCode) & "',"
        strSQL = strSQL & "DbtRMBCode='" & G_objService.SB_FormatSQLString(strDbtRMBCode) & "',"
        strSQL = strSQL & "DbtUSDCode='" & G_objService.SB_FormatSQLString(strDbtUSDCode) & "',"
        strSQL = strSQL & "DbtHKDCode='" & G_objService.SB_FormatSQLString(strDbtHKDCode) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "TaxAmount=" & cTaxAmount & ","
        strSQL = strSQL & "DefCurrType=" & lDefCurrType & ","
        strSQL = strSQL & "DefAccType=" & lDefAccType & ","
        strSQL = strSQL & "DefCdtDbt=" & lDefCdtDbt & ","
        strSQL = strSQL & "DefUnitType=" & lDefUnitType & ","
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BizType=" & lBizType & ","
        strSQL = strSQL & "InnerType=" & lInnerType & ","
        strSQL = strSQL & "TranseferType=" & lTranseferType & ","
        strSQL = strSQL & "UseType=" & lUseType & ","
        ' The last SET item has no trailing comma; a column added after it must move the comma.
        strSQL = strSQL & "OPSubjectCode='" & G_objService.SB_FormatSQLString(strOPSubjectCode) & "'"
        strSQL = strSQL & " Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        '返回SQL语句
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the value list are matched only by position; MakingDate, ClassNo and
    ''' MakingPersonNo, and BizType, InnerType, TranseferType and UseType, appear in an order that
    ''' differs from the field declarations, so a new column must go at the same position in both
    ''' lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTFeeType ("
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "FeeTypeNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "FeeTypeNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "CdtUSDCode,"
        strSQL = strSQL & "CdtRMBCode,"
        strSQL = strSQL & "CdtHKDCode,"
        strSQL = strSQL & "DbtRMBCode,"
        strSQL = strSQL & "DbtUSDCode,"
        strSQL = strSQL & "DbtHKDCode,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "DefCurrType,"
        strSQL = strSQL & "DefAccType,"
        strSQL = strSQL & "DefCdtDbt,"
        strSQL = strSQL & "DefUnitType,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "BizType,"
        strSQL = strSQL & "InnerType,"
        strSQL = strSQL & "TranseferType,"
        strSQL = strSQL & "UseType,"
        strSQL = strSQL & "OPSubjectCode"
        strSQL = strSQL & ") Values("
        ' The key is part of the INSERT, unlike the UPDATE, because the insert path has already
        ' generated or checked it.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNameE) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCdtUSDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCdtRMBCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCdtHKDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDbtRMBCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDbtUSDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDbtHKDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & lDefCurrType & ","
        strSQL = strSQL & lDefAccType & ","
        strSQL = strSQL & lDefCdtDbt & ","
        strSQL = strSQL & lDefUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lBizType & ","
        strSQL = strSQL & lInnerType & ","
        strSQL = strSQL & lTranseferType & ","
        strSQL = strSQL & lUseType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPSubjectCode) & "'"
        strSQL = strSQL & ")"

        '返回SQL语句
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field and the status to SYS_NEW. The defaults are not all empty: ValidFlag and
    ''' TaxAmount start at 1 and MakingDate in year 1900, while DeleteFlag and the other numbers are
    ''' 0. It is public, so a caller can blank the object to start a new record; the key is emptied
    ''' too, so the next SaveToDB generates one.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW
        strFeeTypeNo = ""
        strFeeTypeNameC = ""
        strRemberCode = ""
        strFeeTypeNameE = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strCdtUSDCode = ""
        strCdtRMBCode = ""
        strCdtHKDCode = ""
        strDbtRMBCode = ""
        strDbtUSDCode = ""
        strDbtHKDCode = ""
        strStandarCode = ""
        cTaxAmount = 1
        lDefCurrType = 0
        lDefAccType = 0
        lDefCdtDbt = 0
        lDefUnitType = 0
        strSectionNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        ' Its year 1900 equals the lowest year the MakingDate setter accepts, so writing this
        ' default back through the setter is not ignored.
        dtMakingDate = CDate("1900-01-01")
        strClassNo = ""
        lBizType = 0
        lUseType = 0
        lInnerType = 0
        lTranseferType = 0
        strOPSubjectCode = ""
    End Sub

    ''' <summary>
    ''' Used only by the constructor, so a new object gets exactly the ClearData defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub


    ''' <summary>
    ''' Only SYS_READY changes, becoming SYS_CHANGED. SYS_NEW must stay as it is so an unsaved
    ''' record is still inserted rather than updated, and SYS_CHANGED and SYS_DELETED are left
    ''' alone.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_READY
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_DELETED
        End Select
    End Sub
    '返回数据库中是否已经存在当前的key
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        ' There is no error handler here: a failed query raises into the caller's handler, which
        ' in SaveToDB is L1.
        Dim rsTable As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select FeeTypeNo From MTFeeType Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strNo) & "'"
        rsTable = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTable.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsTable.Close()

    End Function


    ''' <summary>
    ''' Only TaxAmount is checked: 0 or -2.5 becomes 1, while 0.8 is kept. The field is changed
    ''' directly, so the status is untouched, and the corrected value stays in the object after
    ''' saving.
    ''' </summary>
    Private Sub CheckDataValid()

        If cTaxAmount <= 0 Then
            cTaxAmount = 1
        End If

    End Sub

End Class
