' Keeps one row of the SvcCusBill table in memory as private fields and moves it to and from the
' database through G_objService, the reference that SetService assigns. LoadFromDB reads a row
' through LoadDataFromDB. CopyFromDB reads a row and then detaches it as a new record. SaveToDB
' writes an INSERT or an UPDATE, built by GetInsertSQL or GetUpdateSQL, depending on lObjStatus.
' Every property setter except CusBillID and ObjStatus calls ChangeObjStatus when its value really
' changes, so a loaded object that nobody edits is not rewritten. LoadDefault prefills fields from
' the order tables, AfterInsert adds a first SvcCusDetail row after each successful insert, and
' SetTotal sums the detail rows back into the quantity and weight fields.
Option Strict Off
Option Explicit On
Imports ADODB


Public Class SvcCusBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle flag that drives SaveToDB. ClearData, the constructor, CopyFromDB and Delete set
    ''' it to New. A successful load, insert or update sets it to Init. ChangeObjStatus moves it
    ''' from Init to Changed. The class's own methods never assign Deleted, but the public ObjStatus
    ''' setter can put any value here.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Specific failures assign a fresh message with "=", while every error handler appends
    ''' ErrorToString() to whatever is already stored. ClearData does not reset it, so read it only
    ''' right after a call has returned False.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means the object is not bound to a stored row; ClearData and CopyFromDB set that value.
    ''' SaveToDB overwrites it with the key returned for a new row. It is the default key for
    ''' LoadFromDB, CopyFromDB and Delete, and the WHERE value in GetUpdateSQL and SetTotal.
    ''' </summary>
    Private lCusBillID As Integer '唯一键

    '==========================================
    '|   属性
    '==========================================
    Private lOrderBillID As Integer '接单ID
    ''' <summary>
    ''' Besides being stored in SvcCusBill, this value is copied into the detail row that
    ''' AfterInsert creates.
    ''' </summary>
    Private lHBillID As Integer '委托ID
    Private strPreEntryCode As String '预录入编号
    Private strEntryCode As String '报关单号
    ''' <summary>
    ''' ExPortNo, TransNo, TradeModeNo, CutModeNo, PayModeNo, PayWayNo and PackageNo are the codes
    ''' that LoadDefault fills from system settings when lType is 0.
    ''' </summary>
    Private strExPortNo As String '出口口岸[sys_tab_exportport]
    Private strBackCode As String '备案号
    ''' <summary>
    ''' ClearData presets both dates to 1900-01-01. Both SQL builders write them as text in
    ''' yyyy-MM-dd HH:mm:ss form, so an unset date is stored as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtExportDate As Date '出口日期
    Private dtOrderDate As Date '订舱日期
    Private strOwnCorpNo As String '经营单位代码
    Private strOwnCorpName As String '经营单位名称*
    Private strTradeCorpNo As String '发货单位编号
    Private strTradeCorpName As String '发货单位名称*
    Private strTransNo As String '运输方式编号[sys_tab_trans]
    Private strVessleVoyage As String '船名航次*
    Private strMBLCode As String '提运单号
    Private strTradeModeNo As String '贸易方式[sys_tab_trademode]
    Private strCutModeNo As String '征免性质[sys_tab_cutmode]
    Private strPayModeNo As String '付汇方式编号[sys_tab_trademode]
    Private strLicenseCode As String '许可证号
    Private strDestCountryNo As String '运往国家[sys_tab_country]
    Private strDestPortNo As String '运往口岸[sys_tab_discountry]
    Private strCargoSource As String '货源地[sys_tab_country]
    Private strApproveCode As String '批准文号
    Private strPayWayNo As String '提货方式编号[sys_tab_payway]
    ''' <summary>
    ''' The Decimal fees, weights and costs are concatenated unquoted into the SQL text by
    ''' GetInsertSQL and GetUpdateSQL.
    ''' </summary>
    Private cFrtFee As Decimal '运杂费
    Private cInsurFee As Decimal '保险费
    Private cOtherFee As Decimal '其他费用
    ''' <summary>
    ''' This is the only field that ClearData presets to a non-empty fixed code. AfterInsert passes
    ''' it to the detail object it builds.
    ''' </summary>
    Private strFrtCurrNo As String '运杂费币种[sys_tab_currtype]
    Private strInsurCurrNo As String '保险费币种[sys_tab_currtype]
    Private strOtherCurrNo As String '其他费用币种[sys_tab_currtype]
    Private strContractCode As String '合同协议编号
    ''' <summary>
    ''' Filled from the order's QuantityCount by LoadDefault, copied as Unit into the first detail
    ''' row, and later recomputed by SetTotal as the sum of the detail Units.
    ''' </summary>
    Private lQuantity As Integer '货物件数
    Private strPackageNo As String '包装种类编号[sys_tab_package]
    ''' <summary>
    ''' LoadDefault sets both weights from the order's WeightCount. SetTotal replaces them with sums
    ''' over the detail rows.
    ''' </summary>
    Private cGrossWt As Decimal '毛重
    Private cNetWt As Decimal '净重
    Private strContainerCode As String '集装箱规格
    Private strAttDocument As String '随附单证
    Private strFactory As String '生产工厂
    Private strPayNote As String '付费说明
    Private strAgentNo As String '外代理编号
    Private strAgentName As String '外代理名称
    Private strCustomNote As String '通关说明
    Private cWorkFee As Decimal '人工成本
    Private cMaterialFee As Decimal '材料成本

    '----新增加的字段
    Private strCargoNameC As String '中文品名*
    ''' <summary>
    ''' strCargoNameC and strMark have no properties and are not written by either SQL builder.
    ''' ClearData does not reset them. Only LoadDefault fills them, and only AfterInsert reads them,
    ''' so they last only until the first insert.
    ''' </summary>
    Private strMark As String '唛头*

    ''' <summary>
    ''' Starts every instance in the New state with ID -1 and default values; no database access
    ''' happens here.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '==========================================
    '|   Property存取
    '==========================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the flag directly and bypasses ChangeObjStatus. A caller can use it to
    ''' force a state, for example Changed, so that the next SaveToDB issues an UPDATE.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data setters, this one does not touch lObjStatus. Changing the key of an Init
    ''' object therefore makes the next SaveToDB do nothing, while setting it and then calling
    ''' LoadFromDB() with no argument loads that row.
    ''' </summary>
    Public Property CusBillID() As Integer
        Get
            CusBillID = lCusBillID
        End Get
        Set(ByVal lVal As Integer)
            lCusBillID = lVal
        End Set
    End Property

    ''' <summary>
    ''' Uses an If block where the other setters use Exit Property; the effect is the same. Example:
    ''' on a loaded (Init) object, 5 changed to 7 makes the status Changed, and assigning 7 again
    ''' leaves it unchanged.
    ''' </summary>
    Public Property OrderBillID() As Integer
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
        Get
            PreEntryCode = strPreEntryCode
        End Get
        Set(ByVal Value As String)
            ' Returning early on an equal value keeps a loaded object in Init when a form writes
            ' back unchanged text, so SaveToDB does not issue a needless UPDATE. In VB string
            ' comparison, Nothing equals "", so assigning Nothing to an empty field counts as no
            ' change.
            If strPreEntryCode = Value Then Exit Property
            strPreEntryCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property EntryCode() As String
        Get
            EntryCode = strEntryCode
        End Get
        Set(ByVal Value As String)
            If strEntryCode = Value Then Exit Property
            strEntryCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ExPortNo() As String
        Get
            ExPortNo = strExPortNo
        End Get
        Set(ByVal Value As String)
            If strExPortNo = Value Then Exit Property
            strExPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BackCode() As String
        Get
            BackCode = strBackCode
        End Get
        Set(ByVal Value As String)
            If strBackCode = Value Then Exit Property
            strBackCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Date equality includes the time part, so the same day with a different time counts as a
    ''' change.
    ''' </summary>
    Public Property ExportDate() As Date
        Get
            ExportDate = dtExportDate
        End Get
        Set(ByVal Value As Date)
            If dtExportDate = Value Then Exit Property
            dtExportDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OrderDate() As Date
        Get
            OrderDate = dtOrderDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderDate = Value Then Exit Property
            dtOrderDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OwnCorpNo() As String
        Get
            OwnCorpNo = strOwnCorpNo
        End Get
        Set(ByVal Value As String)
            If strOwnCorpNo = Value Then Exit Property
            strOwnCorpNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OwnCorpName() As String
        Get
            OwnCorpName = strOwnCorpName
        End Get
        Set(ByVal Value As String)
            If strOwnCorpName = Value Then Exit Property
            strOwnCorpName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TradeCorpNo() As String
        Get
            TradeCorpNo = strTradeCorpNo
        End Get
        Set(ByVal Value As String)
            If strTradeCorpNo = Value Then Exit Property
            strTradeCorpNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TradeCorpName() As String
        Get
            TradeCorpName = strTradeCorpName
        End Get
        Set(ByVal Value As String)
            If strTradeCorpName = Value Then Exit Property
            strTradeCorpName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TransNo() As String
        Get
            TransNo = strTransNo
        End Get
        Set(ByVal Value As String)
            If strTransNo = Value Then Exit Property
            strTransNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VessleVoyage() As String
        Get
            VessleVoyage = strVessleVoyage
        End Get
        Set(ByVal Value As String)
            If strVessleVoyage = Value Then Exit Property
            strVessleVoyage = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode = Value Then Exit Property
            strMBLCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TradeModeNo() As String
        Get
            TradeModeNo = strTradeModeNo
        End Get
        Set(ByVal Value As String)
            If strTradeModeNo = Value Then Exit Property
            strTradeModeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CutModeNo() As String
        Get
            CutModeNo = strCutModeNo
        End Get
        Set(ByVal Value As String)
            If strCutModeNo = Value Then Exit Property
            strCutModeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PayModeNo() As String
        Get
            PayModeNo = strPayModeNo
        End Get
        Set(ByVal Value As String)
            If strPayModeNo = Value Then Exit Property
            strPayModeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LicenseCode() As String
        Get
            LicenseCode = strLicenseCode
        End Get
        Set(ByVal Value As String)
            If strLicenseCode = Value Then Exit Property
            strLicenseCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DestCountryNo() As String
        Get
            DestCountryNo = strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo = Value Then Exit Property
            strDestCountryNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DestPortNo() As String
        Get
            DestPortNo = strDestPortNo
        End Get
        Set(ByVal Value As String)
            If strDestPortNo = Value Then Exit Property
            strDestPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoSource() As String
        Get
            CargoSource = strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource = Value Then Exit Property
            strCargoSource = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ApproveCode() As String
        Get
            ApproveCode = strApproveCode
        End Get
        Set(ByVal Value As String)
            If strApproveCode = Value Then Exit Property
            strApproveCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PayWayNo() As String
        Get
            PayWayNo = strPayWayNo
        End Get
        Set(ByVal Value As String)
            If strPayWayNo = Value Then Exit Property
            strPayWayNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores trailing zeros: 1.0 assigned over 1.00 is no change and leaves the
    ''' status alone.
    ''' </summary>
    Public Property FrtFee() As Decimal
        Get
            FrtFee = cFrtFee
        End Get
        Set(ByVal Value As Decimal)
            If cFrtFee = Value Then Exit Property
            cFrtFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property InsurFee() As Decimal
        Get
            InsurFee = cInsurFee
        End Get
        Set(ByVal Value As Decimal)
            If cInsurFee = Value Then Exit Property
            cInsurFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OtherFee() As Decimal
        Get
            OtherFee = cOtherFee
        End Get
        Set(ByVal Value As Decimal)
            If cOtherFee = Value Then Exit Property
            cOtherFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FrtCurrNo() As String
        Get
            FrtCurrNo = strFrtCurrNo
        End Get
        Set(ByVal Value As String)
            If strFrtCurrNo = Value Then Exit Property
            strFrtCurrNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property InsurCurrNo() As String
        Get
            InsurCurrNo = strInsurCurrNo
        End Get
        Set(ByVal Value As String)
            If strInsurCurrNo = Value Then Exit Property
            strInsurCurrNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OtherCurrNo() As String
        Get
            OtherCurrNo = strOtherCurrNo
        End Get
        Set(ByVal Value As String)
            If strOtherCurrNo = Value Then Exit Property
            strOtherCurrNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContractCode() As String
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode = Value Then Exit Property
            strContractCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Quantity() As Integer
        Get
            Quantity = lQuantity
        End Get
        Set(ByVal Value As Integer)
            If lQuantity = Value Then Exit Property
            lQuantity = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo = Value Then Exit Property
            strPackageNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property GrossWt() As Decimal
        Get
            GrossWt = cGrossWt
        End Get
        Set(ByVal Value As Decimal)
            If cGrossWt = Value Then Exit Property
            cGrossWt = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property NetWt() As Decimal
        Get
            NetWt = cNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cNetWt = Value Then Exit Property
            cNetWt = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode = Value Then Exit Property
            strContainerCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AttDocument() As String
        Get
            AttDocument = strAttDocument
        End Get
        Set(ByVal Value As String)
            If strAttDocument = Value Then Exit Property
            strAttDocument = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Factory() As String
        Get
            Factory = strFactory
        End Get
        Set(ByVal Value As String)
            If strFactory = Value Then Exit Property
            strFactory = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PayNote() As String
        Get
            PayNote = strPayNote
        End Get
        Set(ByVal Value As String)
            If strPayNote = Value Then Exit Property
            strPayNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo = Value Then Exit Property
            strAgentNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AgentName() As String
        Get
            AgentName = strAgentName
        End Get
        Set(ByVal Value As String)
            If strAgentName = Value Then Exit Property
            strAgentName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote = Value Then Exit Property
            strCustomNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WorkFee() As Decimal
        Get
            WorkFee = cWorkFee
        End Get
        Set(ByVal Value As Decimal)
            If cWorkFee = Value Then Exit Property
            cWorkFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MaterialFee() As Decimal
        Get
            MaterialFee = cMaterialFee
        End Get
        Set(ByVal Value As Decimal)
            If cMaterialFee = Value Then Exit Property
            cMaterialFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '==========================================
    '|   Object方法
    '==========================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 功能:  从数据库中取当前所指向的报关单
        ' 参数:  lKey -- 报关单ID
        ' 返回:   True  代表成功
        '         False 代表失败
        '         strErrorMsg = 出错原因
        ' 调用:  LoadDataFromDB 从数据库中读出资料

        On Error GoTo ErrorHandler

        ' A negative or omitted key falls back to the ID the object already holds.
        If lKey < 0 Then
            lKey = lCusBillID
        End If
        ' Still negative means there is no row to read. The function returns its default False
        ' without clearing the object or setting a message.
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' The key is adopted only after every field has been read, so a failed read never
            ' leaves a half-bound ID.
            If Me.LoadDataFromDB(lKey) = True Then
                lCusBillID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Init is set only on the success path, after the key is stored, so SaveToDB on an
        ' untouched loaded object writes nothing.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit
        Exit Function

ErrorHandler:
        ' Any failure, including a missing row, wipes the object to the New state with ID -1,
        ' which discards edits it held before the call.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 功能：复制某个报关单到当前对象
        ' 参数：lKey -- 报关单ID
        ' 返回： True 代表成功
        '        False 代表失败
        '        strErrorMsg = 出错原因
        ' 调用：LoadFromDB 从数据库中取当前所指向的资料

        If lKey < 0 Then
            ' Same fallback rule as LoadFromDB: an omitted key means the current ID.
            lKey = lCusBillID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' The object already holds this record unchanged, so nothing is re-read. lCusBillID
        ' becomes -1 as after a reload, and SaveToDB sets it to the ID of the inserted row.
        If lKey = lCusBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit Then
            lCusBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
            CopyFromDB = True
        Else
            ' On failure, LoadFromDB has already cleared the object, so a False return leaves it
            ' empty and in the New state.
            If Me.LoadFromDB(lKey) = True Then
                ' Detaching the loaded row makes the next SaveToDB insert a second record with the
                ' same field values.
                lCusBillID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        ' 功能：   将当前对象保存到数据库中去
        ' 返回：   True 代表成功
        '           False 代表失败，strErrorMsg中存有失败的原因
        ' 调用：   GetUpdateSQL 形成Update命令
        '          GetInsertSQL 形成Insert命令

        Dim strSQL As String

        On Error GoTo ErrorHandler

        ' Every branch first requires an open connection; without one the status is left as it
        ' was.
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                    ' Example: a New object whose insert returns 42 gets lCusBillID 42 and status
                    ' Init, and AfterInsert then creates a detail row with CusBillID 42.
                    strSQL = Me.GetInsertSQL
                    lCusBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCusBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit
                        ' AfterInsert runs only after the new key is stored, because the detail
                        ' row needs it. Its own save result does not affect what this function
                        ' returns.
                        Call Me.AfterInsert()
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
                    ' The UPDATE targets lCusBillID. In the normal flow, Changed only follows
                    ' Init, and Init is reached only after a load or insert has set a real key.
                    strSQL = Me.GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' Init means the fields match the stored row, so success is reported without any
                ' SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit
                    SaveToDB = True
                ' Deleted, or any value forced through ObjStatus that is not listed above, ends
                ' here as a state error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' 功能： 删除指定主键的报关单
        ' 返回： True 代表删除成功
        '        False 代表删除失败
        On Error GoTo ErrorHandler

        Dim strSQL As String

        ' Same key fallback as LoadFromDB: an omitted or negative argument uses the held ID.
        If lKey < 0 Then
            lKey = lCusBillID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If G_objService.DB_IsConnect = True Then
                strSQL = "Delete SvcCusBill Where CusBillID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' After the row is removed, ClearData below resets every field and the ID.
                    ' This happens even when lKey named a different record from the one this
                    ' object holds.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandler
                End If
                Delete = True
                ClearData()
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
        End If

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

    ''' <summary>
    ''' Does not modify lKey, even though it is passed ByRef. It returns True only after the row is
    ''' found, and LoadFromDB handles clearing and key adoption.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        ' 功能：   从数据库中读出一条记录，并加载到当前对象中去
        ' 参数：   lKey -- 报关单ID
        ' 返回：   True 代表成功
        '          False 代表失败
        '          strErrorMsg
        ' 其它: DB_MyDate()--用来代替ADO datReader对象的
        '       getDate()函数，它消除了NULL
        On Error GoTo ErrorHandler

        Dim rdsData As Recordset
        Dim strSQL As String

        strSQL = "Select * From SvcCusBill Where CusBillID = " & lKey
        rdsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' A missing row closes the recordset and returns False without touching any field; the
        ' caller then clears the object.
        If rdsData.EOF = True Then
            LoadDataFromDB = False
            rdsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' The assignments follow the field declarations. A new column needs matching edits here,
        ' in GetUpdateSQL, in GetInsertSQL and in ClearData. SB_MyVal and SB_MyTrim turn raw
        ' column values into numbers and trimmed text before implicit conversion under Option
        ' Strict Off.
        lOrderBillID = G_objService.SB_MyVal(rdsData("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rdsData("HBillID").Value)
        strPreEntryCode = G_objService.SB_MyTrim(rdsData("PreEntryCode").Value)
        strEntryCode = G_objService.SB_MyTrim(rdsData("EntryCode").Value)
        strExPortNo = G_objService.SB_MyTrim(rdsData("ExPortNo").Value)
        strBackCode = G_objService.SB_MyTrim(rdsData("BackCode").Value)
        dtExportDate = G_objService.DB_MyDate(rdsData("ExportDate").Value)
        dtOrderDate = G_objService.DB_MyDate(rdsData("OrderDate").Value)
        strOwnCorpNo = G_objService.SB_MyTrim(rdsData("OwnCorpNo").Value)
        strOwnCorpName = G_objService.SB_MyTrim(rdsData("OwnCorpName").Value)
        strTradeCorpNo = G_objService.SB_MyTrim(rdsData("TradeCorpNo").Value)
        strTradeCorpName = G_objService.SB_MyTrim(rdsData("TradeCorpName").Value)
        strTransNo = G_objService.SB_MyTrim(rdsData("TransNo").Value)
        strVessleVoyage = G_objService.SB_MyTrim(rdsData("VessleVoyage").Value)
        strMBLCode = G_objService.SB_MyTrim(rdsData("MBLCode").Value)
        strTradeModeNo = G_objService.SB_MyTrim(rdsData("TradeModeNo").Value)
        strCutModeNo = G_objService.SB_MyTrim(rdsData("CutModeNo").Value)
        strPayModeNo = G_objService.SB_MyTrim(rdsData("PayModeNo").Value)
        strLicenseCode = G_objService.SB_MyTrim(rdsData("LicenseCode").Value)
        strDestCountryNo = G_objService.SB_MyTrim(rdsData("DestCountryNo").Value)
        strDestPortNo = G_objService.SB_MyTrim(rdsData("DestPortNo").Value)
        strCargoSource = G_objService.SB_MyTrim(rdsData("CargoSource").Value)
        strApproveCode = G_objService.SB_MyTrim(rdsData("ApproveCode").Value)
        strPayWayNo = G_objService.SB_MyTrim(rdsData("PayWayNo").Value)
        ' Fees and weights pass through SB_MyVal and are narrowed implicitly to Decimal, which
        ' Option Strict Off allows.
        cFrtFee = G_objService.SB_MyVal(rdsData("FrtFee").Value)
        cInsurFee = G_objService.SB_MyVal(rdsData("InsurFee").Value)
        cOtherFee = G_objService.SB_MyVal(rdsData("OtherFee").Value)
        strFrtCurrNo = G_objService.SB_MyTrim(rdsData("FrtCurrNo").Value)
        strInsurCurrNo = G_objService.SB_MyTrim(rdsData("InsurCurrNo").Value)
        strOtherCurrNo = G_objService.SB_MyTrim(rdsData("OtherCurrNo").Value)
        strContractCode = G_objService.SB_MyTrim(rdsData("ContractCode").Value)
        lQuantity = G_objService.SB_MyVal(rdsData("Quantity").Value)
        strPackageNo = G_objService.SB_MyTrim(rdsData("PackageNo").Value)
        cGrossWt = G_objService.SB_MyVal(rdsData("GrossWt").Value)
        cNetWt = G_objService.SB_MyVal(rdsData("NetWt").Value)
        strContainerCode = G_objService.SB_MyTrim(rdsData("ContainerCode").Value)
        strAttDocument = G_objService.SB_MyTrim(rdsData("AttDocument").Value)
        strFactory = G_objService.SB_MyTrim(rdsData("Factory").Value)
        strPayNote = G_objService.SB_MyTrim(rdsData("PayNote").Value)
        strAgentNo = G_objService.SB_MyTrim(rdsData("AgentNo").Value)
        strAgentName = G_objService.SB_MyTrim(rdsData("AgentName").Value)
        strCustomNote = G_objService.SB_MyTrim(rdsData("CustomNote").Value)
        cWorkFee = G_objService.SB_MyVal(rdsData("WorkFee").Value)
        cMaterialFee = G_objService.SB_MyVal(rdsData("MaterialFee").Value)
        ' The recordset is closed only on this success path.
        rdsData.Close()

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one literal UPDATE statement. Text goes through SB_FormatSQLString inside single
    ''' quotes, IDs and Decimals are appended bare, and dates use Format$.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' 功能：    生成更新记录的SQL语句
        ' 返回：    SQL语句
        ' 调用：    SB_FormatSQLString()  - 格式化为可以存储到数据库中的形式
        Dim strSQL As String

        strSQL = "Update SvcCusBill Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "PreEntryCode='" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "EntryCode='" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "ExPortNo='" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "BackCode='" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        ' With the ClearData default, this produces ExportDate='1900-01-01 00:00:00'.
        strSQL = strSQL & "ExportDate='" & Format$(dtExportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderDate='" & Format$(dtOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OwnCorpNo='" & G_objService.SB_FormatSQLString(strOwnCorpNo) & "',"
        strSQL = strSQL & "OwnCorpName='" & G_objService.SB_FormatSQLString(strOwnCorpName) & "',"
        strSQL = strSQL & "TradeCorpNo='" & G_objService.SB_FormatSQLString(strTradeCorpNo) & "',"
        strSQL = strSQL & "TradeCorpName='" & G_objService.SB_FormatSQLString(strTradeCorpName) & "',"
        strSQL = strSQL & "TransNo='" & G_objService.SB_FormatSQLString(strTransNo) & "',"
        strSQL = strSQL & "VessleVoyage='" & G_objService.SB_FormatSQLString(strVessleVoyage) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "TradeModeNo='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "CutModeNo='" & G_objService.SB_FormatSQLString(strCutModeNo) & "',"
        strSQL = strSQL & "PayModeNo='" & G_objService.SB_FormatSQLString(strPayModeNo) & "',"
        strSQL = strSQL & "LicenseCode='" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "DestCountryNo='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "DestPortNo='" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "ApproveCode='" & G_objService.SB_FormatSQLString(strApproveCode) & "',"
        strSQL = strSQL & "PayWayNo='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        ' Decimal values become text by implicit conversion, so 12.5 is appended as FrtFee=12.5.
        strSQL = strSQL & "FrtFee=" & cFrtFee & ","
        strSQL = strSQL & "InsurFee=" & cInsurFee & ","
        strSQL = strSQL & "OtherFee=" & cOtherFee & ","
        strSQL = strSQL & "FrtCurrNo='" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "InsurCurrNo='" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "OtherCurrNo='" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "Quantity=" & lQuantity & ","
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "GrossWt=" & cGrossWt & ","
        strSQL = strSQL & "NetWt=" & cNetWt & ","
        strSQL = strSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "AttDocument='" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "Factory='" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "PayNote='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "AgentName='" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "WorkFee=" & cWorkFee & ","
        ' The last column has no trailing comma because the WHERE clause follows directly.
        strSQL = strSQL & "MaterialFee=" & cMaterialFee & ""

        ' With lCusBillID at -1 the statement matches no row.
        strSQL = strSQL & " Where CusBillID=" & lCusBillID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' CusBillID is not in the column list; SaveToDB gets the new key from DB_GetInsertID instead.
    ''' The 44 names and the 44 values below are matched by position, so any addition must go into
    ''' both lists at the same place.
    ''' </summary>
    Private Function GetInsertSQL() As String
        ' 功能：   生成Insert命令
        ' 调用：   SB_FormatSQLString 对文本中的存储方式进行处理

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
        strSQL = strSQL & "MaterialFee"

        strSQL = strSQL & ") Values("
        ' IDs are written as stored, so a record saved without an OrderBillID or HBillID assigned
        ' gets -1 from ClearData.
        strSQL = strSQL & "" & lOrderBillID & ","
        strSQL = strSQL & "" & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        ' The + operator joins strings here just as & does, because Format$ returns a String.
        strSQL = strSQL & "'" + Format$(dtExportDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL & "'" + Format$(dtOrderDate, "yyyy-MM-dd HH:mm:ss") + "',"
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
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & "" & cFrtFee & ","
        strSQL = strSQL & "" & cInsurFee & ","
        strSQL = strSQL & "" & cOtherFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "" & lQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "" & cGrossWt & ","
        strSQL = strSQL & "" & cNetWt & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "" & cWorkFee & ","
        strSQL = strSQL & "" & cMaterialFee & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every persisted field and the key to the values that the constructor and a failed
    ''' load rely on, and marks the object New so that the next SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' 功能: 清除当前对象
        ' 参数: bCopy - 是否在复制的过程中
        ' 返回: 无
        ' 调用: 无
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
        ' -1 is the "not stored" marker tested by LoadFromDB, CopyFromDB and Delete.
        lCusBillID = -1

        lOrderBillID = -1
        lHBillID = -1
        strPreEntryCode = ""
        strEntryCode = ""
        strExPortNo = ""
        strBackCode = ""
        ' Parses the literal at run time; SQL dates written from an untouched object carry this
        ' value.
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
        strPayWayNo = ""
        cFrtFee = 0
        cInsurFee = 0
        cOtherFee = 0
        strFrtCurrNo = "502"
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
    End Sub

    ''' <summary>
    ''' Kept separate from ClearData so the constructor has a single place for new-object defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' 功能： 设置默认值 - 新增状态
        ' 参数： 无
        ' 返回： 无
        ' 调用： ClearData
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Init moves to Changed. A New object stays New so that edits made before its first save
    ''' still produce an INSERT. Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 功能： 修改状态值
        ' 参数： 无
        ' 返回： 无

        Select Case lObjStatus
            ' The empty cases are deliberate no-ops for the states that must not change.
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusInit
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDeleted
        End Select

    End Sub

    '==========================================
    '|   算法
    '==========================================
    Public Function LoadDefault(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer, ByVal lType As Integer) As Boolean
        '功能:通过一些算法导入缺省值
        '参数:lTabType 值 说明
        '   OrderLoad 接单
        '   DRLoad 委托
        ' lBillKey 系统中各个资料的KEY
        ' lType=0 为新增,=1 为修改或完成

        Dim rdsData As ADODB.Recordset
        Dim strSQL As String

        ' Keys below 1 are rejected before any query, and no field is modified.
        If lBillKey < 1 Then
            strErrorMsg = "Key值不对!"
            LoadDefault = False
            Exit Function
        End If
        ' Only OrderLoad reads data. DRLoad reports success without reading anything, and any
        ' other type returns False. The defaults block after this Select still runs in all three
        ' cases.
        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.sysTabShareOrderLoad
                strSQL = "Select VessleName,Voyage,ShippingDate"
                strSQL = strSQL & ",CargoSource,LoadingPortNo,DeliveryPortNo"
                strSQL = strSQL & ",SubCustomerNo,CustomerCode,CargoNameC"
                strSQL = strSQL & ",DRCode,QuantityCount,WeightCount,VolumnCount,AllContainerCode"
                strSQL = strSQL & ",Mark"
                ' The six tables are joined by comma plus WHERE equalities. If any linked row is
                ' missing, no row comes back, nothing is filled, and the function keeps its
                ' default False.
                strSQL = strSQL & " From SvcOrderBill,SvcOrderQuantity,SvcOrderPort"
                strSQL = strSQL & ",SvcOrderSea,SvcOrderCustomer,SvcOrderCargoName "

                strSQL = strSQL & " Where SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                strSQL = strSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL = strSQL & " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL = strSQL & " And SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
                strSQL = strSQL & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL = strSQL & " And OrderBillID=" & lBillKey

                rdsData = G_objService.DB_ExecSelectSQL(strSQL, False)
                If rdsData.EOF = False Then
                    dtExportDate = G_objService.DB_MyDate(rdsData("ShippingDate").Value)
                    strOwnCorpNo = G_objService.SB_MyTrim(rdsData("SubCustomerNo").Value)
                    ' Names are looked up only for a non-empty code. The shipper fields are set to
                    ' the same code and name as the operating unit.
                    If strOwnCorpNo <> "" Then
                        strOwnCorpName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.sysMT_SubCustomer, strOwnCorpNo)
                        strTradeCorpNo = strOwnCorpNo
                        strTradeCorpName = strOwnCorpName
                    End If
                    ' Example: vessel "ABC" and voyage "012" give "ABC 012". Two empty columns
                    ' give a single space.
                    strVessleVoyage = G_objService.SB_MyTrim(rdsData("VessleName").Value) & " " & G_objService.SB_MyTrim(rdsData("Voyage").Value)
                    strMBLCode = G_objService.SB_MyTrim(rdsData("DRCode").Value)
                    strDestPortNo = G_objService.SB_MyTrim(rdsData("DeliveryPortNo").Value)
                    strCargoSource = G_objService.SB_MyTrim(rdsData("CargoSource").Value)
                    lQuantity = G_objService.SB_MyVal(rdsData("QuantityCount").Value)
                    cGrossWt = G_objService.SB_MyVal(rdsData("WeightCount").Value)
                    ' Net weight starts equal to gross weight; SetTotal later recomputes both from
                    ' the detail rows.
                    cNetWt = G_objService.SB_MyVal(rdsData("WeightCount").Value)
                    strContainerCode = G_objService.SB_MyTrim(rdsData("AllContainerCode").Value)
                    '----新增加的字段
                    strContractCode = G_objService.SB_MyTrim(rdsData("CustomerCode").Value)
                    ' These two values exist only for AfterInsert, which copies them into the
                    ' first detail row.
                    strCargoNameC = G_objService.SB_MyTrim(rdsData("CargoNameC").Value)
                    strMark = G_objService.SB_MyTrim(rdsData("Mark").Value)

                    LoadDefault = True
                End If
                ' Closed whether or not a row was found.
                rdsData.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.sysTabShareDRLoad
                LoadDefault = True
            Case Else
                LoadDefault = False
        End Select

        ' For a new bill (lType 0), the code fields take fixed system settings and the order date
        ' becomes today. All assignments in LoadDefault go straight to the fields without calling
        ' ChangeObjStatus, so a loaded Init object stays Init and SaveToDB will not write them.
        If lType = 0 Then
            strExPortNo = G_objService.DB_GetSystemValue(170)
            strTransNo = G_objService.DB_GetSystemValue(171)
            strTradeModeNo = G_objService.DB_GetSystemValue(172)
            strCutModeNo = G_objService.DB_GetSystemValue(173)
            strPayModeNo = G_objService.DB_GetSystemValue(174)
            strPayWayNo = G_objService.DB_GetSystemValue(175)
            strPackageNo = G_objService.DB_GetSystemValue(176)
            dtOrderDate = Today

        End If
    End Function

    ''' <summary>
    ''' Runs only after a successful insert, once lCusBillID holds the new key. It creates one
    ''' linked detail row with item code 01 from the cargo name, mark, quantity and the system
    ''' default codes.
    ''' </summary>
    Private Sub AfterInsert()
        ' 功能： 新增后同时增加报关通关之中文品名一笔
        ' 参数： 无
        ' 返回： 无

        Dim svcCusDetailObj As SvcCusDetail

        ' The child must get the service before its SaveToDB can reach the database.
        svcCusDetailObj = New SvcCusDetail
        svcCusDetailObj.SetService(G_objService)

        svcCusDetailObj.CusBillID = lCusBillID  '主档ID
        svcCusDetailObj.CargoNameC = strCargoNameC  '商品中文名称
        svcCusDetailObj.CurrencyTypeNo = strFrtCurrNo
        svcCusDetailObj.DestCountryNo = strDestCountryNo  '运往国家
        ' These detail codes come from numbered system settings rather than from fields of this
        ' object.
        svcCusDetailObj.CargoNameNo = G_objService.DB_GetSystemValue(180)  '通关之唯一"中文"品名
        svcCusDetailObj.PackageNo = G_objService.DB_GetSystemValue(183)  '包装种类编号
        svcCusDetailObj.CurrencyTypeNo = G_objService.DB_GetSystemValue(181)  '通关之唯一"币制"
        svcCusDetailObj.DutyModeNo = G_objService.DB_GetSystemValue(182)  '通关之唯一"征免方式"
        svcCusDetailObj.Mark = strMark  '唛头
        svcCusDetailObj.ItemCode = "01"  '子单编号,default=01
        ' The detail's Unit carries this bill's quantity, so a following SetTotal returns the same
        ' count when this is the only detail row.
        svcCusDetailObj.Unit = lQuantity  '件数
        svcCusDetailObj.HBillID = lHBillID

        ' The detail's result is not checked, and its error message is not copied into
        ' strErrorMsg.
        Call svcCusDetailObj.SaveToDB()
    End Sub
    ''' <summary>
    ''' Recomputes quantity and weights from the stored SvcCusDetail rows of lCusBillID, so detail
    ''' edits must be saved first. The bill itself is only marked for update; the caller must still
    ''' call SaveToDB. Example: details with Unit 10 and 5, ConGlossWt 100.5 and 50, and ConRealWt
    ''' 80 and 40 give Quantity 15, GrossWt 150.5 and NetWt 120.
    ''' </summary>
    Public Sub SetTotal()
        '功能:
        '同时将通关的数量,毛重,净重维护到SvcCusBill中
        Dim rdsData As Recordset
        ' The totals are zeroed first, so a bill with no detail rows ends with 0 quantity and
        ' weight.
        lQuantity = 0
        cGrossWt = 0
        cNetWt = 0
        rdsData = G_objService.DB_ExecSelectSQL("Select Unit,ConRealWt,ConGlossWt from SvcCusDetail Where CusBillID=" & lCusBillID, False)
        While rdsData.EOF = False
            lQuantity = lQuantity + G_objService.SB_MyVal(rdsData("Unit").Value)
            cGrossWt = cGrossWt + G_objService.SB_MyVal(rdsData("ConGlossWt").Value)
            cNetWt = cNetWt + G_objService.SB_MyVal(rdsData("ConRealWt").Value)
            rdsData.MoveNext()
        End While
        rdsData.Close()
        ' Called even when the sums equal the old values, so a loaded Init object always becomes
        ' Changed and the next SaveToDB rewrites the row.
        ChangeObjStatus()
    End Sub
End Class
