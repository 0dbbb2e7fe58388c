''' <summary>
''' Holds one row of the SvcCusBill table in memory and moves it to and from the database through
''' G_objService, which SetService assigns only when the given service reports a connection. Each
''' column has a private field and a property, and each setter that changes a value calls
''' ChangeObjStatus. That status picks what SaveToDB sends: an INSERT from GetInsertSQL for a New
''' object, an UPDATE from GetUpdateSQL for an enuoldobj one, and nothing for a Saved one.
''' LoadFromDB reads a row by CusBillID through LoadDataFromDB, CopyFromDB turns a row into an
''' unsaved duplicate, and Delete removes a row by key. SaveToDB and Delete report failure with a
''' False return and a reason in ErrorMessage.
''' </summary>
Public Class SvcCusBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that selects SaveToDB's branch. ClearData sets New, LoadFromDB sets
    ''' enuoldobj, a successful save sets Saved, and ChangeObjStatus moves Saved back to enuoldobj
    ''' on any edit. Any other value can only come from the ObjStatus setter and is rejected by
    ''' SaveToDB.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Reason for the last failure reported by SaveToDB or Delete. It is only ever overwritten,
    ''' never cleared by a later success or by ClearData, so read it only right after a call has
    ''' returned False. LoadDataFromDB logs its exceptions instead of writing them here.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row this object maps to. The value -1, set by ClearData, means no row, and the
    ''' negative checks in LoadFromDB, CopyFromDB and Delete rely on that. It is filled from
    ''' DB_GetInsertID after an insert and is the WHERE key of GetUpdateSQL.
    ''' </summary>
    Private lCusBillID As Integer
    ''' <summary>
    ''' ClearData resets this field and lHBillID to -1 rather than 0, so an object saved without
    ''' setting them writes -1 into both columns.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strPreEntryCode As String
    Private strEntryCode As String
    Private strExPortNo As String
    Private strBackCode As String
    ''' <summary>
    ''' The three DateTime fields default to the 1900-01-01 value from ClearData. They are saved as
    ''' text without milliseconds, so an unset date is stored as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtExportDate As DateTime
    Private dtOrderDate As DateTime
    Private strOwnCorpNo As String
    Private strOwnCorpName As String
    Private strTradeCorpNo As String
    Private strTradeCorpName As String
    Private strTransNo As String
    Private strVessleVoyage As String
    Private strMBLCode As String
    Private strTradeModeNo As String
    Private strCutModeNo As String
    Private strPayModeNo As String
    Private strLicenseCode As String
    Private strDestCountryNo As String
    Private strDestPortNo As String
    Private strCargoSource As String
    Private strApproveCode As String
    Private lPayWayNo As Integer
    Private cFrtFee As Decimal
    Private cInsurFee As Decimal
    Private cOtherFee As Decimal
    Private strFrtCurrNo As String
    Private strInsurCurrNo As String
    Private strOtherCurrNo As String
    Private strContractCode As String
    Private lQuantity As Integer
    Private strPackageNo As String
    Private cGrossWt As Decimal
    Private cNetWt As Decimal
    Private strContainerCode As String
    Private strAttDocument As String
    Private strFactory As String
    Private strPayNote As String
    Private strAgentNo As String
    Private strAgentName As String
    Private strCustomNote As String
    Private cWorkFee As Decimal
    Private cMaterialFee As Decimal
    Private dtMakingDate As DateTime
    Private strMakingPersonNo As String
    Private strImExCusTypeNo As String
    Private strDeclCusNo As String
    Private strImExCusNo As String
    Private strDestCorpNo As String
    Private strDestCorpName As String
    Private strVessle As String
    Private strVoyage As String
    Private strStockName As String
    Private strLoadPortNo As String
    Private strTradeAreadNo As String
    Private strTradeCountryNo As String
    Private lFrtType As Integer
    Private lInsurType As Integer
    Private lOtherType As Integer
    Private strMark As String
    Private strPromiseItems As String
    Private strCusUserCode As String

    ''' <summary>
    ''' A new instance starts in the cleared state: status New and CusBillID -1, so a SaveToDB right
    ''' away would insert a row of defaults.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()

    End Sub
    ''' <summary>
    ''' On False, G_objService keeps whatever it held before. Every database method in this class
    ''' goes through that object. The method only reads objSvc, so ByRef leaves the caller's
    ''' variable unchanged.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '设置服务，BS或CS模式

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#Region "属性设置"

    ''' <summary>
    ''' The setter assigns directly and bypasses ChangeObjStatus, so a caller can force SaveToDB's
    ''' branch. For example, setting enuoldobj after assigning CusBillID makes the next save an
    ''' UPDATE of that row. This is the only way enuChangedStatus can be reached, and SaveToDB
    ''' rejects that state.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' leaves the status as it is. On an enuoldobj object, the next SaveToDB then updates the row
    ''' with the new key, and LoadFromDB with no argument reads that key.
    ''' </summary>
    Public Property CusBillID() As Integer
        Get
            CusBillID = lCusBillID
        End Get
        Set(ByVal Value As Integer)
            lCusBillID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every setter from here on follows one pattern: assign and call ChangeObjStatus only when the
    ''' new value differs. Re-assigning the same value therefore keeps a Saved object Saved and
    ''' avoids a needless UPDATE.
    ''' </summary>
    Public Property OrderBillID() As Integer
        '订单ID，所属订单
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        '通知单ID，所属通知单
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreEntryCode() As String
        '通关预录入号
        Get
            PreEntryCode = strPreEntryCode
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and an empty string as equal. Assigning Nothing to a
            ' field that holds empty text neither stores Nothing nor changes the status, while a
            ' non-empty field set to Nothing does store Nothing.
            If strPreEntryCode <> Value Then
                strPreEntryCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EntryCode() As String
        '正式报关单号
        Get
            EntryCode = strEntryCode
        End Get
        Set(ByVal Value As String)
            If strEntryCode <> Value Then
                strEntryCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExPortNo() As String
        '出口（转关出口）指运局
        Get
            ExPortNo = strExPortNo
        End Get
        Set(ByVal Value As String)
            If strExPortNo <> Value Then
                strExPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BackCode() As String
        '回执号
        Get
            BackCode = strBackCode
        End Get
        Set(ByVal Value As String)
            If strBackCode <> Value Then
                strBackCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateTime comparison is exact to the tick. A value that differs only in milliseconds counts
    ''' as a change and marks the object for update, even though the saved text is the same after
    ''' formatting.
    ''' </summary>
    Public Property ExportDate() As DateTime
        '出口日期
        Get
            ExportDate = dtExportDate
        End Get
        Set(ByVal Value As DateTime)
            If dtExportDate <> Value Then
                dtExportDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderDate() As DateTime
        '委托日期
        Get
            OrderDate = dtOrderDate
        End Get
        Set(ByVal Value As DateTime)
            If dtOrderDate <> Value Then
                dtOrderDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OwnCorpNo() As String
        '本方单位代码
        Get
            OwnCorpNo = strOwnCorpNo
        End Get
        Set(ByVal Value As String)
            If strOwnCorpNo <> Value Then
                strOwnCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OwnCorpName() As String
        '本方单位名称
        Get
            OwnCorpName = strOwnCorpName
        End Get
        Set(ByVal Value As String)
            If strOwnCorpName <> Value Then
                strOwnCorpName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeCorpNo() As String
        '外贸单位代码
        Get
            TradeCorpNo = strTradeCorpNo
        End Get
        Set(ByVal Value As String)
            If strTradeCorpNo <> Value Then
                strTradeCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeCorpName() As String
        '外贸单位名称
        Get
            TradeCorpName = strTradeCorpName
        End Get
        Set(ByVal Value As String)
            If strTradeCorpName <> Value Then
                strTradeCorpName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransNo() As String
        Get
            TransNo = strTransNo
        End Get
        Set(ByVal Value As String)
            If strTransNo <> Value Then
                strTransNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleVoyage() As String
        '船次
        Get
            VessleVoyage = strVessleVoyage
        End Get
        Set(ByVal Value As String)
            If strVessleVoyage <> Value Then
                strVessleVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MBLCode() As String
        '提单号
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode <> Value Then
                strMBLCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeModeNo() As String
        '贸易方式
        Get
            TradeModeNo = strTradeModeNo
        End Get
        Set(ByVal Value As String)
            If strTradeModeNo <> Value Then
                strTradeModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CutModeNo() As String
        '监管方式
        Get
            CutModeNo = strCutModeNo
        End Get
        Set(ByVal Value As String)
            If strCutModeNo <> Value Then
                strCutModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayModeNo() As String
        '征免性质
        Get
            PayModeNo = strPayModeNo
        End Get
        Set(ByVal Value As String)
            If strPayModeNo <> Value Then
                strPayModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LicenseCode() As String
        '许可证号
        Get
            LicenseCode = strLicenseCode
        End Get
        Set(ByVal Value As String)
            If strLicenseCode <> Value Then
                strLicenseCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCountryNo() As String
        '指运国（地区）
        Get
            DestCountryNo = strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo <> Value Then
                strDestCountryNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestPortNo() As String
        '指运港
        Get
            DestPortNo = strDestPortNo
        End Get
        Set(ByVal Value As String)
            If strDestPortNo <> Value Then
                strDestPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoSource() As String
        '货源地
        Get
            CargoSource = strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource <> Value Then
                strCargoSource = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApproveCode() As String
        '批准文号
        Get
            ApproveCode = strApproveCode
        End Get
        Set(ByVal Value As String)
            If strApproveCode <> Value Then
                strApproveCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The integer code fields (PayWayNo and the three Type fields) reset to 0 in ClearData. Both
    ''' SQL builders write them unquoted, so an unset code is saved as 0.
    ''' </summary>
    Public Property PayWayNo() As Integer
        '付汇方式
        Get
            PayWayNo = lPayWayNo
        End Get
        Set(ByVal Value As Integer)
            If lPayWayNo <> Value Then
                lPayWayNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal &lt;&gt; compares numeric value, not scale. Setting 5.00 while 5.0 is held counts as
    ''' no change, and the field keeps 5.0, which CStr later writes as 5.0.
    ''' </summary>
    Public Property FrtFee() As Decimal
        '运费
        Get
            FrtFee = cFrtFee
        End Get
        Set(ByVal Value As Decimal)
            If cFrtFee <> Value Then
                cFrtFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InsurFee() As Decimal
        '保险费
        Get
            InsurFee = cInsurFee
        End Get
        Set(ByVal Value As Decimal)
            If cInsurFee <> Value Then
                cInsurFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OtherFee() As Decimal
        '杂费
        Get
            OtherFee = cOtherFee
        End Get
        Set(ByVal Value As Decimal)
            If cOtherFee <> Value Then
                cOtherFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtCurrNo() As String
        '运费标识
        Get
            FrtCurrNo = strFrtCurrNo
        End Get
        Set(ByVal Value As String)
            If strFrtCurrNo <> Value Then
                strFrtCurrNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InsurCurrNo() As String
        '保险费标识
        Get
            InsurCurrNo = strInsurCurrNo
        End Get
        Set(ByVal Value As String)
            If strInsurCurrNo <> Value Then
                strInsurCurrNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OtherCurrNo() As String
        '杂费标识
        Get
            OtherCurrNo = strOtherCurrNo
        End Get
        Set(ByVal Value As String)
            If strOtherCurrNo <> Value Then
                strOtherCurrNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractCode() As String
        '合同编号
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Quantity() As Integer
        '件数
        Get
            Quantity = lQuantity
        End Get
        Set(ByVal Value As Integer)
            If lQuantity <> Value Then
                lQuantity = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        '包装种类
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No relation between GrossWt and NetWt is checked here or on save, and neither property
    ''' limits its range, so negatives are accepted and stored as given.
    ''' </summary>
    Public Property GrossWt() As Decimal
        '毛重
        Get
            GrossWt = cGrossWt
        End Get
        Set(ByVal Value As Decimal)
            If cGrossWt <> Value Then
                cGrossWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetWt() As Decimal
        '净重
        Get
            NetWt = cNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cNetWt <> Value Then
                cNetWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerCode() As String
        '集装箱号（明细）
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode <> Value Then
                strContainerCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AttDocument() As String
        '随附单证
        Get
            AttDocument = strAttDocument
        End Get
        Set(ByVal Value As String)
            If strAttDocument <> Value Then
                strAttDocument = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Factory() As String
        '生产厂家
        Get
            Factory = strFactory
        End Get
        Set(ByVal Value As String)
            If strFactory <> Value Then
                strFactory = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayNote() As String
        '支付说明
        Get
            PayNote = strPayNote
        End Get
        Set(ByVal Value As String)
            If strPayNote <> Value Then
                strPayNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        '承运代理
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentName() As String
        '代理名称
        Get
            AgentName = strAgentName
        End Get
        Set(ByVal Value As String)
            If strAgentName <> Value Then
                strAgentName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNote() As String
        '报关说明
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkFee() As Decimal
        '加工费
        Get
            WorkFee = cWorkFee
        End Get
        Set(ByVal Value As Decimal)
            If cWorkFee <> Value Then
                cWorkFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialFee() As Decimal
        '材料费
        Get
            MaterialFee = cMaterialFee
        End Get
        Set(ByVal Value As Decimal)
            If cMaterialFee <> Value Then
                cMaterialFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class fills MakingDate or MakingPersonNo automatically. Unless a caller sets
    ''' them, they keep the 1900 default and empty text and are saved that way.
    ''' </summary>
    Public Property MakingDate() As DateTime
        '制单日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        '制单人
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

    Public Property ImExCusTypeNo() As String
        '进出标识分类
        Get
            ImExCusTypeNo = strImExCusTypeNo
        End Get
        Set(ByVal Value As String)
            If strImExCusTypeNo <> Value Then
                strImExCusTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeclCusNo() As String
        '报关员代码
        Get
            DeclCusNo = strDeclCusNo
        End Get
        Set(ByVal Value As String)
            If strDeclCusNo <> Value Then
                strDeclCusNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExCusNo() As String
        Get
            ImExCusNo = strImExCusNo
        End Get
        Set(ByVal Value As String)
            If strImExCusNo <> Value Then
                strImExCusNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCorpNo() As String
        '境外收货人代码
        Get
            DestCorpNo = strDestCorpNo
        End Get
        Set(ByVal Value As String)
            If strDestCorpNo <> Value Then
                strDestCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCorpName() As String
        '境外收货人名称
        Get
            DestCorpName = strDestCorpName
        End Get
        Set(ByVal Value As String)
            If strDestCorpName <> Value Then
                strDestCorpName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Vessle() As String
        '运输工具
        Get
            Vessle = strVessle
        End Get
        Set(ByVal Value As String)
            If strVessle <> Value Then
                strVessle = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        '航次
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockName() As String
        '库单号，库单名称
        Get
            StockName = strStockName
        End Get
        Set(ByVal Value As String)
            If strStockName <> Value Then
                strStockName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadPortNo() As String
        '装货港
        Get
            LoadPortNo = strLoadPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadPortNo <> Value Then
                strLoadPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeAreadNo() As String
        '境内目的地
        Get
            TradeAreadNo = strTradeAreadNo
        End Get
        Set(ByVal Value As String)
            If strTradeAreadNo <> Value Then
                strTradeAreadNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeCountryNo() As String
        '贸易国别
        Get
            TradeCountryNo = strTradeCountryNo
        End Get
        Set(ByVal Value As String)
            If strTradeCountryNo <> Value Then
                strTradeCountryNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrtType() As Integer
        '计费方式
        Get
            FrtType = lFrtType
        End Get
        Set(ByVal Value As Integer)
            If lFrtType <> Value Then
                lFrtType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InsurType() As Integer
        '保险费方式
        Get
            InsurType = lInsurType
        End Get
        Set(ByVal Value As Integer)
            If lInsurType <> Value Then
                lInsurType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OtherType() As Integer
        '杂费计费方式
        Get
            OtherType = lOtherType
        End Get
        Set(ByVal Value As Integer)
            If lOtherType <> Value Then
                lOtherType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        '标记唛码
        Get
            Mark = strMark
        End Get
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PromiseItems() As String
        '特别约定项
        Get
            PromiseItems = strPromiseItems
        End Get
        Set(ByVal Value As String)
            If strPromiseItems <> Value Then
                strPromiseItems = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusUserCode() As String
        Get
            CusUserCode = strCusUserCode
        End Get
        Set(ByVal Value As String)
            If strCusUserCode <> Value Then
                strCusUserCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reads row lKey, or the held CusBillID when lKey is omitted or negative; a key of 0 passes
    ''' the check and is queried like any other. On success the key is adopted and the status
    ''' becomes enuoldobj, so even an unedited loaded object takes the UPDATE branch on the next
    ''' SaveToDB.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lCusBillID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' On failure, from a missing row or a read error, ClearData wipes the object, including
        ' unsaved edits and the old CusBillID. This is needed because LoadDataFromDB may have
        ' replaced some fields before throwing. Clearing prevents a mix of two rows' values, and
        ' with the key now -1, a further LoadFromDB() without an argument returns False at the
        ' second check.
        If LoadDataFromDB(lKey) Then
            lCusBillID = lKey
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuoldobj
            Return True
        Else
            Call ClearData()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the fields hold row lKey's values while CusBillID is -1 and
    ''' the status is New. The next SaveToDB then inserts them as a new row that gets its own key.
    ''' Omitting lKey copies the row the object currently holds.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lCusBillID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' When the object already holds row lKey and is saved, nothing is reread. As on the reload
        ' path, CusBillID is set to -1 and the status becomes New.
        If lKey = lCusBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSavedStatus Then
            lCusBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus
            Return True
        End If
        ' Reached when lKey differs from the held key or the object is not Saved. LoadFromDB
        ' rereads the row, so unsaved edits to a held row lKey are replaced by its stored values
        ' before the copy is made. If the read fails, LoadFromDB has already cleared the object
        ' and False is returned.
        If LoadFromDB(lKey) Then
            lCusBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A True return always leaves the status Saved; a Saved object returns True without touching
    ''' the database. Any exception from building or running the SQL is caught, and its message is
    ''' kept in ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus
                    strSQL = GetInsertSQL()
                    ' The returned key is stored before it is checked. After a failed insert,
                    ' CusBillID holds that returned value rather than -1, while the status stays
                    ' New, so a retry sends the INSERT again.
                    lCusBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCusBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSavedStatus
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.enuoldobj
                    ' The UPDATE rewrites every column, not only the ones that changed, and
                    ' targets the row keyed by the current CusBillID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuSavedStatus
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' No edits since the last successful save, so no SQL is sent and the earlier
                ' result stands.
                Case CalvoBex.SysConst.SysObjStatusConstants.enuSavedStatus
                    Return True
                ' Catches enuChangedStatus and any other value assigned through the ObjStatus
                ' setter; such an object cannot be saved until its status is set to New or
                ' enuoldobj.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' An exception leaves the status as it was, so the same save can be retried. If
            ' DB_GetInsertID itself threw, CusBillID keeps its previous value.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes row lKey, or the held CusBillID when lKey is omitted or negative. The row is first
    ''' read through LoadDataFromDB as an existence check, so a missing row fails with a message and
    ''' no DELETE is sent. That read replaces the in-memory fields with row lKey's values but leaves
    ''' CusBillID and the status unchanged.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        If lKey < 0 Then
            lKey = lCusBillID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' If this read throws partway through, some fields may already hold row lKey's values, and
        ' nothing clears them before the False return.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key comes from CStr of an Integer, so the statement holds only a numeric literal.
        ' For example, lKey 42 gives "Delete From SvcCusBill Where CusBillID= 42".
        strSQL = "Delete From SvcCusBill Where CusBillID= " & CStr(lKey)

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete, the object is blank and New with CusBillID -1,
                ' whatever key was passed. A later SaveToDB therefore inserts a fresh row rather
                ' than updating the deleted key.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            ' A thrown delete leaves the fields holding row lKey's values from the existence
            ' check, with CusBillID and the status as they were before the call.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills every field except CusBillID and the status from row lKey, leaving those two to the
    ''' callers. A Nothing result or an empty one returns False with the fields untouched, and only
    ''' row 0 of the result is read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim objTable As DataTable

        Try
            objTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcCusBill Where CusBillID= " & CStr(lKey), False)
            If objTable Is Nothing Then
                Return False
            End If
            If objTable.Rows.Count = 0 Then
                Return False
            End If

            ' Numeric columns pass through SB_MyVal before CInt or CDec, text columns through
            ' SB_MyTrim, and dates through DB_MyDate. CInt rounds a .5 fraction to the nearest
            ' even integer, so 2.5 becomes 2 and 3.5 becomes 4. It throws on values outside
            ' Integer range, and that exception ends in the Catch below.
            lOrderBillID = CInt(G_objService.SB_MyVal(objTable.Rows(0)("OrderBillID")))
            lHBillID = CInt(G_objService.SB_MyVal(objTable.Rows(0)("HBillID")))
            ' A column name missing from the result makes the DataRow indexer throw. That also
            ' lands in the Catch, with the fields assigned before it already replaced.
            strPreEntryCode = G_objService.SB_MyTrim(objTable.Rows(0)("PreEntryCode"))
            strEntryCode = G_objService.SB_MyTrim(objTable.Rows(0)("EntryCode"))
            strExPortNo = G_objService.SB_MyTrim(objTable.Rows(0)("ExPortNo"))
            strBackCode = G_objService.SB_MyTrim(objTable.Rows(0)("BackCode"))
            dtExportDate = G_objService.DB_MyDate(objTable.Rows(0)("ExportDate"))
            dtOrderDate = G_objService.DB_MyDate(objTable.Rows(0)("OrderDate"))
            strOwnCorpNo = G_objService.SB_MyTrim(objTable.Rows(0)("OwnCorpNo"))
            strOwnCorpName = G_objService.SB_MyTrim(objTable.Rows(0)("OwnCorpName"))
            strTradeCorpNo = G_objService.SB_MyTrim(objTable.Rows(0)("TradeCorpNo"))
            strTradeCorpName = G_objService.SB_MyTrim(objTable.Rows(0)("TradeCorpName"))
            strTransNo = G_objService.SB_MyTrim(objTable.Rows(0)("TransNo"))
            strVessleVoyage = G_objService.SB_MyTrim(objTable.Rows(0)("VessleVoyage"))
            strMBLCode = G_objService.SB_MyTrim(objTable.Rows(0)("MBLCode"))
            strTradeModeNo = G_objService.SB_MyTrim(objTable.Rows(0)("TradeModeNo"))
            strCutModeNo = G_objService.SB_MyTrim(objTable.Rows(0)("CutModeNo"))
            strPayModeNo = G_objService.SB_MyTrim(objTable.Rows(0)("PayModeNo"))
            strLicenseCode = G_objService.SB_MyTrim(objTable.Rows(0)("LicenseCode"))
            strDestCountryNo = G_objService.SB_MyTrim(objTable.Rows(0)("DestCountryNo"))
            strDestPortNo = G_objService.SB_MyTrim(objTable.Rows(0)("DestPortNo"))
            strCargoSource = G_objService.SB_MyTrim(objTable.Rows(0)("CargoSource"))
            strApproveCode = G_objService.SB_MyTrim(objTable.Rows(0)("ApproveCode"))
            lPayWayNo = CInt(G_objService.SB_MyVal(objTable.Rows(0)("PayWayNo")))
            cFrtFee = CDec(G_objService.SB_MyVal(objTable.Rows(0)("FrtFee")))
            cInsurFee = CDec(G_objService.SB_MyVal(objTable.Rows(0)("InsurFee")))
            cOtherFee = CDec(G_objService.SB_MyVal(objTable.Rows(0)("OtherFee")))
            strFrtCurrNo = G_objService.SB_MyTrim(objTable.Rows(0)("FrtCurrNo"))
            strInsurCurrNo = G_objService.SB_MyTrim(objTable.Rows(0)("InsurCurrNo"))
            strOtherCurrNo = G_objService.SB_MyTrim(objTable.Rows(0)("OtherCurrNo"))
            strContractCode = G_objService.SB_MyTrim(objTable.Rows(0)("ContractCode"))
            lQuantity = CInt(G_objService.SB_MyVal(objTable.Rows(0)("Quantity")))
            strPackageNo = G_objService.SB_MyTrim(objTable.Rows(0)("PackageNo"))
            cGrossWt = CDec(G_objService.SB_MyVal(objTable.Rows(0)("GrossWt")))
            cNetWt = CDec(G_objService.SB_MyVal(objTable.Rows(0)("NetWt")))
            strContainerCode = G_objService.SB_MyTrim(objTable.Rows(0)("ContainerCode"))
            strAttDocument = G_objService.SB_MyTrim(objTable.Rows(0)("AttDocument"))
            strFactory = G_objService.SB_MyTrim(objTable.Rows(0)("Factory"))
            strPayNote = G_objService.SB_MyTrim(objTable.Rows(0)("PayNote"))
            strAgentNo = G_objService.SB_MyTrim(objTable.Rows(0)("AgentNo"))
            strAgentName = G_objService.SB_MyTrim(objTable.Rows(0)("AgentName"))
            strCustomNote = G_objService.SB_MyTrim(objTable.Rows(0)("CustomNote"))
            cWorkFee = CDec(G_objService.SB_MyVal(objTable.Rows(0)("WorkFee")))
            cMaterialFee = CDec(G_objService.SB_MyVal(objTable.Rows(0)("MaterialFee")))
            dtMakingDate = G_objService.DB_MyDate(objTable.Rows(0)("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("MakingPersonNo"))
            strImExCusTypeNo = G_objService.SB_MyTrim(objTable.Rows(0)("ImExCusTypeNo"))
            strDeclCusNo = G_objService.SB_MyTrim(objTable.Rows(0)("DeclCusNo"))
            strImExCusNo = G_objService.SB_MyTrim(objTable.Rows(0)("ImExCusNo"))
            strDestCorpNo = G_objService.SB_MyTrim(objTable.Rows(0)("DestCorpNo"))
            strDestCorpName = G_objService.SB_MyTrim(objTable.Rows(0)("DestCorpName"))
            strVessle = G_objService.SB_MyTrim(objTable.Rows(0)("Vessle"))
            strVoyage = G_objService.SB_MyTrim(objTable.Rows(0)("Voyage"))
            strStockName = G_objService.SB_MyTrim(objTable.Rows(0)("StockName"))
            strLoadPortNo = G_objService.SB_MyTrim(objTable.Rows(0)("LoadPortNo"))
            strTradeAreadNo = G_objService.SB_MyTrim(objTable.Rows(0)("TradeAreadNo"))
            strTradeCountryNo = G_objService.SB_MyTrim(objTable.Rows(0)("TradeCountryNo"))
            lFrtType = CInt(G_objService.SB_MyVal(objTable.Rows(0)("FrtType")))
            lInsurType = CInt(G_objService.SB_MyVal(objTable.Rows(0)("InsurType")))
            lOtherType = CInt(G_objService.SB_MyVal(objTable.Rows(0)("OtherType")))
            strMark = G_objService.SB_MyTrim(objTable.Rows(0)("Mark"))
            strPromiseItems = G_objService.SB_MyTrim(objTable.Rows(0)("PromiseItems"))
            strCusUserCode = G_objService.SB_MyTrim(objTable.Rows(0)("CusUserCode"))

            Return True
        Catch ex As Exception
            ' Errors go to the debug log under this method's name rather than to ErrorMessage.
            ' LoadFromDB callers see only False, and Delete substitutes its own fixed message.
            G_objService.Sys_WriteDebug("SvcCusBill.LoadDataFromDB", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column from the fields. Text values go through
    ''' SB_FormatSQLString inside single quotes. Integers and decimals are inserted unquoted via
    ''' CStr, which follows the current culture's number format, so decimals rely on a period as the
    ''' decimal separator (12.5D gives 12.5). Dates use the fixed yyyy-MM-dd HH:mm:ss pattern.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        Dim strSQL As String
        strSQL = "Update SvcCusBill Set "
        strSQL = strSQL & "OrderBillID =" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "HBillID =" & CStr(lHBillID) & ","
        strSQL = strSQL & "PreEntryCode ='" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "EntryCode ='" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "ExPortNo ='" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "BackCode ='" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        ' Seconds are the finest unit written, so any milliseconds are dropped; the ClearData
        ' default is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "ExportDate ='" & Format(dtExportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderDate ='" & Format(dtOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OwnCorpNo ='" & G_objService.SB_FormatSQLString(strOwnCorpNo) & "',"
        strSQL = strSQL & "OwnCorpName ='" & G_objService.SB_FormatSQLString(strOwnCorpName) & "',"
        strSQL = strSQL & "TradeCorpNo ='" & G_objService.SB_FormatSQLString(strTradeCorpNo) & "',"
        strSQL = strSQL & "TradeCorpName ='" & G_objService.SB_FormatSQLString(strTradeCorpName) & "',"
        strSQL = strSQL & "TransNo ='" & G_objService.SB_FormatSQLString(strTransNo) & "',"
        strSQL = strSQL & "VessleVoyage ='" & G_objService.SB_FormatSQLString(strVessleVoyage) & "',"
        strSQL = strSQL & "MBLCode ='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "TradeModeNo ='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "CutModeNo ='" & G_objService.SB_FormatSQLString(strCutModeNo) & "',"
        strSQL = strSQL & "PayModeNo ='" & G_objService.SB_FormatSQLString(strPayModeNo) & "',"
        strSQL = strSQL & "LicenseCode ='" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "DestCountryNo ='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "DestPortNo ='" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "CargoSource ='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "ApproveCode ='" & G_objService.SB_FormatSQLString(strApproveCode) & "',"
        strSQL = strSQL & "PayWayNo =" & CStr(lPayWayNo) & ","
        strSQL = strSQL & "FrtFee =" & CStr(cFrtFee) & ","
        strSQL = strSQL & "InsurFee =" & CStr(cInsurFee) & ","
        strSQL = strSQL & "OtherFee =" & CStr(cOtherFee) & ","
        strSQL = strSQL & "FrtCurrNo ='" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "InsurCurrNo ='" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "OtherCurrNo ='" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "ContractCode ='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "Quantity =" & CStr(lQuantity) & ","
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "GrossWt =" & CStr(cGrossWt) & ","
        strSQL = strSQL & "NetWt =" & CStr(cNetWt) & ","
        strSQL = strSQL & "ContainerCode ='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "AttDocument ='" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "Factory ='" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "PayNote ='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "AgentNo ='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "AgentName ='" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "CustomNote ='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "WorkFee =" & CStr(cWorkFee) & ","
        strSQL = strSQL & "MaterialFee =" & CStr(cMaterialFee) & ","
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ImExCusTypeNo ='" & G_objService.SB_FormatSQLString(strImExCusTypeNo) & "',"
        strSQL = strSQL & "DeclCusNo ='" & G_objService.SB_FormatSQLString(strDeclCusNo) & "',"
        strSQL = strSQL & "ImExCusNo ='" & G_objService.SB_FormatSQLString(strImExCusNo) & "',"
        strSQL = strSQL & "DestCorpNo ='" & G_objService.SB_FormatSQLString(strDestCorpNo) & "',"
        strSQL = strSQL & "DestCorpName ='" & G_objService.SB_FormatSQLString(strDestCorpName) & "',"
        strSQL = strSQL & "Vessle ='" & G_objService.SB_FormatSQLString(strVessle) & "',"
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "StockName ='" & G_objService.SB_FormatSQLString(strStockName) & "',"
        strSQL = strSQL & "LoadPortNo ='" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL = strSQL & "TradeAreadNo ='" & G_objService.SB_FormatSQLString(strTradeAreadNo) & "',"
        strSQL = strSQL & "TradeCountryNo ='" & G_objService.SB_FormatSQLString(strTradeCountryNo) & "',"
        strSQL = strSQL & "FrtType =" & CStr(lFrtType) & ","
        strSQL = strSQL & "InsurType =" & CStr(lInsurType) & ","
        strSQL = strSQL & "OtherType =" & CStr(lOtherType) & ","
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "PromiseItems ='" & G_objService.SB_FormatSQLString(strPromiseItems) & "',"
        ' The last assignment has no trailing comma before the WHERE clause. A column added after
        ' it needs a comma added here, and it must also be added to GetInsertSQL, LoadDataFromDB
        ' and ClearData to keep all four in step.
        strSQL = strSQL & "CusUserCode ='" & G_objService.SB_FormatSQLString(strCusUserCode) & "'"
        ' SaveToDB calls this builder only in the enuoldobj state, which LoadFromDB sets only
        ' after adopting a found key. Forcing that state through ObjStatus on a cleared object
        ' yields "Where CusBillID =-1".
        strSQL = strSQL & " Where CusBillID =" & CStr(lCusBillID)

        Return strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list are two separate sequences that must match in order and
    ''' count; any shift between them pairs values with the wrong columns. CusBillID is in neither
    ''' list, because SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into SvcCusBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "PreEntryCode,"
        strSQL = strSQL & "EntryCode,"
        strSQL = strSQL & "ExPortNo,"
        strSQL = strSQL & "BackCode,"
        strSQL = strSQL & "ExportDate,"
        strSQL = strSQL & "OrderDate,"
        strSQL = strSQL & "OwnCorpNo,"
        strSQL = strSQL & "OwnCorpName,"
        strSQL = strSQL & "TradeCorpNo,"
        strSQL = strSQL & "TradeCorpName,"
        strSQL = strSQL & "TransNo,"
        strSQL = strSQL & "VessleVoyage,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "TradeModeNo,"
        strSQL = strSQL & "CutModeNo,"
        strSQL = strSQL & "PayModeNo,"
        strSQL = strSQL & "LicenseCode,"
        strSQL = strSQL & "DestCountryNo,"
        strSQL = strSQL & "DestPortNo,"
        strSQL = strSQL & "CargoSource,"
        strSQL = strSQL & "ApproveCode,"
        strSQL = strSQL & "PayWayNo,"
        strSQL = strSQL & "FrtFee,"
        strSQL = strSQL & "InsurFee,"
        strSQL = strSQL & "OtherFee,"
        strSQL = strSQL & "FrtCurrNo,"
        strSQL = strSQL & "InsurCurrNo,"
        strSQL = strSQL & "OtherCurrNo,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "Quantity,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "GrossWt,"
        strSQL = strSQL & "NetWt,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "AttDocument,"
        strSQL = strSQL & "Factory,"
        strSQL = strSQL & "PayNote,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "AgentName,"
        strSQL = strSQL & "CustomNote,"
        strSQL = strSQL & "WorkFee,"
        strSQL = strSQL & "MaterialFee,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ImExCusTypeNo,"
        strSQL = strSQL & "DeclCusNo,"
        strSQL = strSQL & "ImExCusNo,"
        strSQL = strSQL & "DestCorpNo,"
        strSQL = strSQL & "DestCorpName,"
        strSQL = strSQL & "Vessle,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "StockName,"
        strSQL = strSQL & "LoadPortNo,"
        strSQL = strSQL & "TradeAreadNo,"
        strSQL = strSQL & "TradeCountryNo,"
        strSQL = strSQL & "FrtType,"
        strSQL = strSQL & "InsurType,"
        strSQL = strSQL & "OtherType,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "PromiseItems,"
        strSQL = strSQL & "CusUserCode"
        strSQL = strSQL & ") Values("
        ' The ClearData defaults are written for anything the caller did not set. On a freshly
        ' cleared object, the first two values are -1 and -1, and each date is '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        strSQL = strSQL & "'" & Format(dtExportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnCorpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCorpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCutModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApproveCode) & "',"
        strSQL = strSQL & CStr(lPayWayNo) & ","
        strSQL = strSQL & CStr(cFrtFee) & ","
        strSQL = strSQL & CStr(cInsurFee) & ","
        strSQL = strSQL & CStr(cOtherFee) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & CStr(lQuantity) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & CStr(cGrossWt) & ","
        strSQL = strSQL & CStr(cNetWt) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & CStr(cWorkFee) & ","
        strSQL = strSQL & CStr(cMaterialFee) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImExCusTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeclCusNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImExCusNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCorpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessle) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeAreadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCountryNo) & "',"
        strSQL = strSQL & CStr(lFrtType) & ","
        strSQL = strSQL & CStr(lInsurType) & ","
        strSQL = strSQL & CStr(lOtherType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromiseItems) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusUserCode) & "'"
        strSQL = strSQL & ")"

        Return strSQL

    End Function
    ''' <summary>
    ''' Resets every field to its blank default and the status to New, which SaveToDB treats as an
    ''' insert. Because it is public, calling it on a loaded object detaches the object from its
    ''' row: CusBillID becomes -1 and the next save adds a new row. ErrorMessage is not reset here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus

        ' -1 is the no-row marker that LoadFromDB, CopyFromDB and Delete test for with their
        ' negative checks; the two parent IDs below share the same default.
        lCusBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        strPreEntryCode = ""
        strEntryCode = ""
        strExPortNo = ""
        strBackCode = ""
        ' CDate parses this literal text into a DateTime. The same value is what an unset date is
        ' later saved as by both SQL builders.
        dtExportDate = CDate("1900-01-01")
        dtOrderDate = CDate("1900-01-01")
        strOwnCorpNo = ""
        strOwnCorpName = ""
        strTradeCorpNo = ""
        strTradeCorpName = ""
        strTransNo = ""
        strVessleVoyage = ""
        strMBLCode = ""
        strTradeModeNo = ""
        strCutModeNo = ""
        strPayModeNo = ""
        strLicenseCode = ""
        strDestCountryNo = ""
        strDestPortNo = ""
        strCargoSource = ""
        strApproveCode = ""
        ' Numeric fields reset to 0, unlike the three ID fields above, which reset to -1.
        lPayWayNo = 0
        cFrtFee = 0
        cInsurFee = 0
        cOtherFee = 0
        strFrtCurrNo = ""
        strInsurCurrNo = ""
        strOtherCurrNo = ""
        strContractCode = ""
        lQuantity = 0
        strPackageNo = ""
        cGrossWt = 0
        cNetWt = 0
        strContainerCode = ""
        strAttDocument = ""
        strFactory = ""
        strPayNote = ""
        strAgentNo = ""
        strAgentName = ""
        strCustomNote = ""
        cWorkFee = 0
        cMaterialFee = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strImExCusTypeNo = ""
        strDeclCusNo = ""
        strImExCusNo = ""
        strDestCorpNo = ""
        strDestCorpName = ""
        strVessle = ""
        strVoyage = ""
        strStockName = ""
        strLoadPortNo = ""
        strTradeAreadNo = ""
        strTradeCountryNo = ""
        lFrtType = 0
        lInsurType = 0
        lOtherType = 0
        strMark = ""
        strPromiseItems = ""
        strCusUserCode = ""
    End Sub
    ''' <summary>
    ''' Delegates to ClearData, so a new instance and a cleared one start in exactly the same state.
    ''' </summary>
    Private Sub SetDefaultNew()

        Call ClearData()


    End Sub
    ''' <summary>
    ''' Called by every value-changing setter except CusBillID. Only Saved changes: it drops back to
    ''' enuoldobj so the next SaveToDB runs an UPDATE. New stays New so unsaved objects still
    ''' insert, enuoldobj stays as is, and enuChangedStatus is left alone and stays rejected by
    ''' SaveToDB. Example: load gives enuoldobj, save gives Saved, then setting FrtFee from 0 to 120
    ''' gives enuoldobj, so the next save updates.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuNewStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuoldobj
            Case CalvoBex.SysConst.SysObjStatusConstants.enuSavedStatus
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuoldobj
            Case CalvoBex.SysConst.SysObjStatusConstants.enuChangedStatus
        End Select

    End Sub
End Class
