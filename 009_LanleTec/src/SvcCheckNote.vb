''' <summary>
''' Keeps one row of the SvcCheckNote table in private fields behind properties, and reads and
''' writes that row through G_objService. A status field drives persistence. The constructor and
''' ClearData start it at New, and LoadFromDB and a successful save make it DBValid. Any setter
''' given a different value calls ChangeObjStatus, which turns DBValid into ValueChanged. SaveToDB
''' uses the status to choose between the GetInsertSQL text, the GetUpdateSQL text, or nothing;
''' CopyFromDB resets key and status so the next save inserts a new row, and Delete removes the row
''' and clears the fields.
''' </summary>
Public Class SvcCheckNote
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB reads this to decide between insert, update or no action. It is written by the
    ''' constructor (through ClearData), LoadFromDB, CopyFromDB, SaveToDB, Delete, the ObjStatus
    ''' setter and ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants          '0-新建,1-数据库有效,2-已更新,3-已删除
    ''' <summary>
    ''' Written only on failure, by SaveToDB and Delete, and never cleared on success, so after a
    ''' later successful call it can still describe an earlier failure. LoadDataFromDB failures are
    ''' logged instead and do not set it.
    ''' </summary>
    Private strErrorMsg As String                   '对象操作错误信息
    'Common Class Variants
    Dim lCheckNoteID As Integer                       '审核主单ID
    Dim strCheckNoteFlowCode As String             '内部流水单号
    Dim strCheckNoteCode As String                 '审核单号
    Dim lCheckNoteType As Integer                     '审核单类型(0-空运费审核 1-海运费审核 2-清关费审核 3-运输费审核 4-报到杂费审核 5-码头操作单审核 6-财务其他操作 7-码头费用审核 8-分拨仓费用审核)
    Dim strDepartmentNo As String                  '所属办事处
    Dim strSectionNo As String                     '所属部门
    Dim dtMakingDate As DateTime                   '制单日期
    Dim strMakingPersonNo As String                '制单人
    Dim strCheckObjectNo As String                 '检查对象
    Dim strCheckContactNo As String                '检查对象联系人
    Dim strCheckContactTel As String               '检查对象联系电话
    Dim strCheckContactEmail As String             '检查对象联系邮箱
    Dim lCheckStatus As Integer                       '单据状态(0-未检查1-已审核2-已提出异议 3-已完成)
    Dim strCheckNote As String                     '单据审核备注
    Dim lCheckOverFlag As Integer                     '审核完成标志(0-未完成 1-已完成)
    Dim dtCheckOverDate As DateTime                '审核完成日期
    Dim strCheckOverPersonNo As String             '审核完成人
    Dim lChkCurrType As Integer                       '付运币种
    ''' <summary>
    ''' The rate and the three totals are written into the SQL as bare numbers by both builders, and
    ''' are read back through SB_MyVal and CDec.
    ''' </summary>
    Dim cChkExchRate As Decimal                    '付运汇率
    Dim lChkCdtDbtType As Integer                     '付运收付类型
    Dim cChkTotalAmount As Decimal                 '付运合计原币
    Dim cChkTotalDebitRMB As Decimal               '付运合计借方
    Dim cChkTotalCreditRMB As Decimal              '付运合计贷方
    Dim lAirSeaType As Integer                        '空海运标记(0-空运 1-海运)
    Dim lImExType As Integer                          '进出口类型(0-进口 1-出口)
    Dim lStatementType As Integer                     '结算类型
    Dim dtStatementDate As DateTime                '结算日期
    Dim lApplyFlag As Integer                         '提出申请标志
    Dim dtApplyDate As DateTime                    '提出审核申请日
    Dim strApplyPersonNo As String                 '提出申请人
    Dim lFinishFlag As Integer                        '完成标志
    Dim dtFinishDate As DateTime                   '完成日期
    Dim strFinishPersonNo As String                '完成人
    Dim lPrintFlag As Integer                         '结算单打印标志
    Dim dtPrintDate As DateTime                    '结算单打印日期
    Dim strPrintPersonNo As String                 '结算单打印人
    Dim lDeleteFlag As Integer                        '删除标志
    Dim dtDeleteDate As DateTime                   '删除日期
    Dim strDeletePersonNo As String                '删除人
    Dim lInnerFeeType As Integer                      '数据来源(0-手工录入,1-派生录入)
    Dim dtLatestDate As DateTime                   '最后修改日期
    Dim strLatestPersonNo As String                '最后修改人
    Dim linnertype As Integer                             '内部栏位判定(0-配合空运主单 1-配合海运主单)
    Dim dtCheckFromDate As DateTime                        '审核开始日期
    Dim dtCheckToDate As DateTime                '审核结束日期
    ''' <summary>
    ''' These seven flags are plain integers here: nothing checks their values, and ClearData resets
    ''' each one to 0.
    ''' </summary>
    Dim lISFMSFlag As Integer '是否产生过费用
    Dim lISTMSFlag As Integer '是否产生运输费结算单
    Dim lISWMSFlag As Integer '是否产生分拔结算单
    Dim lISCMSFlag As Integer '是否产生清关结算单
    Dim lISFTMSFlag As Integer '是否存在杂费结算单
    Dim lISOtherFlag1 As Integer '是否存在其它1结算单
    Dim lISOtherFlag2 As Integer '是否存在其它2结算单
    Dim strWarehouseNo As String '审核仓库


    '##ModelId=3D5B5F7003E7
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a connection. On False the field keeps
        ' whatever service it held before, and the later queries go through that one.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '##ModelId=3D5B54B4000F
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '功能:获取对象状态 0 - New,1 - DB Valid,2 - Value Changed,3 - Deleted
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' This setter only assigns and never calls ChangeObjStatus, so a caller can force any
            ' status. For example, setting ValueChanged on a loaded object makes the next SaveToDB
            ' send a full update even though no property changed.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property


    '##ModelId=3D6A22B201C3
    Public ReadOnly Property ErrorMessage() As String
        '功能:获取对象错误信息
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    '##ModelId=3D5B53DB0091
    Public Property CheckNoteID() As Integer
        Get
            CheckNoteID = lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one neither compares nor calls ChangeObjStatus, so
            ' the lifecycle state stays as it was. A following LoadFromDB() with no argument then
            ' loads the row with this key.
            lCheckNoteID = Value
        End Set
    End Property


    '##ModelId=3D5B53E9016B
    Public Property CheckNoteFlowCode() As String
        '功能:内部流水单号
        '属性约束:设置长度不得大于26位

        Get
            CheckNoteFlowCode = strCheckNoteFlowCode
        End Get

        Set(ByVal Value As String)
            ' Every setter follows this pattern: the field and the status change only on a real
            ' change of value, so reassigning the loaded value keeps a DBValid object DBValid and
            ' SaveToDB then sends nothing. VB string comparison treats Nothing and an empty string
            ' as equal, so swapping one for the other does not mark the object changed.
            If strCheckNoteFlowCode <> Value Then
                strCheckNoteFlowCode = Value
                ' Turns a DBValid object into ValueChanged. A New object stays New, so edits made
                ' before the first save still go out as an insert.
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B53FD006D
    Public Property CheckNoteCode() As String
        '功能:审核单号
        '属性约束:无
        Get
            CheckNoteCode = strCheckNoteCode
        End Get

        Set(ByVal Value As String)
            If strCheckNoteCode <> Value Then
                strCheckNoteCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '##ModelId=3D5B5435001C
    Public Property CheckNoteType() As Integer
        '功能:审核单类型
        Get
            CheckNoteType = lCheckNoteType
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is accepted; the codes listed on the field are not enforced here and the
            ' value is written unquoted into both SQL statements.
            If lCheckNoteType <> Value Then
                lCheckNoteType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B543B038E
    Public Property DepartmentNo() As String
        '功能:所属办事处
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' Stored as given. When written, the value is wrapped in single quotes after passing
            ' through SB_FormatSQLString, like every text column.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B55FD03C0
    Public Property SectionNo() As String
        '功能:所属部门
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5BFC0113
    Public Property MakingDate() As DateTime
        '功能:制单日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime comparison includes the time of day, so a value that differs only in
            ' seconds still marks the object changed.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '##ModelId=3D5B5C2300BB
    Public Property MakingPersonNo() As String
        '功能:制单人
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C3101A5
    Public Property CheckObjectNo() As String
        '功能:检查对象
        Get
            CheckObjectNo = strCheckObjectNo
        End Get
        Set(ByVal Value As String)
            If strCheckObjectNo <> Value Then
                strCheckObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C4B0157
    Public Property CheckContactNo() As String
        '功能:检查对象联系人
        Get
            CheckContactNo = strCheckContactNo
        End Get
        Set(ByVal Value As String)
            If strCheckContactNo <> Value Then
                strCheckContactNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C59038E
    Public Property CheckContactTel() As String
        '功能:检查联系人电话
        Get
            CheckContactTel = strCheckContactTel
        End Get
        Set(ByVal Value As String)
            If strCheckContactTel <> Value Then
                strCheckContactTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C6801DF
    Public Property CheckContactEmail() As String
        '功能:检查联系人邮箱
        Get
            CheckContactEmail = strCheckContactEmail
        End Get
        Set(ByVal Value As String)
            ' No format check is made on the address; it is stored and written exactly as set.
            If strCheckContactEmail <> Value Then
                strCheckContactEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C8100AF
    Public Property CheckStatus() As Integer
        '功能:单据状态
        Get
            CheckStatus = lCheckStatus
        End Get
        Set(ByVal Value As Integer)
            ' Changing the document state does not touch CheckOverFlag, CheckOverDate or any other
            ' workflow field; the caller must set each one separately.
            If lCheckStatus <> Value Then
                lCheckStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C8D007D
    Public Property CheckNote() As String
        '功能:单据审核备注
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5C9A0186
    Public Property CheckOverFlag() As Integer
        '功能:审核完成标志
        Get
            CheckOverFlag = lCheckOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' Setting this flag alone does not fill CheckOverDate or CheckOverPersonNo. SaveToDB
            ' writes whatever those hold, including the fixed default date that ClearData sets.
            If lCheckOverFlag <> Value Then
                lCheckOverFlag = Value
                Call ChangeObjStatus()

            End If
        End Set
    End Property

    '##ModelId=3D5B5CA30105
    Public Property CheckOverDate() As DateTime
        '功能:审核完成日期
        Get
            CheckOverDate = dtCheckOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtCheckOverDate <> Value Then
                dtCheckOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5CAD01A5
    Public Property CheckOverPersonNo() As String
        '功能:审核完成人
        Get
            CheckOverPersonNo = strCheckOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckOverPersonNo <> Value Then
                strCheckOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '##ModelId=3D5B5D3802E8
    Public Property ChkCurrType() As Integer
        '功能:付运币种
        Get
            ChkCurrType = lChkCurrType
        End Get
        Set(ByVal Value As Integer)
            If lChkCurrType <> Value Then
                lChkCurrType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5D2C039D
    Public Property ChkExchRate() As Decimal
        '功能:付运汇率
        Get
            ChkExchRate = cChkExchRate
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so replacing 1.5 with 1.50 counts as no change and
            ' leaves the status alone.
            If cChkExchRate <> Value Then
                cChkExchRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5D420128
    Public Property ChkCdtDbtType() As Integer
        '功能:付运收付类型
        Get
            ChkCdtDbtType = lChkCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lChkCdtDbtType <> Value Then
                lChkCdtDbtType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5D4800B4
    Public Property ChkTotalAmount() As Decimal
        '功能:付运合计原币
        Get
            ChkTotalAmount = cChkTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            ' No total is derived from another one. The original-currency total, the debit total
            ' and the credit total are all stored exactly as the caller sets them.
            If cChkTotalAmount <> Value Then
                cChkTotalAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5D4F02CD
    Public Property ChkTotalDebitRMB() As Decimal
        '功能:付运合计借方
        Get
            ChkTotalDebitRMB = cChkTotalDebitRMB
        End Get
        Set(ByVal Value As Decimal)
            If cChkTotalDebitRMB <> Value Then
                cChkTotalDebitRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B5D56034B
    Public Property ChkTotalCreditRMB() As Decimal
        '功能:付运合计贷方
        Get
            ChkTotalCreditRMB = cChkTotalCreditRMB
        End Get
        Set(ByVal Value As Decimal)
            If cChkTotalCreditRMB <> Value Then
                cChkTotalCreditRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '##ModelId=3D5B5F900148
    Public Property AirSeaType() As Integer
        '功能:空海运标示
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            ' Taken as given; nothing in this class ties it to InnerType, ImExType or
            ' CheckNoteType.
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F32014E
    Public Property ImExType() As Integer
        '功能:进出口类型
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320167
    Public Property StatementType() As Integer
        '功能:结算类型
        Get
            StatementType = lStatementType
        End Get
        Set(ByVal Value As Integer)
            If lStatementType <> Value Then
                lStatementType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320203
    Public Property StatementDate() As DateTime
        '功能:结算日期
        Get
            StatementDate = dtStatementDate
        End Get
        Set(ByVal Value As DateTime)
            If dtStatementDate <> Value Then
                dtStatementDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320212
    Public Property ApplyFlag() As Integer
        '功能:提出审核标志
        Get
            ApplyFlag = lApplyFlag
        End Get
        Set(ByVal Value As Integer)
            ' The apply flag, date and person are three independent properties, and setting one
            ' leaves the others at their current values.
            If lApplyFlag <> Value Then
                lApplyFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320276
    Public Property ApplyDate() As DateTime
        '功能:提出审核申请日
        Get
            ApplyDate = dtApplyDate
        End Get
        Set(ByVal Value As DateTime)
            If dtApplyDate <> Value Then
                dtApplyDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320285
    Public Property ApplyPersonNo() As String
        '功能:提出审核申请人
        Get
            ApplyPersonNo = strApplyPersonNo
        End Get
        Set(ByVal Value As String)
            If strApplyPersonNo <> Value Then
                strApplyPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320311
    Public Property FinishFlag() As Integer
        '功能:完成标志
        Get
            FinishFlag = lFinishFlag
        End Get
        Set(ByVal Value As Integer)
            If lFinishFlag <> Value Then
                lFinishFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320331
    Public Property FinishDate() As DateTime
        '功能:完成日期
        Get
            FinishDate = dtFinishDate
        End Get
        Set(ByVal Value As DateTime)
            If dtFinishDate <> Value Then
                dtFinishDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F320340
    Public Property FinishPersonNo() As String
        '功能:完成人
        Get
            FinishPersonNo = strFinishPersonNo
        End Get
        Set(ByVal Value As String)
            If strFinishPersonNo <> Value Then
                strFinishPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F32038C
    Public Property PrintFlag() As Integer
        '功能:结算单打印标志
        Get
            PrintFlag = lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            ' As with the apply fields, the print flag, date and person must each be set by the
            ' caller; none is filled from the others.
            If lPrintFlag <> Value Then
                lPrintFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F32039B
    Public Property PrintDate() As DateTime
        '功能:结算单打印日期
        Get
            PrintDate = dtPrintDate
        End Get
        Set(ByVal Value As DateTime)
            If dtPrintDate <> Value Then
                dtPrintDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F330011
    Public Property PrintPersonNo() As String
        '功能:结算单打印人
        Get
            PrintPersonNo = strPrintPersonNo
        End Get
        Set(ByVal Value As String)
            If strPrintPersonNo <> Value Then
                strPrintPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F330029
    Public Property DeleteFlag() As Integer
        '功能:删除标志(0-未删除 1-已删除)
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            ' Changing this flag only changes the stored column on the next save. Unlike Delete,
            ' the row stays in the table, and the status does not become Deleted.
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F330041
    Public Property DeleteDate() As DateTime
        '功能:删除日期
        Get
            DeleteDate = dtDeleteDate
        End Get
        Set(ByVal Value As DateTime)
            If dtDeleteDate <> Value Then
                dtDeleteDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F330089
    Public Property DeletePersonNo() As String
        '功能:删除人
        Get
            DeletePersonNo = strDeletePersonNo
        End Get
        Set(ByVal Value As String)
            If strDeletePersonNo <> Value Then
                strDeletePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F330098
    Public Property InnerFeeType() As Integer
        '功能:数据来源
        Get
            InnerFeeType = lInnerFeeType
        End Get
        Set(ByVal Value As Integer)
            If lInnerFeeType <> Value Then
                lInnerFeeType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F3300E1
    Public Property LatestDate() As DateTime
        '功能:最后修改日期
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As DateTime)
            ' Not stamped automatically. SaveToDB writes whatever date is held here, so an update
            ' keeps the previous value unless the caller sets a new one before saving.
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B4F3300F0
    Public Property LatestPersonNo() As String
        '功能:最后修改人
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B63C802BB
    Public Property InnerType() As Integer
        '功能:内部栏位判定
        Get
            InnerType = linnertype
        End Get
        Set(ByVal Value As Integer)
            ' Both SQL builders write this to the InnerType column, and LoadDataFromDB reads it
            ' back by column name.
            If linnertype <> Value Then
                linnertype = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Together with CheckToDate this bounds a review period. Neither setter compares the two, so a
    ''' start later than the end is stored as given.
    ''' </summary>
    Public Property CheckFromDate() As Date
        '功能:审核开始日期
        Get
            CheckFromDate = dtCheckFromDate

        End Get
        Set(ByVal value As Date)
            If dtCheckFromDate <> value Then
                dtCheckFromDate = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckToDate() As Date
        '功能:审核结束日期
        Get
            CheckToDate = dtCheckToDate

        End Get
        Set(ByVal value As Date)
            If dtCheckToDate <> value Then
                dtCheckToDate = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each of the seven flag properties below holds one integer column. Both SQL builders write
    ''' them in the same fixed order as their declarations.
    ''' </summary>
    Public Property ISFMSFlag() As Integer
        '功能:是否费用单
        Get
            ISFMSFlag = lISFMSFlag

        End Get
        Set(ByVal value As Integer)
            If lISFMSFlag <> value Then
                lISFMSFlag = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISTMSFlag() As Integer
        '功能:是否TMS结算单
        Get
            ISTMSFlag = lISTMSFlag

        End Get
        Set(ByVal value As Integer)
            If lISTMSFlag <> value Then
                lISTMSFlag = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ISWMSFlag() As Integer
        '功能:是否WMS结算单
        Get
            ISWMSFlag = lISWMSFlag

        End Get
        Set(ByVal value As Integer)
            If lISWMSFlag <> value Then
                lISWMSFlag = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISCMSFlag() As Integer
        '功能:是否清关结算单
        Get
            ISCMSFlag = lISCMSFlag

        End Get
        Set(ByVal value As Integer)
            If lISCMSFlag <> value Then
                lISCMSFlag = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ISFTMSFlag() As Integer
        '功能:是否杂费结算单
        Get
            ISFTMSFlag = lISFTMSFlag

        End Get
        Set(ByVal value As Integer)
            If lISFTMSFlag <> value Then
                lISFTMSFlag = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ISOtherFlag1() As Integer
        '功能:是否其它结算单1
        Get
            ISOtherFlag1 = lISOtherFlag1

        End Get
        Set(ByVal value As Integer)
            If lISOtherFlag1 <> value Then
                lISOtherFlag1 = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ISOtherFlag2() As Integer
        '功能:是否其它结算单2
        Get
            ISOtherFlag2 = lISOtherFlag2

        End Get
        Set(ByVal value As Integer)
            If lISOtherFlag2 <> value Then
                lISOtherFlag2 = value
                '状态发生了变化
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The warehouse code is written as a quoted text column after passing through
    ''' SB_FormatSQLString.
    ''' </summary>
    Public Property WarehouseNo() As String
        '功能:审核仓库
        Get
            WarehouseNo = strWarehouseNo
        End Get
        Set(ByVal Value As String)
            If strWarehouseNo <> Value Then
                strWarehouseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '##ModelId=3D5B40DE0347
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '功能:从数据库中装载对象,通过类属性的主键来装载对象
        '参数:_
        '       lKey:主关键字的值,如果对象有多个关键字,通过调用Property Key_i(i=1,2,3...)来赋值
        '返回:装载对象成功,返回.T.;否则,返回.F.
        '错误:
        '_______________________________________________________

        If lKey < 0 Then
            ' A negative argument, including the default -1, means "use the key already held".
            lKey = lCheckNoteID
        End If

        ' A new or cleared object holds -1, so LoadFromDB() with no argument returns False here
        ' without running any query.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        ' LoadDataFromDB writes the row's columns straight into the fields. It does not set the
        ' key or the status; this branch does.
        If LoadDataFromDB(lKey) Then
            ' For example, LoadFromDB(42) on an object that held 7 ends holding 42, but only when
            ' the read succeeded.
            lCheckNoteID = lKey
            ' A freshly loaded object is marked DBValid, so a SaveToDB straight after a load
            ' sends nothing until a property is changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid
            LoadFromDB = True
        Else
            ' Any failure, including a missing row or a failure partway through filling the
            ' fields, ends with the object New, key -1 and every field at its default, rather than
            ' half-loaded.
            Call ClearData()
            LoadFromDB = False
        End If

    End Function


    '##ModelId=3D5B52B303D9
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '功能:复制一个对象,通过类属性的主键来装载对象
        '参数:_
        '       lKey:主关键字的值,如果对象有多个关键字,通过调用Property Key_i(i=1,2,3...)来赋值
        '返回:装载对象成功,返回.T.;否则,返回.F.
        '错误:
        '_______________________________________________________

        If lKey < 0 Then
            ' As in LoadFromDB, a negative argument falls back to the held key, and a key that is
            ' still negative fails without a query.
            lKey = lCheckNoteID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' If the object already holds this row as last saved, the in-memory values are reused with
        ' no database read. As on the reload path, the ID is cleared and the status flips to New.
        ' After a plain LoadFromDB the status is DBValid, so that case takes this path too.
        If lKey = lCheckNoteID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid Then
            lCheckNoteID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoNew
            CopyFromDB = True
            Exit Function
        End If

        '装载对象
        If LoadFromDB(lKey) Then
            ' LoadFromDB left the object DBValid. Clearing the key and setting New turn it into an
            ' unsaved copy: the next SaveToDB runs GetInsertSQL and gets a fresh ID, and the
            ' source row is not modified.
            lCheckNoteID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoNew
            CopyFromDB = True
        Else
            ' On failure LoadFromDB has already called ClearData, so the object is blank here
            ' rather than a partial copy.
            CopyFromDB = False
        End If


    End Function


    '##ModelId=3D5B41000213
    Public Function SaveToDB() As Boolean
        '功能:把对象存入数据库
        '参数:_
        '返回:装载对象成功,返回.T.;否则,返回.F.
        '错误:
        '_______________________________________________________
        Dim strSQL As String

        strSQL = String.Empty
        Try
            ' The status alone chooses the action: New inserts, ValueChanged updates, DBValid
            ' returns True with no SQL, and any other value, such as Deleted, fails with an error
            ' message.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cdoNew
                    '存入数据库:生成插入记录SQL语句
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves out CheckNoteID, so the key comes back from
                    ' DB_GetInsertID. The returned value is stored whatever it is, and only a
                    ' positive value counts as success.
                    lCheckNoteID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCheckNoteID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid
                        SaveToDB = True
                    Else
                        ' The status stays New, so calling SaveToDB again retries the insert
                        ' rather than switching to an update.
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cdoValueChanged
                    '更新数据库
                    strSQL = GetUpdateSQL()
                    ' The statement sets every column, not only the changed ones, on the row whose
                    ' key is in lCheckNoteID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Back to DBValid, so a second SaveToDB with no property change in between
                        ' sends nothing.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid
                    SaveToDB = True
                Case Else
                    ' No method of this class sets Deleted itself; that status arrives only
                    ' through the ObjStatus setter, and ChangeObjStatus keeps it.
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch Exp As Exception
            ' An exception from building or running the SQL becomes False plus its message. The
            ' status is left as it was, so a retry takes the same branch.
            strErrorMsg = Exp.Message
            SaveToDB = False
        End Try

    End Function


    '##ModelId=3D5B410F025A
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '功能:从数据库中删除对象,通过类属性的主键来删除对象
        '参数:_
        '       lKey:主关键字的值,如果对象有多个关键字,通过调用Property Key_i(i=1,2,3...)来赋值
        '返回:删除对象成功,返回.T.;否则,返回.F.
        '错误:
        '_______________________________________________________
        Dim strSQL As String

        strSQL = String.Empty
        '确认关键字的值
        If lKey < 0 Then
            lKey = lCheckNoteID
        End If

        ' With no argument and no held key, the call fails before any query and sets its own
        ' message.
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Exit Function
        End If

        ' Reading the row first confirms it exists before the delete runs. It also overwrites the
        ' fields with that row's values, even when lKey differs from the held key, and they keep
        ' those values if the delete below fails.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If

        '删除
        strSQL = "Delete From SvcCheckNote Where CheckNoteID= " & lKey
        ' The key is an Integer, so it is appended as bare digits; key 42 gives Delete From
        ' SvcCheckNote Where CheckNoteID= 42.
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Together with ClearData this leaves the object New with key -1. A SaveToDB after
                ' a successful delete therefore inserts a blank row instead of touching the
                ' removed one.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoNew
                '清空数据
                Call ClearData()
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch Exp As Exception
            ' As in SaveToDB, an exception becomes a False result, and its message is kept in
            ' ErrorMessage.
            strErrorMsg = Exp.Message
            Delete = False
        End Try

    End Function

    '##ModelId=3D5B51600203
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '功能:从数据库中装载对象,通过lKey装载对象数据
        '参数:_
        '       lKey:主关键字的值
        '返回:装载对象数据成功,返回.T.;否则,返回.F.
        '错误:
        '_______________________________________________________
        Dim rs As DataTable
        Dim strSQL As String

        Try
            ' Every column comes back and each read below looks its column up by name. A missing
            ' column throws, the Catch block handles it, and the method returns False.
            strSQL = "Select * From SvcCheckNote Where CheckNoteID= " & lKey
            rs = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            '初始化变量
            If rs Is Nothing Then
                ' A Nothing result and an empty table both fail before any field is touched;
                ' LoadFromDB then clears the fields anyway.
                LoadDataFromDB = False
                Exit Function
            End If

            If rs.Rows.Count = 0 Then
                LoadDataFromDB = False
                Exit Function
            End If

            ' Only the first row is used. Text columns go through SB_MyTrim, numeric ones through
            ' SB_MyVal and then CInt or CDec, and dates through DB_MyDate.
            strCheckNoteFlowCode = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckNoteFlowCode"))                 '内部流水单号
            strCheckNoteCode = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckNoteCode"))                         '审核单号
            ' If SB_MyVal yields a fraction, CInt rounds it to the nearest integer with ties to
            ' even: 2.5 becomes 2 and 3.5 becomes 4.
            lCheckNoteType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("CheckNoteType")))                           '审核单类型
            strDepartmentNo = G_objService.SB_MyTrim(rs.Rows(0).Item("DepartmentNo"))                           '所属办事处
            strSectionNo = G_objService.SB_MyTrim(rs.Rows(0).Item("SectionNo"))                                 '所属部门
            dtMakingDate = G_objService.DB_MyDate(rs.Rows(0).Item("MakingDate"))                                '制单日期
            strMakingPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("MakingPersonNo"))                       '制单人
            strCheckObjectNo = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckObjectNo"))                         '检查对象
            strCheckContactNo = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckContactNo"))                       '检查对象联系人
            strCheckContactTel = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckContactTel"))                     '检查对象联系电话
            strCheckContactEmail = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckContactEmail"))                 '检查对象联系邮箱
            lCheckStatus = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("CheckStatus")))                               '单据状态
            strCheckNote = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckNote"))                                 '单据审核备注
            lCheckOverFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("CheckOverFlag")))                           '审核完成标志
            dtCheckOverDate = G_objService.DB_MyDate(rs.Rows(0).Item("CheckOverDate"))                           '审核完成日期
            strCheckOverPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("CheckOverPersonNo"))                   '审核完成人
            lChkCurrType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ChkCurrType")))                                '付运币种
            ' CDec keeps the fractional part, so rates such as 6.8254 are held without rounding to
            ' an integer.
            cChkExchRate = CDec(G_objService.SB_MyVal(rs.Rows(0).Item("ChkExchRate")))                                '付运汇率
            lChkCdtDbtType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ChkCdtDbtType")))                             '付运收付类型
            cChkTotalAmount = CDec(G_objService.SB_MyVal(rs.Rows(0).Item("ChkTotalAmount")))                           '付运合计原币
            cChkTotalDebitRMB = CDec(G_objService.SB_MyVal(rs.Rows(0).Item("ChkTotalDebitRMB")))                       '付运合计借方
            cChkTotalCreditRMB = CDec(G_objService.SB_MyVal(rs.Rows(0).Item("ChkTotalCreditRMB")))                     '付运合计贷方
            lAirSeaType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("AirSeaType")))                                  '空海运标记
            lImExType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ImExType")))                                      '进出口类型
            lStatementType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("StatementType")))                            '结算类型
            dtStatementDate = G_objService.DB_MyDate(rs.Rows(0).Item("StatementDate"))                           '结算日期
            lApplyFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ApplyFlag")))                                    '提出申请标志
            dtApplyDate = G_objService.DB_MyDate(rs.Rows(0).Item("ApplyDate"))                                   '提出审核申请日
            strApplyPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("ApplyPersonNo"))                         '提出申请人
            lFinishFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("FinishFlag")))                                  '完成标志
            dtFinishDate = G_objService.DB_MyDate(rs.Rows(0).Item("FinishDate"))                                 '完成日期
            strFinishPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("FinishPersonNo"))                       '完成人
            lPrintFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("PrintFlag")))                                    '结算单打印标志
            dtPrintDate = G_objService.DB_MyDate(rs.Rows(0).Item("PrintDate"))                                   '结算单打印日期
            strPrintPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("PrintPersonNo"))                         '结算单打印人
            lDeleteFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("DeleteFlag")))                                  '删除标志
            dtDeleteDate = G_objService.DB_MyDate(rs.Rows(0).Item("DeleteDate"))                                 '删除日期
            strDeletePersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("DeletePersonNo"))                       '删除人
            lInnerFeeType = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("InnerFeeType")))                              '数据来源
            dtLatestDate = G_objService.DB_MyDate(rs.Rows(0).Item("LatestDate"))                                 '最后修改日期
            strLatestPersonNo = G_objService.SB_MyTrim(rs.Rows(0).Item("LatestPersonNo"))                       '最后修改人
            linnertype = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("innertype")))                                    '内部栏位判定

            ' The seven flag columns are read exactly like the other integer codes, through
            ' SB_MyVal and CInt.
            lISFMSFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISFMSFlag")))                         '是否产生过费用
            lISTMSFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISTMSFlag")))                            '是否产生运输费结算单
            lISWMSFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISWMSFlag")))                            '是否产生分拔结算单
            lISCMSFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISCMSFlag")))                                '是否产生清关结算单
            lISFTMSFlag = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISFTMSFlag")))                          '是否存在杂费结算单
            lISOtherFlag1 = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISOtherFlag1")))              '是否存在其它1结算单
            lISOtherFlag2 = CInt(G_objService.SB_MyVal(rs.Rows(0).Item("ISOtherFlag2")))              '是否存在其它2结算单
            strWarehouseNo = G_objService.SB_MyTrim(rs.Rows(0).Item("WarehouseNo"))               '审核仓库
            ' The period dates are read last. Order does not matter here, because each read is by
            ' column name rather than by position.
            dtCheckFromDate = G_objService.DB_MyDate(rs.Rows(0).Item("CheckFromDate"))
            dtCheckToDate = G_objService.DB_MyDate(rs.Rows(0).Item("CheckToDate"))

            ' The key and the status are left for the caller to set; LoadFromDB assigns both after
            ' this returns True.
            LoadDataFromDB = True

        Catch Exp As Exception
            ' Failures go to the Sys_WriteDebug log, not to ErrorMessage, so LoadFromDB's caller
            ' sees only False.
            Call G_objService.Sys_WriteDebug("SvcCheckNote.LoadDataFromDB", Exp.Message)
            LoadDataFromDB = False
        End Try

    End Function

    '##ModelId=3D6A3F200045
    Public Function GetUpdateSQL() As String
        '功能:生成更新数据库SQL语句
        '参数:_
        '返回:SQL语句
        '错误:
        '_______________________________________________________
        Dim strSQL As String

        ' The statement is built by concatenation. Text values go in single quotes after
        ' SB_FormatSQLString, dates go in quotes in yyyy-MM-dd HH:mm:ss form, and integers and
        ' decimals go in bare.
        strSQL = "Update SvcCheckNote Set "
        strSQL &= "CheckNoteFlowCode ='" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
        strSQL &= "CheckNoteCode ='" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
        ' For example, a CheckNoteType of 3 appends CheckNoteType =3, to the statement.
        strSQL &= "CheckNoteType =" & lCheckNoteType & ","
        strSQL &= "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The format keeps whole seconds, so any fraction of a second in the field is not sent.
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "CheckObjectNo ='" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
        strSQL &= "CheckContactNo ='" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
        strSQL &= "CheckContactTel ='" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
        strSQL &= "CheckContactEmail ='" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
        strSQL &= "CheckStatus =" & lCheckStatus & ","
        strSQL &= "CheckNote ='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL &= "CheckOverFlag =" & lCheckOverFlag & ","
        strSQL &= "CheckOverDate ='" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "CheckOverPersonNo ='" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
        strSQL &= "ChkCurrType =" & lChkCurrType & ","
        strSQL &= "ChkExchRate =" & cChkExchRate & ","
        strSQL &= "ChkCdtDbtType =" & lChkCdtDbtType & ","
        strSQL &= "ChkTotalAmount =" & cChkTotalAmount & ","
        strSQL &= "ChkTotalDebitRMB =" & cChkTotalDebitRMB & ","
        strSQL &= "ChkTotalCreditRMB =" & cChkTotalCreditRMB & ","
        strSQL &= "AirSeaType =" & lAirSeaType & ","
        strSQL &= "ImExType =" & lImExType & ","
        strSQL &= "StatementType =" & lStatementType & ","
        strSQL &= "StatementDate ='" & Format(dtStatementDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ApplyFlag =" & lApplyFlag & ","
        strSQL &= "ApplyDate ='" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ApplyPersonNo ='" & G_objService.SB_FormatSQLString(strApplyPersonNo) & "',"
        strSQL &= "FinishFlag =" & lFinishFlag & ","
        strSQL &= "FinishDate ='" & Format(dtFinishDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "FinishPersonNo ='" & G_objService.SB_FormatSQLString(strFinishPersonNo) & "',"
        strSQL &= "PrintFlag =" & lPrintFlag & ","
        strSQL &= "PrintDate ='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "PrintPersonNo ='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL &= "DeleteFlag =" & lDeleteFlag & ","
        strSQL &= "DeleteDate ='" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "DeletePersonNo ='" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL &= "InnerFeeType =" & lInnerFeeType & ","
        ' InnerType comes just before LatestDate both here and in GetInsertSQL. The two builders
        ' list their 52 columns in the same sequence.
        strSQL &= "InnerType =" & linnertype & ","
        strSQL &= "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "ISFMSFlag=" & lISFMSFlag & ","
        strSQL &= "ISTMSFlag=" & lISTMSFlag & ","
        strSQL &= "ISWMSFlag=" & lISWMSFlag & ","
        strSQL &= "ISCMSFlag=" & lISCMSFlag & ","
        strSQL &= "ISFTMSFlag=" & lISFTMSFlag & ","
        strSQL &= "ISOtherFlag1=" & lISOtherFlag1 & ","
        strSQL &= "ISOtherFlag2=" & lISOtherFlag2 & ","
        strSQL &= "WarehouseNo ='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        strSQL &= "CheckFromDate ='" & Format(dtCheckFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last assignment has no trailing comma, because the WHERE clause follows directly.
        strSQL &= "CheckToDate ='" & Format(dtCheckToDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' SaveToDB reaches this only in the ValueChanged state, which normally follows a load or
        ' an insert that set a real key; a key of 42 ends the statement with Where CheckNoteID
        ' =42.
        strSQL &= " Where CheckNoteID =" & lCheckNoteID
        GetUpdateSQL = strSQL

    End Function

    '##ModelId=3D6A3F380110
    Public Function GetInsertSQL() As String
        '功能:生成插入数据库SQL语句
        '参数:_
        '返回:生成插入数据库SQL语句
        '错误:
        '_______________________________________________________
        Dim strSQL As String

        ' CheckNoteID is not in the column list; the database supplies it, and SaveToDB reads it
        ' back through DB_GetInsertID.
        strSQL = "Insert Into SvcCheckNote ("
        strSQL &= "CheckNoteFlowCode,"
        strSQL &= "CheckNoteCode,"
        strSQL &= "CheckNoteType,"
        strSQL &= "DepartmentNo,"
        strSQL &= "SectionNo,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "CheckObjectNo,"
        strSQL &= "CheckContactNo,"
        strSQL &= "CheckContactTel,"
        strSQL &= "CheckContactEmail,"
        strSQL &= "CheckStatus,"
        strSQL &= "CheckNote,"
        strSQL &= "CheckOverFlag,"
        strSQL &= "CheckOverDate,"
        strSQL &= "CheckOverPersonNo,"
        strSQL &= "ChkCurrType,"
        strSQL &= "ChkExchRate,"
        strSQL &= "ChkCdtDbtType,"
        strSQL &= "ChkTotalAmount,"
        strSQL &= "ChkTotalDebitRMB,"
        strSQL &= "ChkTotalCreditRMB,"
        strSQL &= "AirSeaType,"
        strSQL &= "ImExType,"
        strSQL &= "StatementType,"
        strSQL &= "StatementDate,"
        strSQL &= "ApplyFlag,"
        strSQL &= "ApplyDate,"
        strSQL &= "ApplyPersonNo,"
        strSQL &= "FinishFlag,"
        strSQL &= "FinishDate,"
        strSQL &= "FinishPersonNo,"
        strSQL &= "PrintFlag,"
        strSQL &= "PrintDate,"
        strSQL &= "PrintPersonNo,"
        strSQL &= "DeleteFlag,"
        strSQL &= "DeleteDate,"
        strSQL &= "DeletePersonNo,"
        strSQL &= "InnerFeeType,"
        strSQL &= "InnerType,"
        strSQL &= "LatestDate,"
        strSQL &= "LatestPersonNo,"
        strSQL &= "ISFMSFlag,"
        strSQL &= "ISTMSFlag,"
        strSQL &= "ISWMSFlag,"
        strSQL &= "ISCMSFlag,"
        strSQL &= "ISFTMSFlag,"
        strSQL &= "ISOtherFlag1,"
        strSQL &= "ISOtherFlag2,"
        strSQL &= "WarehouseNo,"
        strSQL &= "CheckFromDate,"
        strSQL &= "CheckToDate"


        ' The values must follow exactly the order of the 52 column names above. Adding or moving
        ' a column means editing both lists, and also GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
        ' Integers are appended without quotes; a CheckNoteType of 0 adds just 0, followed by a
        ' comma.
        strSQL &= lCheckNoteType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
        strSQL &= lCheckStatus & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL &= lCheckOverFlag & ","
        strSQL &= "'" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
        strSQL &= lChkCurrType & ","
        strSQL &= cChkExchRate & ","
        strSQL &= lChkCdtDbtType & ","
        strSQL &= cChkTotalAmount & ","
        strSQL &= cChkTotalDebitRMB & ","
        strSQL &= cChkTotalCreditRMB & ","
        strSQL &= lAirSeaType & ","
        strSQL &= lImExType & ","
        strSQL &= lStatementType & ","
        strSQL &= "'" & Format(dtStatementDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= lApplyFlag & ","
        strSQL &= "'" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strApplyPersonNo) & "',"
        strSQL &= lFinishFlag & ","
        strSQL &= "'" & Format(dtFinishDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFinishPersonNo) & "',"
        strSQL &= lPrintFlag & ","
        strSQL &= "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL &= lDeleteFlag & ","
        strSQL &= "'" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL &= lInnerFeeType & ","
        strSQL &= linnertype & ","
        strSQL &= "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= lISFMSFlag & ","
        strSQL &= lISTMSFlag & ","
        strSQL &= lISWMSFlag & ","
        strSQL &= lISCMSFlag & ","
        strSQL &= lISFTMSFlag & ","
        strSQL &= lISOtherFlag1 & ","
        strSQL &= lISOtherFlag2 & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        strSQL &= "'" & Format(dtCheckFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last value carries no comma, since the closing parenthesis comes next.
        strSQL &= "'" & Format(dtCheckToDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL &= ")"
        GetInsertSQL = strSQL

    End Function

    '##ModelId=3D5B515E0184
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '功能:清空数据
        '参数:_
        '返回:
        '错误:
        '_______________________________________________________
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoNew
        ' With status New and key -1, a cleared object counts as unsaved: LoadFromDB() with no
        ' argument fails, and SaveToDB inserts.
        lCheckNoteID = -1                                                   '审核主单ID
        strCheckNoteFlowCode = ""                                           '内部流水单号
        strCheckNoteCode = ""                                               '审核单号
        lCheckNoteType = 0                                                  '审核单类型
        strDepartmentNo = ""                                                '所属办事处
        strSectionNo = ""                                                   '所属部门
        ' Every date field gets this same fixed default, and SaveToDB writes it unchanged unless
        ' the caller sets the date.
        dtMakingDate = CDate("1900-01-01")                                  '制单日期
        strMakingPersonNo = ""                                              '制单人
        strCheckObjectNo = ""                                               '检查对象
        strCheckContactNo = ""                                              '检查对象联系人
        strCheckContactTel = ""                                             '检查对象联系电话
        strCheckContactEmail = ""                                           '检查对象联系邮箱
        lCheckStatus = 0                                                    '单据状态
        strCheckNote = ""                                                   '单据审核备注
        lCheckOverFlag = 0                                                  '审核完成标志
        dtCheckOverDate = CDate("1900-01-01")                                  '审核完成日期
        strCheckOverPersonNo = ""                                           '审核完成人
        lChkCurrType = 0                                                    '付运币种
        ' The rate and the three totals start at zero and nothing recomputes them, so a saved
        ' blank object stores zeros.
        cChkExchRate = 0                                                    '付运汇率
        lChkCdtDbtType = 0                                                  '付运收付类型
        cChkTotalAmount = 0                                                 '付运合计原币
        cChkTotalDebitRMB = 0                                               '付运合计借方
        cChkTotalCreditRMB = 0                                              '付运合计贷方
        lAirSeaType = 0                                                     '空海运标记
        lImExType = 0                                                       '进出口类型
        lStatementType = 0                                                  '结算类型
        dtStatementDate = CDate("1900-01-01")                               '结算日期
        lApplyFlag = 0                                                      '提出申请标志
        dtApplyDate = CDate("1900-01-01")                                  '提出审核申请日
        strApplyPersonNo = ""                                               '提出申请人
        lFinishFlag = 0                                                     '完成标志
        dtFinishDate = CDate("1900-01-01")                                '完成日期
        strFinishPersonNo = ""                                              '完成人
        lPrintFlag = 0                                                      '结算单打印标志
        dtPrintDate = CDate("1900-01-01")                                   '结算单打印日期
        strPrintPersonNo = ""                                               '结算单打印人
        lDeleteFlag = 0                                                     '删除标志
        dtDeleteDate = CDate("1900-01-01")                                   '删除日期
        strDeletePersonNo = ""                                              '删除人
        lInnerFeeType = 0                                                   '数据来源
        linnertype = 0                                                      '内部栏位判定
        dtLatestDate = CDate("1900-01-01")                                   '最后修改日期
        strLatestPersonNo = ""                                              '最后修改人
        dtCheckFromDate = CDate("1900-01-01")                               '审核开始日期
        dtCheckToDate = CDate("1900-01-01")                               '审核结束日期
        ' The flags start at 0 like the other integer codes; none of them is derived from
        ' CheckNoteType or from any other field.
        lISFMSFlag = 0                         '是否产生过费用
        lISTMSFlag = 0                            '是否产生运输费结算单
        lISWMSFlag = 0                            '是否产生分拔结算单
        lISCMSFlag = 0                                '是否产生清关结算单
        lISFTMSFlag = 0                          '是否存在杂费结算单
        lISOtherFlag1 = 0                '是否存在其它1结算单
        lISOtherFlag2 = 0                '是否存在其它2结算单
        strWarehouseNo = ""                '审核仓库

    End Sub

    '##ModelId=3D5B5ACA0167
    Private Sub SetDefaultNew()
        '功能:清空数据
        '参数:_
        '返回:
        '错误:
        '_______________________________________________________
        Call ClearData()

    End Sub

    '##ModelId=3D5B4C010204
    Private Sub ChangeObjStatus()
        '功能:根据对象原来状态确定变化后状态
        '返回:对象状态
        '错误:
        '_______________________________________________________
        Select Case lObjStatus
            ' Only the DBValid case changes anything. New, ValueChanged and Deleted are left as
            ' they are, and a value outside these four falls through unchanged.
            Case CalvoBex.SysConst.SysObjStatusConstants.cdoNew
                '当前是新建状态,状态不变
                'lObjStatus：0-新建
            Case CalvoBex.SysConst.SysObjStatusConstants.cdoValueChanged
                '当前是已更新状态,状态不变
                'lObjStatus：2-已更新
            Case CalvoBex.SysConst.SysObjStatusConstants.cdoDBValid
                '当前是数据库有效状态,变成已更新状态
                'lObjStatus：1-数据库有效
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cdoValueChanged
            ' Deleted stays Deleted, so after that status has been forced through ObjStatus,
            ' further edits still leave SaveToDB refusing to save.
            Case CalvoBex.SysConst.SysObjStatusConstants.cdoDeleted
                '当前是已删除状态,状态不变
                'lObjStatus：3-已删除
        End Select

    End Sub

    Public Sub New()
        MyBase.New()
        ' SetDefaultNew only calls ClearData, so each new instance starts as New with key -1 and
        ' every field at its default value.
        SetDefaultNew()
    End Sub

End Class
