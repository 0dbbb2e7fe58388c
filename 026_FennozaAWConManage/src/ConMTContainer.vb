''' <summary>
''' Holds one row of the ConMTContainer table in memory and moves it to and from the database
''' through the shared G_objService, which SetService assigns. A status value drives saving:
''' ClearData, run by the constructor, sets 0 for a new row, LoadFromDB sets 1 after a read, and any
''' setter that really changes a value moves 1 to 2 through ChangeObjStatus. SaveToDB then sends an
''' INSERT for 0 or an UPDATE keyed on ContainerCode for 2, and sends nothing for 1. CopyFromDB
''' loads a row but drops the status to 0, so the next save inserts it as a new record. Delete
''' removes a row by key. AddStatusAccLog writes a status change straight into the table and logs it
''' to SysAccLog without touching the in-memory fields.
''' </summary>
Public Class ConMTContainer
    Inherits System.Object

    ''' <summary>
    ''' Persistence state that SaveToDB reads and ChangeObjStatus moves. 0 means the data is still
    ''' to be inserted, 1 means it matches the stored row, and 2 means it changed after a load or
    ''' save. 3 is listed only as an unexpected value. ClearData resets it to 0, LoadFromDB sets 1,
    ''' and successful saves set 1.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Last error text, read through ErrorMessage. Explicit failures overwrite it with a fixed
    ''' message, while the error handlers append the runtime error text to whatever it already
    ''' holds. Nothing in the class empties it, so it still carries old text after later calls
    ''' succeed.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. LoadFromDB, CopyFromDB and Delete fall back to it when no key is passed, and
    ''' GetUpdateSQL puts it in the Where clause, so its value at save time decides which row an
    ''' update hits.
    ''' </summary>
    Private strContainerCode As String 'Copy ContainerCode of table ConMTContainer
    Private dtMakingDate As Date 'Copy MakingDate of table ConMTContainer
    Private strMakingPersonNo As String 'Copy MakingPersonNo of table ConMTContainer
    Private lValidFlag As Integer 'Copy ValidFlag of table ConMTContainer
    Private strContainerTypeNo As String 'Copy ContainerTypeNo of table ConMTContainer
    Private strCarrierNo As String 'Copy CarrierNo of table ConMTContainer
    Private strOwnerNo As String 'Copy OwnerNo of table ConMTContainer
    Private strContainerNote As String 'Copy ContainerNote of table ConMTContainer
    Private lStatusType As Integer 'Copy StatusType of table ConMTContainer
    ''' <summary>
    ''' This field and the other ID fields that follow it (PreConManageID, ConStatusID,
    ''' PreConStatusID) reset to -1 in ClearData rather than 0. An object that was never loaded
    ''' therefore writes -1 into those columns when it is inserted.
    ''' </summary>
    Private lConManageID As Integer 'Copy ConManageID of table ConMTContainer
    Private lPreConManageID As Integer 'Copy PreConManageID of table ConMTContainer
    Private lConStatusID As Integer 'Copy ConStatusID of table ConMTContainer
    Private dtBeginRentDate As Date 'Copy BeginRentDate of table ConMTContainer
    Private dtEndRentDate As Date 'Copy EndRentDate of table ConMTContainer
    Private dtBackRentDate As Date 'Copy BackRentDate of table ConMTContainer
    ''' <summary>
    ''' The Decimal amount and measure fields are joined unquoted into both SQL statements and reset
    ''' to 0 by ClearData. The property setters compare them exactly, so 1.5 and 1.50 count as the
    ''' same value.
    ''' </summary>
    Private cDayRentFee As Decimal
    Private dtBeginEnsureDate As Date 'Copy BeginEnsureDate of table ConMTContainer
    Private dtEndEnsureDate As Date 'Copy EndEnsureDate of table ConMTContainer
    Private cEnsureRate As Decimal
    Private cFreeEnsureFee As Decimal
    Private cContainerFee As Decimal
    Private cDayEnsureFee As Decimal
    Private cCapacityCount As Decimal
    Private strContractCode As String 'Copy ContractCode of table ConMTContainer
    Private lNormalFlag As Integer 'Copy NormalFlag of table ConMTContainer
    Private lInsureType As Integer 'Copy InsureType of table ConMTContainer
    Private lSelfFlag As Integer 'Copy SelfFlag of table ConMTContainer
    Private lMautfactureYear As Integer 'Copy MautfactureYear of table ConMTContainer
    Private lBottomOutlet As Integer 'Copy BottomOutlet of table ConMTContainer
    Private lTopDischarge As Integer 'Copy TopDischarge of table ConMTContainer
    Private strReplacementvalue As String 'Copy Replacementvalue of table ConMTContainer
    Private cGrossWeight As Decimal
    Private cTareWeight As Decimal
    Private cPayload As Decimal
    Private strInsuranceValue As String 'Copy InsuranceValue of table ConMTContainer
    Private dtLastInspectionDate As Date 'Copy LastInspectionDate of table ConMTContainer
    Private dtNextInspectionDate As Date 'Copy NextInspectionDate of table ConMTContainer
    Private strSteamArea As String 'Copy SteamArea of table ConMTContainer
    Private strInspectionScope As String 'Copy InspectionScope of table ConMTContainer
    Private strInsuranceNo As String 'Copy InsuranceNo of table ConMTContainer
    Private strShippingBureAu As String 'Copy ShippingBureAu of table ConMTContainer
    Private lTCode As Integer 'Copy TCode of table ConMTContainer
    Private cWorkingpressure As Decimal
    Private lJFA As Integer 'Copy JFA of table ConMTContainer
    Private lAirvalve As Integer 'Copy Airvalve of table ConMTContainer
    Private lManhole As Integer 'Copy Manhole of table ConMTContainer
    Private lSafetyvalve As Integer 'Copy Safetyvalve of table ConMTContainer
    Private lSiphon As Integer 'Copy Siphon of table ConMTContainer
    Private lFramework As Integer 'Copy Framework of table ConMTContainer
    Private lLease As Integer 'Copy Lease of table ConMTContainer
    Private cSurrenderRentFee As Decimal
    Private cAlsoConFee As Decimal
    Private strInsuranceNote As String 'Copy InsuranceNote of table ConMTContainer
    ''' <summary>
    ''' The fields from here to the end of the list behave exactly like the earlier ones. Each one
    ''' appears in LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData, so a new column has to
    ''' be added in all four places, in matching order for the two SQL builders.
    ''' </summary>
    Private strPreContainerCode As String
    Private strEngineCode As String
    Private lEngineStyle As Integer
    Private lEngineLevel As Integer
    Private strEngineSerialCode As String
    Private lEngineRefriger As Integer
    Private lEngineRecord As Integer
    Private lEngineVoltage As Integer
    Private lEngineCondenserChange As Integer
    Private dtEngineDate As Date
    Private strBodyCode As String
    Private lBodyClass As Integer
    Private lMaintainNote As Integer
    Private strMakeCompanyNo As String
    Private lMaterialWD As Integer
    Private lMaterialDC As Integer
    Private lMaterialBC As Integer
    Private lMaterialBH As Integer
    Private lMaterialWC As Integer
    Private dtManufactureDate As Date
    Private strS_SaleNo As String
    Private cS_BuyPrice As Decimal
    Private cS_SalePrice As Decimal
    Private dtS_SaleDate As Date
    Private strS_SalePlaceNo As String
    Private strS_BuyerNo As String
    Private dtS_BuyDate As Date
    Private strS_SaleNote As String
    Private lEngineFacture As Integer
    Private lEngineInsurance As Integer
    Private lEngineCryogenic As Integer
    ''' <summary>
    ''' Resets to -1 in ClearData. In both the Update Set list and the Insert column and value lists
    ''' it is written last, as the only entry without a trailing comma.
    ''' </summary>
    Private lPreConStatusID As Integer
    '----------------------------------------
    '初始化
    '----------------------------------------
    Public Sub New()

        ' Goes through SetDefaultNew to ClearData, so a fresh object starts at status 0 with every
        ' field at its reset value and is inserted on its first SaveToDB. G_objService must
        ' already hold a connected service, for example through SetService, before any database
        ' method runs.
        SetDefaultNew()

    End Sub

    '----------------------------------------
    '设置数据操作的路径
    '----------------------------------------
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' Only a connected service is accepted. When this returns False, whatever G_objService
        ' held before stays in place, and the database methods keep using it.
        If objSvc.DB_IsConnect() = True Then
            ' Every database call in this class goes through G_objService, so this assignment
            ' decides which connection LoadFromDB, SaveToDB, Delete and AddStatusAccLog use.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '----------------------------------------
    '对象状态
    '----------------------------------------
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            objStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            ' Assigning the current value does nothing. Otherwise the new value is stored first
            ' and ChangeObjStatus is then applied to it, so the final status depends on that
            ' method's rules and not only on the value given.
            If lObjStatus <> Value Then
                lObjStatus = Value
                Call ChangeObjStatus()
                ' Assigning 0 is a full reset: SetDefaultNew runs ClearData, which empties the key
                ' and every field. CopyFromDB, by contrast, reaches status 0 while keeping the
                ' loaded data.
                If lObjStatus = 0 Then
                    Call SetDefaultNew()
                End If
            End If

        End Set
    End Property

    '----------------------------------------
    '错误信息
    '----------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '----------------------------------------
    '编号
    '----------------------------------------
    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)

            ' Every setter below follows this pattern. The field changes only when the value
            ' differs, and ChangeObjStatus then marks a loaded object as changed. VB string
            ' comparison treats Nothing as equal to "", so assigning Nothing to an empty field
            ' changes nothing and leaves the status alone.
            If strContainerCode <> Value Then
                '相同不必重新设置,防死循环
                strContainerCode = Value
                ' Changing the key on a loaded object makes the next SaveToDB update the row whose
                ' ContainerCode is the new value, because GetUpdateSQL builds its Where clause
                ' from this field. The row that was originally loaded is left untouched.
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '----------------------------------------
    '制单日期
    '----------------------------------------
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)

            ' Only the date part of this field is written (format yyyy-MM-dd). Two values that
            ' differ only in time of day still count as a change here and move the status to 2,
            ' even though the saved row would be the same.
            If dtMakingDate <> Value Then
                '相同不必重新设置,防死循环
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '----------------------------------------
    '制单人编号
    '----------------------------------------
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            If strMakingPersonNo <> Value Then
                '相同不必重新设置,防死循环
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '----------------------------------------
    '有效标志
    '----------------------------------------
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)

            ' ClearData sets this to 1, unlike most integer flags, which reset to 0. A new record
            ' is therefore inserted with 1 unless a caller changes it.
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜类型编号
    '----------------------------------------
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)

            If strContainerTypeNo <> Value Then
                '相同不必重新设置,防死循环
                strContainerTypeNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '船运编号
    '----------------------------------------
    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)

            If strCarrierNo <> Value Then
                '相同不必重新设置,防死循环
                strCarrierNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '业主编号
    '----------------------------------------
    Public Property OwnerNo() As String
        Get
            OwnerNo = strOwnerNo
        End Get
        Set(ByVal Value As String)

            If strOwnerNo <> Value Then
                '相同不必重新设置,防死循环
                strOwnerNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜备注
    '----------------------------------------
    Public Property ContainerNote() As String
        Get
            ContainerNote = strContainerNote
        End Get
        Set(ByVal Value As String)

            If strContainerNote <> Value Then
                '相同不必重新设置,防死循环
                strContainerNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜状态
    '----------------------------------------
    Public Property StatusType() As Integer
        Get

            StatusType = lStatusType
        End Get
        Set(ByVal Value As Integer)

            ' AddStatusAccLog also writes StatusType, but it updates the table directly and never
            ' touches this field. After calling it, the object can hold an older StatusType than
            ' the row until it is reloaded.
            If lStatusType <> Value Then
                lStatusType = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜管理单位ID
    '----------------------------------------
    Public Property ConManageID() As Integer
        Get
            ConManageID = lConManageID
        End Get
        Set(ByVal Value As Integer)
            ' LoadDataFromDB reads this one through CInt(Val(SB_MyTrim(...))), while
            ' PreConManageID and ConStatusID are read through SB_MyVal. A non-numeric stored text
            ' therefore becomes 0 here.
            If lConManageID <> Value Then
                lConManageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '----------------------------------------
    '起租日期
    '----------------------------------------
    Public Property BeginRentDate() As Date
        Get
            BeginRentDate = dtBeginRentDate
        End Get
        Set(ByVal Value As Date)

            If dtBeginRentDate <> Value Then
                '相同不必重新设置,防死循环
                dtBeginRentDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '止租日期
    '----------------------------------------
    Public Property EndRentDate() As Date
        Get
            EndRentDate = dtEndRentDate
        End Get
        Set(ByVal Value As Date)

            If dtEndRentDate <> Value Then
                '相同不必重新设置,防死循环
                dtEndRentDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '回租日期
    '----------------------------------------
    Public Property BackRentDate() As Date
        Get
            BackRentDate = dtBackRentDate
        End Get
        Set(ByVal Value As Date)

            If dtBackRentDate <> Value Then
                '相同不必重新设置,防死循环
                dtBackRentDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '日租金
    '----------------------------------------
    Public Property DayRentFee() As Decimal
        Get
            DayRentFee = cDayRentFee
        End Get
        Set(ByVal Value As Decimal)

            ' Decimal comparison is by value, so setting 1.50 on a field holding 1.5 counts as no
            ' change, and the object keeps status 1.
            If cDayRentFee <> Value Then
                '相同不必重新设置,防死循环
                cDayRentFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '起保日期
    '----------------------------------------
    Public Property BeginEnsureDate() As Date
        Get
            BeginEnsureDate = dtBeginEnsureDate
        End Get
        Set(ByVal Value As Date)

            If dtBeginEnsureDate <> Value Then
                '相同不必重新设置,防死循环
                dtBeginEnsureDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '止保日期
    '----------------------------------------
    Public Property EndEnsureDate() As Date
        Get
            EndEnsureDate = dtEndEnsureDate
        End Get
        Set(ByVal Value As Date)

            If dtEndEnsureDate <> Value Then
                '相同不必重新设置,防死循环
                dtEndEnsureDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '保险费率
    '----------------------------------------
    Public Property EnsureRate() As Decimal
        Get
            EnsureRate = cEnsureRate
        End Get
        Set(ByVal Value As Decimal)

            ' No code in the class relates this rate to ContainerFee or DayEnsureFee. Each of
            ' these values is stored and saved exactly as given, and none is computed from the
            ' others.
            If cEnsureRate <> Value Then
                '相同不必重新设置,防死循环
                cEnsureRate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '免赔额
    '----------------------------------------
    Public Property FreeEnsureFee() As Decimal
        Get
            FreeEnsureFee = cFreeEnsureFee
        End Get
        Set(ByVal Value As Decimal)

            If cFreeEnsureFee <> Value Then
                '相同不必重新设置,防死循环
                cFreeEnsureFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜保险金额
    '----------------------------------------
    Public Property ContainerFee() As Decimal
        Get
            ContainerFee = cContainerFee
        End Get
        Set(ByVal Value As Decimal)

            If cContainerFee <> Value Then
                '相同不必重新设置,防死循环
                cContainerFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '日保险费
    '----------------------------------------
    Public Property DayEnsureFee() As Decimal
        Get
            DayEnsureFee = cDayEnsureFee
        End Get
        Set(ByVal Value As Decimal)

            If cDayEnsureFee <> Value Then
                '相同不必重新设置,防死循环
                cDayEnsureFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '27个数量
    '----------------------------------------
    Public Property CapacityCount() As Decimal
        Get
            CapacityCount = cCapacityCount
        End Get
        Set(ByVal Value As Decimal)

            If cCapacityCount <> Value Then
                '相同不必重新设置,防死循环
                cCapacityCount = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '合同编号
    '----------------------------------------
    Public Property ContractCode() As String
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)

            If strContractCode <> Value Then
                '相同不必重新设置,防死循环
                strContractCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '日常维护标志 1有  2无
    '----------------------------------------
    Public Property NormalFlag() As Integer
        Get
            NormalFlag = lNormalFlag
        End Get
        Set(ByVal Value As Integer)

            ' The listed codes are 1 and 2, but ClearData resets this to 0 and the setter accepts
            ' any Integer. A new object therefore inserts 0 unless a caller sets a code.
            If lNormalFlag <> Value Then
                lNormalFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '保险相关 1全损赔偿 2海损担保 3海损与其他一般损失担保
    '----------------------------------------
    Public Property InsureType() As Integer
        Get
            InsureType = lInsureType
        End Get
        Set(ByVal Value As Integer)

            ' As with NormalFlag, codes 1 to 3 are listed, the reset value is 0, and the setter
            ' stores any Integer without a range check.
            If lInsureType <> Value Then
                lInsureType = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '自租标志 1自租 2非自租
    '----------------------------------------
    Public Property SelfFlag() As Integer
        Get
            SelfFlag = lSelfFlag
        End Get
        Set(ByVal Value As Integer)

            ' Resets to 0, which is outside the two listed codes. LoadDataFromDB reads it back
            ' with Val, so a stored non-numeric text becomes 0 as well.
            If lSelfFlag <> Value Then
                lSelfFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '----------------------------------------
    ''固有属性
    '----------------------------------------
    '----------------------------------------
    '生产年份 (4位)
    '----------------------------------------
    Public Property MautfactureYear() As Integer
        Get
            MautfactureYear = lMautfactureYear
        End Get
        Set(ByVal Value As Integer)

            ' The four-digit rule in the comment is not checked: any Integer is stored, and
            ' ClearData leaves 0.
            If lMautfactureYear <> Value Then
                lMautfactureYear = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '底部出料装置 1有 2没有
    '----------------------------------------
    Public Property BottomOutlet() As Integer
        Get
            BottomOutlet = lBottomOutlet
        End Get
        Set(ByVal Value As Integer)

            ' BottomOutlet, TopDischarge and the fitting flags further down (JFA through Lease)
            ' are read through SB_MyVal and written into the SQL as bare numbers. Each resets to
            ' 0.
            If lBottomOutlet <> Value Then
                lBottomOutlet = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '顶部卸料装置 1有 2没有
    '----------------------------------------
    Public Property TopDischarge() As Integer
        Get
            TopDischarge = lTopDischarge
        End Get
        Set(ByVal Value As Integer)

            If lTopDischarge <> Value Then
                lTopDischarge = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '----------------------------------------
    '更新价值
    '----------------------------------------
    Public Property Replacementvalue() As String
        Get
            Replacementvalue = strReplacementvalue
        End Get
        Set(ByVal Value As String)

            ' Kept as a String and quoted through SB_FormatSQLString when saved, so the text is
            ' stored as given rather than parsed as a number. InsuranceValue is handled the same
            ' way.
            If strReplacementvalue <> Value Then
                '相同不必重新设置,防死循环
                strReplacementvalue = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '总重量
    '----------------------------------------
    Public Property GrossWeight() As Decimal
        Get
            GrossWeight = cGrossWeight
        End Get
        Set(ByVal Value As Decimal)

            ' GrossWeight, TareWeight and Payload are three separate stored values. No code here
            ' derives Payload from the other two or checks that the three agree.
            If cGrossWeight <> Value Then
                '相同不必重新设置,防死循环
                cGrossWeight = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '柜子重量
    '----------------------------------------
    Public Property TareWeight() As Decimal
        Get
            TareWeight = cTareWeight
        End Get
        Set(ByVal Value As Decimal)

            If cTareWeight <> Value Then
                '相同不必重新设置,防死循环
                cTareWeight = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '净载量
    '----------------------------------------
    Public Property Payload() As Decimal
        Get
            Payload = cPayload
        End Get
        Set(ByVal Value As Decimal)

            If cPayload <> Value Then
                '相同不必重新设置,防死循环
                cPayload = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '保单价值
    '----------------------------------------
    Public Property InsuranceValue() As String
        Get
            InsuranceValue = strInsuranceValue
        End Get
        Set(ByVal Value As String)

            If strInsuranceValue <> Value Then
                '相同不必重新设置,防死循环
                strInsuranceValue = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '上次检测日期
    '----------------------------------------
    Public Property LastInspectionDate() As Date
        Get
            LastInspectionDate = dtLastInspectionDate
        End Get
        Set(ByVal Value As Date)

            If dtLastInspectionDate <> Value Then
                '相同不必重新设置,防死循环
                dtLastInspectionDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '下次检测日期
    '----------------------------------------
    Public Property NextInspectionDate() As Date
        Get
            NextInspectionDate = dtNextInspectionDate
        End Get
        Set(ByVal Value As Date)

            If dtNextInspectionDate <> Value Then
                '相同不必重新设置,防死循环
                dtNextInspectionDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '检测地区
    '----------------------------------------
    Public Property SteamArea() As String
        Get
            SteamArea = strSteamArea
        End Get
        Set(ByVal Value As String)

            If strSteamArea <> Value Then
                '相同不必重新设置,防死循环
                strSteamArea = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '检测范围
    '----------------------------------------
    Public Property InspectionScope() As String
        Get
            InspectionScope = strInspectionScope
        End Get
        Set(ByVal Value As String)

            If strInspectionScope <> Value Then
                '相同不必重新设置,防死循环
                strInspectionScope = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '保险单编号
    '----------------------------------------
    Public Property InsuranceNo() As String
        Get
            InsuranceNo = strInsuranceNo
        End Get
        Set(ByVal Value As String)

            If strInsuranceNo <> Value Then
                '相同不必重新设置,防死循环
                strInsuranceNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '船级社  REGISTRO ITALIANO NAVALE
    '----------------------------------------
    Public Property ShippingBureAu() As String
        Get
            ShippingBureAu = strShippingBureAu
        End Get
        Set(ByVal Value As String)

            If strShippingBureAu <> Value Then
                '相同不必重新设置,防死循环
                strShippingBureAu = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '英代密码
    '----------------------------------------
    Public Property TCode() As Integer
        Get
            TCode = lTCode
        End Get
        Set(ByVal Value As Integer)

            If lTCode <> Value Then
                lTCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '超压工作压力
    '----------------------------------------
    Public Property Workingpressure() As Decimal
        Get
            Workingpressure = cWorkingpressure
        End Get
        Set(ByVal Value As Decimal)

            ' Read through SB_MyVal into a Decimal and written unquoted, like the other Decimal
            ' fields.
            If cWorkingpressure <> Value Then
                '相同不必重新设置,防死循环
                cWorkingpressure = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    'JFA 
    '----------------------------------------
    Public Property JFA() As Integer
        Get
            JFA = lJFA
        End Get
        Set(ByVal Value As Integer)

            If lJFA <> Value Then
                lJFA = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '通气阀 
    '----------------------------------------
    Public Property Airvalve() As Integer
        Get
            Airvalve = lAirvalve
        End Get
        Set(ByVal Value As Integer)

            If lAirvalve <> Value Then
                lAirvalve = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '检查孔 
    '----------------------------------------
    Public Property Manhole() As Integer
        Get
            Manhole = lManhole
        End Get
        Set(ByVal Value As Integer)

            If lManhole <> Value Then
                lManhole = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '安全阀 
    '----------------------------------------
    Public Property Safetyvalve() As Integer
        Get
            Safetyvalve = lSafetyvalve
        End Get
        Set(ByVal Value As Integer)

            If lSafetyvalve <> Value Then
                lSafetyvalve = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '虹吸管 
    '----------------------------------------
    Public Property Siphon() As Integer
        Get
            Siphon = lSiphon
        End Get
        Set(ByVal Value As Integer)

            If lSiphon <> Value Then
                lSiphon = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '---------------------------------------- 
    '支架 
    '----------------------------------------
    Public Property Framework() As Integer
        Get
            Framework = lFramework
        End Get
        Set(ByVal Value As Integer)

            If lFramework <> Value Then
                lFramework = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '租赁
    '----------------------------------------
    Public Property Lease() As Integer
        Get
            Lease = lLease
        End Get
        Set(ByVal Value As Integer)

            If lLease <> Value Then
                lLease = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '日退租金
    '----------------------------------------
    Public Property SurrenderRentFee() As Decimal
        Get
            SurrenderRentFee = cSurrenderRentFee
        End Get
        Set(ByVal Value As Decimal)

            ' SurrenderRentFee and AlsoConFee are saved next to DayRentFee as independent amounts,
            ' and no value here is computed from another.
            If cSurrenderRentFee <> Value Then
                '相同不必重新设置,防死循环
                cSurrenderRentFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '日转计时租金
    '----------------------------------------
    Public Property AlsoConFee() As Decimal
        Get
            AlsoConFee = cAlsoConFee
        End Get
        Set(ByVal Value As Decimal)

            If cAlsoConFee <> Value Then
                '相同不必重新设置,防死循环
                cAlsoConFee = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property
    '----------------------------------------
    '保单备注
    '----------------------------------------
    Public Property InsuranceNote() As String
        Get
            InsuranceNote = strInsuranceNote
        End Get
        Set(ByVal Value As String)

            If strInsuranceNote <> Value Then
                '相同不必重新设置,防死循环
                strInsuranceNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '上一次检查表ID
    Public Property PreContainerCode() As String
        Get
            PreContainerCode = strPreContainerCode
        End Get
        Set(ByVal Value As String)
            ' Saved quoted and read back through SB_MyTrim. The class never looks this code up; it
            ' only stores it alongside the row.
            If strPreContainerCode <> Value Then
                '相同不必重新设置,防死循环
                strPreContainerCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '发电机组编码
    Public Property EngineCode() As String
        Get
            EngineCode = strEngineCode
        End Get
        Set(ByVal Value As String)
            If strEngineCode <> Value Then
                '相同不必重新设置,防死循环
                strEngineCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机组型号
    Public Property EngineStyle() As Integer
        Get
            EngineStyle = lEngineStyle
        End Get
        Set(ByVal Value As Integer)
            ' ClearData resets this to 7 and EngineLevel to 3, not to 0, so a new record carries
            ' those codes unless they are set.
            If lEngineStyle <> Value Then
                lEngineStyle = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '发电机组柴油机额定功率
    Public Property EngineLevel() As Integer
        Get
            EngineLevel = lEngineLevel
        End Get
        Set(ByVal Value As Integer)
            If lEngineLevel <> Value Then
                lEngineLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机组串号
    Public Property EngineSerialCode() As String
        Get
            EngineSerialCode = strEngineSerialCode
        End Get
        Set(ByVal Value As String)
            If strEngineSerialCode <> Value Then
                '相同不必重新设置,防死循环
                strEngineSerialCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机是否有耗材清单 1是 2否
    Public Property EngineRefriger() As Integer
        Get
            EngineRefriger = lEngineRefriger
        End Get
        Set(ByVal Value As Integer)
            If lEngineRefriger <> Value Then
                lEngineRefriger = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机运行记录 1有 2没有
    Public Property EngineRecord() As Integer
        Get
            EngineRecord = lEngineRecord
        End Get
        Set(ByVal Value As Integer)
            If lEngineRecord <> Value Then
                lEngineRecord = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机电压 1有 2没有
    Public Property EngineVoltage() As Integer
        Get
            EngineVoltage = lEngineVoltage
        End Get
        Set(ByVal Value As Integer)
            If lEngineVoltage <> Value Then
                lEngineVoltage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机是否更换过机油 1是 2否
    Public Property EngineCondenserChange() As Integer
        Get
            EngineCondenserChange = lEngineCondenserChange
        End Get
        Set(ByVal Value As Integer)
            If lEngineCondenserChange <> Value Then
                lEngineCondenserChange = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '发电机日期
    Public Property EngineDate() As Date
        Get
            EngineDate = dtEngineDate
        End Get
        Set(ByVal Value As Date)
            ' Unlike the rental, insurance and inspection dates above, EngineDate,
            ' ManufactureDate, S_SaleDate and S_BuyDate are written with hours, minutes and
            ' seconds, so their time of day survives a save.
            If dtEngineDate <> Value Then
                '相同不必重新设置,防死循环
                dtEngineDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜身编号
    Public Property BodyCode() As String
        Get
            BodyCode = strBodyCode
        End Get
        Set(ByVal Value As String)
            If strBodyCode <> Value Then
                '相同不必重新设置,防死循环
                strBodyCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜身类别
    Public Property BodyClass() As Integer
        Get
            BodyClass = lBodyClass
        End Get
        Set(ByVal Value As Integer)
            If lBodyClass <> Value Then
                lBodyClass = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '用户是否有对外维护记录 1有 2没有
    Public Property MaintainNote() As Integer
        Get
            MaintainNote = lMaintainNote
        End Get
        Set(ByVal Value As Integer)
            If lMaintainNote <> Value Then
                lMaintainNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '制造厂商编号
    Public Property MakeCompanyNo() As String
        Get
            MakeCompanyNo = strMakeCompanyNo
        End Get
        Set(ByVal Value As String)
            If strMakeCompanyNo <> Value Then
                '相同不必重新设置,防死循环
                strMakeCompanyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜门密封 1完好 2需更换 3未有配件
    Public Property MaterialWD() As Integer
        Get
            MaterialWD = lMaterialWD
        End Get
        Set(ByVal Value As Integer)
            ' The five material fields reset to 3, which is the last code in their comments, so a
            ' new record starts with that code for each part.
            If lMaterialWD <> Value Then
                lMaterialWD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜门锁 1完好 2需更换 3未有配件
    Public Property MaterialDC() As Integer
        Get
            MaterialDC = lMaterialDC
        End Get
        Set(ByVal Value As Integer)
            If lMaterialDC <> Value Then
                lMaterialDC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜把手 1完好 2需更换 3未有配件
    Public Property MaterialBC() As Integer
        Get
            MaterialBC = lMaterialBC
        End Get
        Set(ByVal Value As Integer)
            If lMaterialBC <> Value Then
                lMaterialBC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜体变形 1完好 2需更换 3未有配件
    Public Property MaterialBH() As Integer
        Get
            MaterialBH = lMaterialBH
        End Get
        Set(ByVal Value As Integer)
            If lMaterialBH <> Value Then
                lMaterialBH = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ' 油漆完好 1完好 2需更换 3未有配件
    Public Property MaterialWC() As Integer
        Get
            MaterialWC = lMaterialWC
        End Get
        Set(ByVal Value As Integer)
            If lMaterialWC <> Value Then
                lMaterialWC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '柜生产日期
    Public Property ManufactureDate() As Date
        Get
            ManufactureDate = dtManufactureDate
        End Get
        Set(ByVal Value As Date)
            If dtManufactureDate <> Value Then
                '相同不必重新设置,防死循环
                dtManufactureDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '销售编号
    Public Property S_SaleNo() As String
        Get
            S_SaleNo = strS_SaleNo
        End Get
        Set(ByVal Value As String)
            If strS_SaleNo <> Value Then
                '相同不必重新设置,防死循环
                strS_SaleNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '购买金额
    Public Property S_BuyPrice() As Decimal
        Get
            S_BuyPrice = cS_BuyPrice
        End Get
        Set(ByVal Value As Decimal)
            ' Purchase and sale prices are stored independently; no margin or comparison between
            ' them is computed here.
            If cS_BuyPrice <> Value Then
                '相同不必重新设置,防死循环
                cS_BuyPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '售出金额
    Public Property S_SalePrice() As Decimal
        Get
            S_SalePrice = cS_SalePrice
        End Get
        Set(ByVal Value As Decimal)
            If cS_SalePrice <> Value Then
                '相同不必重新设置,防死循环
                cS_SalePrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '售出日期
    Public Property S_SaleDate() As Date
        Get
            S_SaleDate = dtS_SaleDate
        End Get
        Set(ByVal Value As Date)
            If dtS_SaleDate <> Value Then
                '相同不必重新设置,防死循环
                dtS_SaleDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '售出地点
    Public Property S_SalePlaceNo() As String
        Get
            S_SalePlaceNo = strS_SalePlaceNo
        End Get
        Set(ByVal Value As String)
            If strS_SalePlaceNo <> Value Then
                '相同不必重新设置,防死循环
                strS_SalePlaceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '卖方编号
    Public Property S_BuyerNo() As String
        Get
            S_BuyerNo = strS_BuyerNo
        End Get
        Set(ByVal Value As String)
            If strS_BuyerNo <> Value Then
                '相同不必重新设置,防死循环
                strS_BuyerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '购买日期
    Public Property S_BuyDate() As Date
        Get
            S_BuyDate = dtS_BuyDate
        End Get
        Set(ByVal Value As Date)
            If dtS_BuyDate <> Value Then
                '相同不必重新设置,防死循环
                dtS_BuyDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '售出备注
    Public Property S_SaleNote() As String
        Get
            S_SaleNote = strS_SaleNote
        End Get
        Set(ByVal Value As String)
            If strS_SaleNote <> Value Then
                '相同不必重新设置,防死循环
                strS_SaleNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData resets EngineFacture to 4 and EngineInsurance and EngineCryogenic to 2. Their
    ''' setters store any Integer.
    ''' </summary>
    Public Property EngineFacture() As Integer
        Get
            EngineFacture = lEngineFacture
        End Get
        Set(ByVal Value As Integer)
            If lEngineFacture <> Value Then
                lEngineFacture = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property EngineInsurance() As Integer
        Get
            EngineInsurance = lEngineInsurance
        End Get
        Set(ByVal Value As Integer)
            If lEngineInsurance <> Value Then
                lEngineInsurance = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EngineCryogenic() As Integer
        Get
            EngineCryogenic = lEngineCryogenic
        End Get
        Set(ByVal Value As Integer)
            If lEngineCryogenic <> Value Then
                lEngineCryogenic = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    
    '上一次的柜状态
    Public Property PreConStatusID() As Integer
        Get
            PreConStatusID = lPreConStatusID
        End Get
        Set(ByVal Value As Integer)
            ' Neither this field nor PreConManageID is filled in when ConStatusID or ConManageID
            ' changes. Keeping the earlier value here is left to the caller, which has to set it
            ' before or alongside the new value.
            If lPreConStatusID <> Value Then
                lPreConStatusID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '上一次的管理单位
    Public Property PreConManageID() As Integer
        Get
            PreConManageID = lPreConManageID
        End Get
        Set(ByVal Value As Integer)
            If lPreConManageID <> Value Then
                lPreConManageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '柜状态
    Public Property ConStatusID() As Integer
        Get
            ConStatusID = lConStatusID
        End Get
        Set(ByVal Value As Integer)
            ' Separate from StatusType. AddStatusAccLog writes only StatusType, so the two columns
            ' can hold different values in the same row.
            If lConStatusID <> Value Then
                lConStatusID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '----------------------------------------
    '----------------------------------------
    '载入指定值的信息
    '如果strKey为""不指定，则使用已ClassKey进行数据读取
    '----------------------------------------
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' bResult becomes True only after a successful read. Every early Exit Function returns the
        ' Boolean default, False.
        Dim bResult As Boolean

        ' A runtime error raised in this method itself jumps to ErrorHandler. Errors inside
        ' LoadDataFromDB are handled there and come back here as a plain False.
        On Error GoTo ErrorHandler '设置错误All

        ' With no key passed, the object's own ContainerCode is read again. For example,
        ' LoadFromDB() on an object keyed "C1" rereads row "C1" and discards any unsaved edits.
        If strKey = "" Then strKey = strContainerCode
        ' Both keys empty: the method returns False without setting strErrorMsg, so ErrorMessage
        ' does not explain this failure.
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(strKey) = True Then
                ' The key is kept exactly as the caller passed it, replacing the trimmed code that
                ' LoadDataFromDB copied from the row.
                strContainerCode = strKey
                bResult = True
            Else
                ' No row was found, or the read failed. The method returns False and leaves the
                ' status as it was.
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' Status 1 marks the object as matching the row. A SaveToDB right after this does nothing
        ' until a setter changes a value.
        lObjStatus = 1 '信息已修正

        LoadFromDB = bResult
        Exit Function

ErrorHandler:

        ' ClearData also sets the status to 0, so after this failure the object is back in the
        ' new-record state with an empty key.
        Call ClearData()
        ' Appends, so text left from an earlier failure stays in front of this error.
        strErrorMsg = strErrorMsg & ErrorToString()

        LoadFromDB = False

    End Function

    '----------------------------------------
    '从数据库Copy数据
    '成功返回True
    '失败返回False和ErrorMessage
    '----------------------------------------
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        ' Same fallback as LoadFromDB: an empty key means the object's own ContainerCode, and when
        ' both are empty the method returns False.
        If strKey = "" Then strKey = strContainerCode
        If strKey = "" Then
            CopyFromDB = False
            Exit Function
        End If

        ' Shortcut when the object already holds that row unchanged (status 1): no database read,
        ' and only the status drops to 0. If the object was edited (status 2), this test fails,
        ' the row is read again, and the edits are lost.
        If strKey = strContainerCode And lObjStatus = 1 Then '已经有指定的信息
            lObjStatus = 0
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) = True Then
            ' Status 0 after a load means SaveToDB will insert. A caller can change ContainerCode
            ' and save to create a new row from the loaded data; setting the key at status 0 keeps
            ' status 0, because ChangeObjStatus leaves 0 alone.
            lObjStatus = 0
            CopyFromDB = True
        Else
            ' LoadFromDB failed. Any message it set stays in strErrorMsg for the caller.
            CopyFromDB = False
        End If

    End Function

    '----------------------------------------
    '存盘
    '----------------------------------------
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler '设置错误All

        ' Without a connection nothing is sent; the message is set and the method returns the
        ' default False.
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                ' Status 0: every column, the key included, goes into one INSERT built by
                ' GetInsertSQL from the current field values.
                Case 0 '新增
                    strSQL = GetInsertSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' After a successful insert or update the status becomes 1. Saving again
                        ' without edits returns True and sends nothing.
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If
                ' Status 2: GetUpdateSQL rewrites every column of the row matched by the current
                ' ContainerCode, not only the properties that changed.
                Case 2 '被更新
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If
                ' Nothing to write; returns True without a database call.
                Case 1 '已更新
                    SaveToDB = True
                ' Reached for 3 or any other value stored through the objStatus setter. The method
                ' returns False and sends no SQL.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        Exit Function

ErrorHandler:
        ' Exceptions from the SQL builders or the service land here. SaveToDB returns False with
        ' the error text appended, and the status keeps its value, so a retry builds and sends the
        ' same kind of statement again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    '----------------------------------------
    '删除在ConMTContainer表中键值为strKey的记录
    '如果strKey=""则删除自身的Key,并清空数据
    '----------------------------------------
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler '设置错误All

        ' An empty key falls back to the object's own key. When both are empty, the method fails
        ' with a message instead of sending a delete with an empty key.
        If strKey = "" Then strKey = strContainerCode
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' Removes every row whose ContainerCode equals the key, which is passed through
            ' SB_FormatSQLString before it is quoted.
            strSQL = "Delete ConMTContainer Where ContainerCode= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' When strKey is this object's own key, it goes to state 0 and ClearData runs
                ' below. A delete of another record leaves this object's data and state as they were.
                If strKey = strContainerCode Then lObjStatus = 0
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' ClearData runs only after the SQL succeeded, and it also empties ContainerCode. A later
        ' Delete() with no argument then fails with the missing-key message.
        If strKey = strContainerCode Then Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    '----------------------------------------
    '按照指定的条件读取数据
    '----------------------------------------
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        ' Reads one row with Select * and copies every column straight into the fields, bypassing
        ' the property setters so the status is not touched. LoadFromDB sets the status
        ' afterwards.
        Dim rds As ADODB.Recordset

        On Error GoTo ErrorHandler

        '取UMT信息
        rds = G_objService.DBConnection.Execute("Select * From ConMTContainer Where ContainerCode = '" & G_objService.SB_FormatSQLString(strKey) & "'")
        ' No matching row: the method returns False without an error message, so LoadFromDB also
        ' returns False with ErrorMessage unchanged.
        If rds.EOF = True Then
            LoadDataFromDB = False
            rds.Close()
            Exit Function
        End If
        ' True is set before the fields are copied. If any conversion below throws, the handler
        ' turns the result back to False.
        LoadDataFromDB = True
        '将所有记录的数据放入变量
        strContainerCode = G_objService.SB_MyTrim(rds.Fields("ContainerCode").Value)
        '制单日期
        dtMakingDate = G_objService.DB_MyDate(rds.Fields("MakingDate").Value)
        '制单人编号
        strMakingPersonNo = G_objService.SB_MyTrim(rds.Fields("MakingPersonNo").Value)
        '有效标志
        lValidFlag = CInt(Val(G_objService.SB_MyTrim(rds.Fields("ValidFlag").Value)))
        '柜类型编号
        strContainerTypeNo = G_objService.SB_MyTrim(rds.Fields("ContainerTypeNo").Value)
        '船运编号
        strCarrierNo = G_objService.SB_MyTrim(rds.Fields("CarrierNo").Value)
        '业主编号
        strOwnerNo = G_objService.SB_MyTrim(rds.Fields("OwnerNo").Value)
        '柜备注
        strContainerNote = G_objService.SB_MyTrim(rds.Fields("ContainerNote").Value)
        '柜状态
        lStatusType = CInt(Val(G_objService.SB_MyTrim(rds.Fields("StatusType").Value)))
        '柜管理单位ID
        lConManageID = CInt(Val(G_objService.SB_MyTrim(rds.Fields("ConManageID").Value)))
        '上一次的管理单位
        lPreConManageID = G_objService.SB_MyVal(rds.Fields("PreConManageID").Value)
        '柜状态
        lConStatusID = G_objService.SB_MyVal(rds.Fields("ConStatusID").Value)
        '起租日期
        dtBeginRentDate = G_objService.DB_MyDate(rds.Fields("BeginRentDate").Value)
        '止租日期
        dtEndRentDate = G_objService.DB_MyDate(rds.Fields("EndRentDate").Value)
        '回租日期
        dtBackRentDate = G_objService.DB_MyDate(rds.Fields("BackRentDate").Value)
        '日租金
        cDayRentFee = CDec(Val(G_objService.SB_MyTrim(rds.Fields("DayRentFee").Value)))
        '起保日期
        dtBeginEnsureDate = G_objService.DB_MyDate(rds.Fields("BeginEnsureDate").Value)
        '止保日期
        dtEndEnsureDate = G_objService.DB_MyDate(rds.Fields("EndEnsureDate").Value)
        '保险费率
        cEnsureRate = CDec(Val(G_objService.SB_MyTrim(rds.Fields("EnsureRate").Value)))
        '免赔额
        cFreeEnsureFee = CDec(Val(G_objService.SB_MyTrim(rds.Fields("FreeEnsureFee").Value)))
        '柜保险金额
        cContainerFee = CDec(Val(G_objService.SB_MyTrim(rds.Fields("ContainerFee").Value)))
        '日保险费
        cDayEnsureFee = CDec(Val(G_objService.SB_MyTrim(rds.Fields("DayEnsureFee").Value)))
        '27个数量
        cCapacityCount = CDec(Val(G_objService.SB_MyTrim(rds.Fields("CapacityCount").Value)))
        '合同编号
        strContractCode = G_objService.SB_MyTrim(rds.Fields("ContractCode").Value)
        '日常维护标志 1有 2无
        lNormalFlag = CInt(Val(G_objService.SB_MyTrim(rds.Fields("NormalFlag").Value)))
        '保险相关 1全损赔偿 2海损担保 3海损与其他一般损失担保
        lInsureType = CInt(Val(G_objService.SB_MyTrim(rds.Fields("InsureType").Value)))
        '自租标志 1自租 2非自租
        lSelfFlag = CInt(Val(G_objService.SB_MyTrim(rds.Fields("SelfFlag").Value)))
        '生产年份 (4位)
        lMautfactureYear = G_objService.SB_MyVal(rds.Fields("MautfactureYear").Value)
        '底部出料装置 1有 2没有
        lBottomOutlet = G_objService.SB_MyVal(rds.Fields("BottomOutlet").Value)
        '顶部卸料装置 1有 2没有
        lTopDischarge = G_objService.SB_MyVal(rds.Fields("TopDischarge").Value)
        '更新价值
        strReplacementvalue = G_objService.SB_MyTrim(rds.Fields("Replacementvalue").Value)
        '总重量
        cGrossWeight = G_objService.SB_MyVal(rds.Fields("GrossWeight").Value)
        '柜子重量
        cTareWeight = G_objService.SB_MyVal(rds.Fields("TareWeight").Value)
        '净载量
        cPayload = G_objService.SB_MyVal(rds.Fields("Payload").Value)
        '保单价值
        strInsuranceValue = G_objService.SB_MyTrim(rds.Fields("InsuranceValue").Value)
        '上次检测日期
        dtLastInspectionDate = G_objService.DB_MyDate(rds.Fields("LastInspectionDate").Value)
        '下次检测日期
        dtNextInspectionDate = G_objService.DB_MyDate(rds.Fields("NextInspectionDate").Value)
        '检测地区
        strSteamArea = G_objService.SB_MyTrim(rds.Fields("SteamArea").Value)
        '检测范围
        strInspectionScope = G_objService.SB_MyTrim(rds.Fields("InspectionScope").Value)
        '保险单编号
        strInsuranceNo = G_objService.SB_MyTrim(rds.Fields("InsuranceNo").Value)
        '船级社  REGISTRO ITALIANO NAVALE
        strShippingBureAu = G_objService.SB_MyTrim(rds.Fields("ShippingBureAu").Value)
        '英代密码
        lTCode = G_objService.SB_MyVal(rds.Fields("TCode").Value)
        '超压工作压力
        cWorkingpressure = G_objService.SB_MyVal(rds.Fields("Workingpressure").Value)
        'JFA
        lJFA = G_objService.SB_MyVal(rds.Fields("JFA").Value)
        '通气阀
        lAirvalve = G_objService.SB_MyVal(rds.Fields("Airvalve").Value)
        '检查孔
        lManhole = G_objService.SB_MyVal(rds.Fields("Manhole").Value)
        '安全阀
        lSafetyvalve = G_objService.SB_MyVal(rds.Fields("Safetyvalve").Value)
        '虹吸管
        lSiphon = G_objService.SB_MyVal(rds.Fields("Siphon").Value)
        '支架
        lFramework = G_objService.SB_MyVal(rds.Fields("Framework").Value)
        '租赁
        lLease = G_objService.SB_MyVal(rds.Fields("Lease").Value)
        '日退租金
        cSurrenderRentFee = G_objService.SB_MyVal(rds.Fields("SurrenderRentFee").Value)
        '日转计时租金
        cAlsoConFee = G_objService.SB_MyVal(rds.Fields("AlsoConFee").Value)
        '保单备注
        strInsuranceNote = G_objService.SB_MyTrim(rds.Fields("InsuranceNote").Value)
        '柜检测前ID
        strPreContainerCode = G_objService.SB_MyTrim(rds.Fields("PreContainerCode").Value)

        ' Text columns go through SB_MyTrim, and the numeric ones above go through SB_MyVal or
        ' CInt(Val(...)). With Val, " 12 " gives 12 and an empty or non-numeric text gives 0. CInt
        ' rounds halves to even, so 2.5 becomes 2, and a value beyond the Integer range makes it
        ' throw into ErrorHandler.
        strEngineCode = G_objService.SB_MyTrim(rds.Fields("EngineCode").Value)
        lEngineStyle = G_objService.SB_MyVal(rds.Fields("EngineStyle").Value)
        lEngineLevel = G_objService.SB_MyVal(rds.Fields("EngineLevel").Value)
        strEngineSerialCode = G_objService.SB_MyTrim(rds.Fields("EngineSerialCode").Value)
        lEngineRefriger = G_objService.SB_MyVal(rds.Fields("EngineRefriger").Value)
        lEngineRecord = G_objService.SB_MyVal(rds.Fields("EngineRecord").Value)
        lEngineVoltage = G_objService.SB_MyVal(rds.Fields("EngineVoltage").Value)
        lEngineCondenserChange = G_objService.SB_MyVal(rds.Fields("EngineCondenserChange").Value)
        dtEngineDate = G_objService.DB_MyDate(rds.Fields("EngineDate").Value)
        strBodyCode = G_objService.SB_MyTrim(rds.Fields("BodyCode").Value)
        lBodyClass = G_objService.SB_MyVal(rds.Fields("BodyClass").Value)
        lMaintainNote = G_objService.SB_MyVal(rds.Fields("MaintainNote").Value)
        strMakeCompanyNo = G_objService.SB_MyTrim(rds.Fields("MakeCompanyNo").Value)
        lMaterialWD = G_objService.SB_MyVal(rds.Fields("MaterialWD").Value)
        lMaterialDC = G_objService.SB_MyVal(rds.Fields("MaterialDC").Value)
        lMaterialBC = G_objService.SB_MyVal(rds.Fields("MaterialBC").Value)
        lMaterialBH = G_objService.SB_MyVal(rds.Fields("MaterialBH").Value)
        lMaterialWC = G_objService.SB_MyVal(rds.Fields("MaterialWC").Value)
        dtManufactureDate = G_objService.DB_MyDate(rds.Fields("ManufactureDate").Value)
        strS_SaleNo = G_objService.SB_MyTrim(rds.Fields("S_SaleNo").Value)
        cS_BuyPrice = G_objService.SB_MyVal(rds.Fields("S_BuyPrice").Value)
        cS_SalePrice = G_objService.SB_MyVal(rds.Fields("S_SalePrice").Value)
        dtS_SaleDate = G_objService.DB_MyDate(rds.Fields("S_SaleDate").Value)
        strS_SalePlaceNo = G_objService.SB_MyTrim(rds.Fields("S_SalePlaceNo").Value)
        strS_BuyerNo = G_objService.SB_MyTrim(rds.Fields("S_BuyerNo").Value)
        dtS_BuyDate = G_objService.DB_MyDate(rds.Fields("S_BuyDate").Value)
        strS_SaleNote = G_objService.SB_MyTrim(rds.Fields("S_SaleNote").Value)
        lEngineFacture = G_objService.SB_MyVal(rds.Fields("EngineFacture").Value)
        lEngineInsurance = G_objService.SB_MyVal(rds.Fields("EngineInsurance").Value)
        lEngineCryogenic = G_objService.SB_MyVal(rds.Fields("EngineCryogenic").Value)
        lPreConStatusID = G_objService.SB_MyVal(rds.Fields("PreConStatusID").Value)
        ' The recordset is closed here on success and in the no-row branch; the handler closes it
        ' when a read fails partway.
        rds.Close()
        Exit Function

ErrorHandler:
        ' Appends the runtime error text and returns False to LoadFromDB, which then returns False
        ' itself.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rds is still Nothing when Execute itself threw, hence the check before Close.
        If Not rds Is Nothing AndAlso rds.State = ADODB.ObjectStateEnum.adStateOpen Then rds.Close()


    End Function
    '----------------------------------------
    '修改速记
    '----------------------------------------
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Builds one UPDATE that sets every column except ContainerCode from the current fields,
        ' then ends with a Where on ContainerCode. Strings are quoted through SB_FormatSQLString,
        ' dates are formatted text in quotes, and numbers are bare.
        strSQL = "Update ConMTContainer Set "
        '制单日期
        strSQL = strSQL & "MakingDate='" & Format$(dtMakingDate, "yyyy-MM-dd") & "',"
        '制单人编号
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '有效标志
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        '柜类型编号
        strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        '船运编号
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        '业主编号
        strSQL = strSQL & "OwnerNo='" & G_objService.SB_FormatSQLString(strOwnerNo) & "',"
        '柜备注
        strSQL = strSQL & "ContainerNote='" & G_objService.SB_FormatSQLString(strContainerNote) & "',"
        '柜状态
        strSQL = strSQL & "StatusType=" & lStatusType & ","
        '柜管理单位ID
        strSQL = strSQL & "ConManageID=" & lConManageID & ","
        '上一个管理单位
        strSQL = strSQL & "PreConManageID=" & lPreConManageID & ","
        '上一个柜状态
        strSQL = strSQL & "ConStatusID=" & lConStatusID & ","
        '起租日期
        strSQL = strSQL & "BeginRentDate='" & Format$(dtBeginRentDate, "yyyy-MM-dd") & "',"
        '止租日期
        strSQL = strSQL & "EndRentDate='" & Format$(dtEndRentDate, "yyyy-MM-dd") & "',"
        '回租日期
        strSQL = strSQL & "BackRentDate='" & Format$(dtBackRentDate, "yyyy-MM-dd") & "',"
        '日租金
        strSQL = strSQL & "DayRentFee=" & cDayRentFee & ","
        '起保日期
        strSQL = strSQL & "BeginEnsureDate='" & Format$(dtBeginEnsureDate, "yyyy-MM-dd") & "',"
        '止保日期
        strSQL = strSQL & "EndEnsureDate='" & Format$(dtEndEnsureDate, "yyyy-MM-dd") & "',"
        '保险费率
        strSQL = strSQL & "EnsureRate=" & cEnsureRate & ","
        '免赔额
        strSQL = strSQL & "FreeEnsureFee=" & cFreeEnsureFee & ","
        '柜保险金额
        strSQL = strSQL & "ContainerFee=" & cContainerFee & ","
        '日保险费
        strSQL = strSQL & "DayEnsureFee=" & cDayEnsureFee & ","
        '27个数量
        strSQL = strSQL & "CapacityCount=" & cCapacityCount & ","
        '合同编号
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        '日常维护标志 1有 2无
        strSQL = strSQL & "NormalFlag=" & lNormalFlag & ","
        '保险相关 1全损赔偿 2海损担保 3海损与其他一般损失担保
        strSQL = strSQL & "InsureType=" & lInsureType & ","
        '自租标志 1自租 2非自租
        strSQL = strSQL & "SelfFlag=" & lSelfFlag & ","
        '生产年份 (4位)
        strSQL = strSQL & "MautfactureYear=" & lMautfactureYear & ","
        '底部出料装置 1有 2没有
        strSQL = strSQL & "BottomOutlet=" & lBottomOutlet & ","
        '顶部卸料装置 1有 2没有
        strSQL = strSQL & "TopDischarge=" & lTopDischarge & ","
        '更新价值
        strSQL = strSQL & "Replacementvalue='" & G_objService.SB_FormatSQLString(strReplacementvalue) & "',"
        '总重量
        strSQL = strSQL & "GrossWeight=" & cGrossWeight & ","
        '柜子重量
        strSQL = strSQL & "TareWeight=" & cTareWeight & ","
        '净载量
        strSQL = strSQL & "Payload=" & cPayload & ","
        '保单价值
        strSQL = strSQL & "InsuranceValue='" & G_objService.SB_FormatSQLString(strInsuranceValue) & "',"
        '上次检测日期
        strSQL = strSQL & "LastInspectionDate='" & Format$(dtLastInspectionDate, "yyyy-MM-dd") & "',"
        '下次检测日期
        strSQL = strSQL & "NextInspectionDate='" & Format$(dtNextInspectionDate, "yyyy-MM-dd") & "',"
        '检测地区
        strSQL = strSQL & "SteamArea='" & G_objService.SB_FormatSQLString(strSteamArea) & "',"
        '检测范围
        strSQL = strSQL & "InspectionScope='" & G_objService.SB_FormatSQLString(strInspectionScope) & "',"
        '保险单编号
        strSQL = strSQL & "InsuranceNo='" & G_objService.SB_FormatSQLString(strInsuranceNo) & "',"
        '船级社  REGISTRO ITALIANO NAVALE
        strSQL = strSQL & "ShippingBureAu='" & G_objService.SB_FormatSQLString(strShippingBureAu) & "',"
        '英代密码
        strSQL = strSQL & "TCode=" & lTCode & ","
        '超压工作压力
        strSQL = strSQL & "Workingpressure=" & cWorkingpressure & ","
        ' The fitting flags are bare Integers. They reset to 0, so an object never given these
        ' values writes 0 into each column.
        strSQL = strSQL & "JFA=" & lJFA & ","
        strSQL = strSQL & "Airvalve=" & lAirvalve & ","
        strSQL = strSQL & "Manhole=" & lManhole & ","
        strSQL = strSQL & "Safetyvalve=" & lSafetyvalve & ","
        strSQL = strSQL & "Siphon=" & lSiphon & ","
        strSQL = strSQL & "Framework=" & lFramework & ","
        strSQL = strSQL & "Lease=" & lLease & ","
        '日退租金
        strSQL = strSQL & "SurrenderRentFee=" & cSurrenderRentFee & ","
        '日转计时租金
        strSQL = strSQL & "AlsoConFee=" & cAlsoConFee & ","
        '保单备注
        strSQL = strSQL & "InsuranceNote='" & G_objService.SB_FormatSQLString(strInsuranceNote) & "',"
        '柜检测前的ID
        strSQL = strSQL & "PreContainerCode='" & G_objService.SB_FormatSQLString(strPreContainerCode) & "',"

        strSQL = strSQL & "EngineCode='" & G_objService.SB_FormatSQLString(strEngineCode) & "',"
        strSQL = strSQL & "EngineStyle=" & G_objService.SB_FormatSQLString(lEngineStyle) & ","
        strSQL = strSQL & "EngineLevel=" & G_objService.SB_FormatSQLString(lEngineLevel) & ","
        strSQL = strSQL & "EngineSerialCode='" & G_objService.SB_FormatSQLString(strEngineSerialCode) & "',"
        strSQL = strSQL & "EngineRefriger=" & lEngineRefriger & ","
        strSQL = strSQL & "EngineRecord=" & lEngineRecord & ","
        strSQL = strSQL & "EngineVoltage=" & lEngineVoltage & ","
        strSQL = strSQL & "EngineCondenserChange=" & lEngineCondenserChange & ","
        ' A date with time keeps its time of day. For example, a value at 14:30 on some day is
        ' written with 14:30:00, while the dates above lose their time.
        strSQL = strSQL & "EngineDate='" & Format$(dtEngineDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BodyCode='" & G_objService.SB_FormatSQLString(strBodyCode) & "',"
        strSQL = strSQL & "BodyClass=" & lBodyClass & ","
        strSQL = strSQL & "MaintainNote=" & G_objService.SB_FormatSQLString(lMaintainNote) & ","
        strSQL = strSQL & "MakeCompanyNo='" & G_objService.SB_FormatSQLString(strMakeCompanyNo) & "',"
        strSQL = strSQL & "MaterialWD=" & lMaterialWD & ","
        strSQL = strSQL & "MaterialDC=" & lMaterialDC & ","
        strSQL = strSQL & "MaterialBC=" & lMaterialBC & ","
        strSQL = strSQL & "MaterialBH=" & lMaterialBH & ","
        strSQL = strSQL & "MaterialWC=" & lMaterialWC & ","
        strSQL = strSQL & "ManufactureDate='" & Format$(dtManufactureDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "S_SaleNo='" & G_objService.SB_FormatSQLString(strS_SaleNo) & "',"
        strSQL = strSQL & "S_BuyPrice=" & cS_BuyPrice & ","
        strSQL = strSQL & "S_SalePrice=" & cS_SalePrice & ","
        strSQL = strSQL & "S_SaleDate='" & Format$(dtS_SaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "S_SalePlaceNo='" & G_objService.SB_FormatSQLString(strS_SalePlaceNo) & "',"
        strSQL = strSQL & "S_BuyerNo='" & G_objService.SB_FormatSQLString(strS_BuyerNo) & "',"
        strSQL = strSQL & "S_BuyDate='" & Format$(dtS_BuyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "S_SaleNote='" & G_objService.SB_FormatSQLString(strS_SaleNote) & "',"
        strSQL = strSQL & "EngineFacture=" & lEngineFacture & ","
        strSQL = strSQL & "EngineInsurance=" & lEngineInsurance & ","
        strSQL = strSQL & "EngineCryogenic=" & lEngineCryogenic & ","
        ' The last Set item carries no comma, because the Where clause follows directly. A column
        ' added after it needs a comma added here.
        strSQL = strSQL & "PreConStatusID=" & lPreConStatusID & ""

        ' The key is read from the field at call time, so a ContainerCode changed since the load
        ' points the update at that new code.
        strSQL = strSQL & " Where ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "'"

        ' Returns only the text; SaveToDB runs it.
        GetUpdateSQL = strSQL
    End Function

    '----------------------------------------
    '新增时速记
    '----------------------------------------
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list comes first, then the value list. Positions must match one for one, so a
        ' column added to one list but not the other shifts every later value into the wrong
        ' column or makes the statement fail.
        strSQL = "Insert Into ConMTContainer ("
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OwnerNo,"
        strSQL = strSQL & "ContainerNote,"
        strSQL = strSQL & "StatusType,"
        strSQL = strSQL & "ConManageID,"
        strSQL = strSQL & "PreConManageID,"
        strSQL = strSQL & "ConStatusID,"
        strSQL = strSQL & "BeginRentDate,"
        strSQL = strSQL & "EndRentDate,"
        strSQL = strSQL & "BackRentDate,"
        strSQL = strSQL & "DayRentFee,"
        strSQL = strSQL & "BeginEnsureDate,"
        strSQL = strSQL & "EndEnsureDate,"
        strSQL = strSQL & "EnsureRate,"
        strSQL = strSQL & "FreeEnsureFee,"
        strSQL = strSQL & "ContainerFee,"
        strSQL = strSQL & "DayEnsureFee,"
        strSQL = strSQL & "CapacityCount,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "NormalFlag,"
        strSQL = strSQL & "InsureType,"
        strSQL = strSQL & "SelfFlag,"
        strSQL = strSQL & "MautfactureYear,"
        strSQL = strSQL & "BottomOutlet,"
        strSQL = strSQL & "TopDischarge,"
        strSQL = strSQL & "Replacementvalue,"
        strSQL = strSQL & "GrossWeight,"
        strSQL = strSQL & "TareWeight,"
        strSQL = strSQL & "Payload,"
        strSQL = strSQL & "InsuranceValue,"
        strSQL = strSQL & "LastInspectionDate,"
        strSQL = strSQL & "NextInspectionDate,"
        strSQL = strSQL & "SteamArea,"
        strSQL = strSQL & "InspectionScope,"
        strSQL = strSQL & "InsuranceNo,"
        strSQL = strSQL & "ShippingBureAu,"
        strSQL = strSQL & "TCode,"
        strSQL = strSQL & "Workingpressure,"
        strSQL = strSQL & "JFA,"
        strSQL = strSQL & "Airvalve,"
        strSQL = strSQL & "Manhole,"
        strSQL = strSQL & "Safetyvalve,"
        strSQL = strSQL & "Siphon,"
        strSQL = strSQL & "Framework,"
        strSQL = strSQL & "Lease,"
        strSQL = strSQL & "SurrenderRentFee,"
        strSQL = strSQL & "AlsoConFee,"
        strSQL = strSQL & "InsuranceNote,"
        strSQL = strSQL & "PreContainerCode,"

        strSQL = strSQL & "EngineCode,"
        strSQL = strSQL & "EngineStyle,"
        strSQL = strSQL & "EngineLevel,"
        strSQL = strSQL & "EngineSerialCode,"
        strSQL = strSQL & "EngineRefriger,"
        strSQL = strSQL & "EngineRecord,"
        strSQL = strSQL & "EngineVoltage,"
        strSQL = strSQL & "EngineCondenserChange,"
        strSQL = strSQL & "EngineDate,"
        strSQL = strSQL & "BodyCode,"
        strSQL = strSQL & "BodyClass,"
        strSQL = strSQL & "MaintainNote,"
        strSQL = strSQL & "MakeCompanyNo,"
        strSQL = strSQL & "MaterialWD,"
        strSQL = strSQL & "MaterialDC,"
        strSQL = strSQL & "MaterialBC,"
        strSQL = strSQL & "MaterialBH,"
        strSQL = strSQL & "MaterialWC,"
        strSQL = strSQL & "ManufactureDate,"
        strSQL = strSQL & "S_SaleNo,"
        strSQL = strSQL & "S_BuyPrice,"
        strSQL = strSQL & "S_SalePrice,"
        strSQL = strSQL & "S_SaleDate,"
        strSQL = strSQL & "S_SalePlaceNo,"
        strSQL = strSQL & "S_BuyerNo,"
        strSQL = strSQL & "S_BuyDate,"
        strSQL = strSQL & "S_SaleNote,"
        strSQL = strSQL & "EngineFacture,"
        strSQL = strSQL & "EngineInsurance,"
        strSQL = strSQL & "EngineCryogenic,"
        strSQL = strSQL & "PreConStatusID"
        ' Values start here, in the same order as the columns above, from ContainerCode to
        ' PreConStatusID.
        strSQL = strSQL & ") Values("

        ' String and date values are wrapped in single quotes, and numbers are not. Strings pass
        ' through SB_FormatSQLString first.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & Format$(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerNote) & "',"
        strSQL = strSQL & lStatusType & ","
        strSQL = strSQL & lConManageID & ","
        strSQL = strSQL & lPreConManageID & ","
        strSQL = strSQL & lConStatusID & ","
        strSQL = strSQL & "'" & Format$(dtBeginRentDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & Format$(dtEndRentDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & Format$(dtBackRentDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & cDayRentFee & ","
        strSQL = strSQL & "'" & Format$(dtBeginEnsureDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & Format$(dtEndEnsureDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & cEnsureRate & ","
        strSQL = strSQL & cFreeEnsureFee & ","
        strSQL = strSQL & cContainerFee & ","
        strSQL = strSQL & cDayEnsureFee & ","
        strSQL = strSQL & cCapacityCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & lNormalFlag & ","
        strSQL = strSQL & lInsureType & ","
        strSQL = strSQL & lSelfFlag & ","
        strSQL = strSQL & lMautfactureYear & ","
        strSQL = strSQL & lBottomOutlet & ","
        strSQL = strSQL & lTopDischarge & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReplacementvalue) & "',"
        strSQL = strSQL & cGrossWeight & ","
        strSQL = strSQL & cTareWeight & ","
        strSQL = strSQL & cPayload & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsuranceValue) & "',"
        strSQL = strSQL & "'" & Format$(dtLastInspectionDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & Format$(dtNextInspectionDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSteamArea) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInspectionScope) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsuranceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShippingBureAu) & "',"
        strSQL = strSQL & lTCode & ","
        strSQL = strSQL & cWorkingpressure & ","
        strSQL = strSQL & lJFA & ","
        strSQL = strSQL & lAirvalve & ","
        strSQL = strSQL & lManhole & ","
        strSQL = strSQL & lSafetyvalve & ","
        strSQL = strSQL & lSiphon & ","
        strSQL = strSQL & lFramework & ","
        strSQL = strSQL & lLease & ","
        strSQL = strSQL & cSurrenderRentFee & ","
        strSQL = strSQL & cAlsoConFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsuranceNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreContainerCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEngineCode) & "',"
        strSQL = strSQL & G_objService.SB_FormatSQLString(lEngineStyle) & ","
        strSQL = strSQL & G_objService.SB_FormatSQLString(lEngineLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEngineSerialCode) & "',"
        strSQL = strSQL & lEngineRefriger & ","
        strSQL = strSQL & lEngineRecord & ","
        strSQL = strSQL & lEngineVoltage & ","
        strSQL = strSQL & lEngineCondenserChange & ","
        ' From EngineDate on, dates keep their time, matching GetUpdateSQL, so an insert and a
        ' later update write these four dates in the same format.
        strSQL = strSQL & "'" & Format$(dtEngineDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBodyCode) & "',"
        strSQL = strSQL & lBodyClass & ","
        strSQL = strSQL & G_objService.SB_FormatSQLString(lMaintainNote) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeCompanyNo) & "',"
        strSQL = strSQL & lMaterialWD & ","
        strSQL = strSQL & lMaterialDC & ","
        strSQL = strSQL & lMaterialBC & ","
        strSQL = strSQL & lMaterialBH & ","
        strSQL = strSQL & lMaterialWC & ","
        strSQL = strSQL & "'" & Format$(dtManufactureDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strS_SaleNo) & "',"
        strSQL = strSQL & cS_BuyPrice & ","
        strSQL = strSQL & cS_SalePrice & ","
        strSQL = strSQL & "'" & Format$(dtS_SaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strS_SalePlaceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strS_BuyerNo) & "',"
        strSQL = strSQL & "'" & Format$(dtS_BuyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strS_SaleNote) & "',"
        strSQL = strSQL & lEngineFacture & ","
        strSQL = strSQL & lEngineInsurance & ","
        strSQL = strSQL & lEngineCryogenic & ","
        ' Last value, with no trailing comma, so the closing parenthesis follows directly.
        strSQL = strSQL & lPreConStatusID & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '清除所有变量的值

    Public Sub ClearData()
        ' Also resets the status, so ClearData is more than a data wipe: afterwards SaveToDB
        ' inserts. The constructor (through SetDefaultNew), the objStatus setter, LoadFromDB on
        ' error, and Delete of the object's own row all call it.
        lObjStatus = 0
        ' An empty key makes LoadFromDB, CopyFromDB and Delete without an argument return False
        ' until a key is set.
        strContainerCode = ""
        '制单日期
        dtMakingDate = CDate("1900-01-01")
        '制单人编号
        strMakingPersonNo = ""
        '有效标志
        lValidFlag = 1
        '柜类型编号
        strContainerTypeNo = ""
        '船运编号
        strCarrierNo = ""
        '业主编号
        strOwnerNo = ""
        '柜备注
        strContainerNote = ""
        '柜状态
        lStatusType = 0
        '柜管理单位ID
        lConManageID = -1
        '上一个管理单位
        lPreConManageID = -1
        '柜状态
        lConStatusID = -1
        '起租日期
        dtBeginRentDate = CDate("1900-01-01")
        '止租日期
        dtEndRentDate = CDate("1900-01-01")
        '回租日期
        dtBackRentDate = CDate("1900-01-01")
        '日租金
        cDayRentFee = 0
        '起保日期
        dtBeginEnsureDate = CDate("1900-01-01")
        '止保日期
        dtEndEnsureDate = CDate("1900-01-01")
        '保险费率
        cEnsureRate = 0
        '免赔额
        cFreeEnsureFee = 0
        '柜保险金额
        cContainerFee = 0
        '日保险费
        cDayEnsureFee = 0
        '27个数量
        cCapacityCount = 0
        '合同编号
        strContractCode = ""
        '日常维护标志 1有 2无
        lNormalFlag = 0
        '保险相关 1全损赔偿 2海损担保 3海损与其他一般损失担保
        lInsureType = 0
        '自租标志 1自租 2非自租
        lSelfFlag = 0
        '生产年份 (4位)
        lMautfactureYear = 0
        '底部出料装置 1有 2没有
        lBottomOutlet = 0
        '顶部卸料装置 1有 2没有
        lTopDischarge = 0
        '更新价值
        strReplacementvalue = ""
        '总重量
        cGrossWeight = 0
        '柜子重量
        cTareWeight = 0
        '净载量
        cPayload = 0
        '保单价值
        strInsuranceValue = ""
        '上次检测日期
        dtLastInspectionDate = CDate("1900-01-01")
        '下次检测日期
        dtNextInspectionDate = CDate("1900-01-01")
        '检测地区
        strSteamArea = ""
        '检测范围
        strInspectionScope = ""
        '保险单编号
        strInsuranceNo = ""
        '船级社  REGISTRO ITALIANO NAVALE
        strShippingBureAu = ""
        '英代密码
        lTCode = 0
        '超压工作压力
        cWorkingpressure = 0
        'JFA
        lJFA = 0
        '通气阀
        lAirvalve = 0
        '检查孔
        lManhole = 0
        '安全阀
        lSafetyvalve = 0
        '虹吸管
        lSiphon = 0
        '支架
        lFramework = 0
        '租赁
        lLease = 0
        '日退租金
        cSurrenderRentFee = 0
        '日转计时租金
        cAlsoConFee = 0
        '保单备注
        strInsuranceNote = ""
        '上一个柜编号
        strPreContainerCode = ""

        ' Engine, body and material fields reset to fixed codes (EngineStyle 7, EngineLevel 3,
        ' EngineRefriger 4, MaintainNote 4, materials 3, and several 2s), not to 0. A record
        ' inserted without setting them stores these codes.
        strEngineCode = ""
        lEngineStyle = 7
        lEngineLevel = 3
        strEngineSerialCode = ""
        lEngineRefriger = 4
        lEngineRecord = 2
        lEngineVoltage = 2
        lEngineCondenserChange = 2
        dtEngineDate = CDate("1900-01-01")
        strBodyCode = ""
        lBodyClass = 0
        lMaintainNote = 4
        strMakeCompanyNo = ""
        lMaterialWD = 3
        lMaterialDC = 3
        lMaterialBC = 3
        lMaterialBH = 3
        lMaterialWC = 3
        dtManufactureDate = CDate("1900-01-01")
        strS_SaleNo = ""
        cS_BuyPrice = 0
        cS_SalePrice = 0
        dtS_SaleDate = CDate("1900-01-01")
        strS_SalePlaceNo = ""
        strS_BuyerNo = ""
        dtS_BuyDate = CDate("1900-01-01")
        strS_SaleNote = ""
        lEngineFacture = 4
        lEngineInsurance = 2
        lEngineCryogenic = 2
        ' -1, like the other ID fields, so a new object never carries a real previous status.
        lPreConStatusID = -1
    End Sub

    ''' <summary>
    ''' Only wraps ClearData. The constructor and the objStatus setter reach the reset through it.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every setter after a real change, and by the objStatus setter. Only status 1
    ''' moves: 0 stays 0, so edits to a new or copied object still end in an insert, and 2 stays 2.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0 '新增
                '仍为新增，无状态转换
            Case 2 '被更新
                '仍为更新，无状态转换
            Case 1 '已更新
                ' This single transition is what makes SaveToDB choose an UPDATE after a load
                ' instead of skipping the save.
                lObjStatus = 2
            Case 3 '已删除
                '不会发生
        End Select
    End Sub


    '记录柜状态变更速记
    Sub AddStatusAccLog(ByVal strContainerCode As String, ByVal lStatusType As Integer, ByVal lOldStatus As Integer)

        ' The parameters strContainerCode and lStatusType hide the fields of the same names. The
        ' method therefore works on whatever container code is given and never reads or changes
        ' this object's key, status field or persistence state. It has no On Error handler, so
        ' exceptions reach the caller.
        Dim strAccLog As String
        Dim strSQL As String

        ' When the old and new status are the same, nothing is written and no log entry is made.
        If lOldStatus = lStatusType Then
            Exit Sub
        End If

        ' Updates only StatusType, directly in the table. When the service returns False, the
        ' message is set and the log step is skipped, so no log entry records a change that was
        ' not stored.
        If G_objService.DB_ExecUpdateSQL("Update ConMTContainer Set StatusType=" & lStatusType & " where ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "'", False) = False Then
            strErrorMsg = "更新数据错误!"
            Exit Sub
        End If

        ' The note shows the old and the new status, each converted by DB_ConstConvert with the
        ' same numeric argument and joined by " 变成 ".
        strAccLog = G_objService.DB_ConstConvert(False, 60210, lOldStatus) & " 变成 " & G_objService.DB_ConstConvert(False, 60210, lStatusType)
        ' The log gets -1 as ID and pay type, 500 as log type, the container code as InvoiceCode,
        ' and empty strings and a zero amount for the rest. Arguments follow GetAccLogSQL's
        ' parameter order, not its column order.
        strSQL = GetAccLogSQL(G_objService, -1, 500, strAccLog, strContainerCode, "", "", "", Decimal.Zero, -1, "", "")
        ' The log insert runs only after the status update succeeded. Its own result is not
        ' looked at.
        G_objService.DB_ExecUpdateSQL(strSQL, False)

    End Sub

    ''' <summary>
    ''' The parameter named G_objService hides the shared variable, so the service passed in
    ''' supplies the formatting, the time and the operator values. The function builds one INSERT
    ''' into SysAccLog and returns it as text.
    ''' </summary>
    Private Function GetAccLogSQL(ByVal G_objService As CalvoBex.SysServer, ByVal lInvoID As Integer, ByVal lLogType As Integer, ByVal strNote As String, ByVal strInvoiceCode As String, ByVal strCallCode As String, ByVal strCheckCode As String, ByVal strSubAccountCode As String, ByVal cOverFeeAmount As Decimal, ByVal lAccountPayType As Integer, ByVal strBankNo As String, ByVal strFeeTypeNo As String) As String
        Dim strSQL As String

        ' Thirteen columns are listed here, and the value list below has thirteen entries in the
        ' same order; both lists must change together.
        strSQL = "Insert Into SysAccLog ("
        strSQL = strSQL & "AccLogType,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "OperateDate,"
        strSQL = strSQL & "OperatePersonNo,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "OperateNote,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "FeeTypeNo"
        strSQL = strSQL & ") Values("

        ' lLogType goes to AccLogType and lInvoID to AccountID, the reverse of their order in the
        ' parameter list.
        strSQL = strSQL & lLogType & ","
        strSQL = strSQL & lInvoID & ","
        ' The time comes from SB_GetTimeNow on the service, not from the local clock, and is
        ' quoted as returned.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        ' The operator number comes from LG_GetParaStr with a fixed argument, so every entry
        ' records whoever that setting returns at call time.
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The Decimal is written unquoted. The Decimal.Zero passed by AddStatusAccLog becomes 0.
        strSQL = strSQL & cOverFeeAmount & ","
        ' strNote, the third parameter, lands in OperateNote, the tenth column.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        strSQL = strSQL & ")"

        ' Returns only the SQL text; the caller decides whether and how to run it.
        GetAccLogSQL = strSQL
    End Function
End Class
