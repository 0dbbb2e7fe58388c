' Keeps one WMSInMain row (an inbound order header) in private fields behind properties, and runs
' the inbound workflow on it against the database through the shared G_objService. SetService
' assigns that service and refuses one that is not connected. LoadFromDB reads a row through
' LoadDataFromDB and marks the object LOADED; after that, any setter that really changes a value
' calls ChangeObjStatus, which moves the status to CHANGED1. Ten setters also raise
' bContentChange, which SubMakeLogUpdate checks before it writes an old-to-new change log. Delete,
' MakeInCommit, MakeInConfirm, their cancels and MakeItemConfirm check quantities and flags, then
' change the database directly with SQL and write WMS logs. Failure text collects in strErrorMsg,
' which ErrorMessage exposes.
Partial Public Class WMSInMain
    Inherits CalvoBex.SysBaseCargo

    '错误编号和错误信息
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT

    '属性设计

    Public Sub New()
        ' Every new instance starts from ClearData's reset values: status DEFAULT, InMainID -1,
        ' HBillID and OrderBillID -1, numbers 0, strings empty and dates 1900-01-01.
        SetDefaultNew()
    End Sub

    '手工设置Service模块
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is accepted. If it is not connected, the previous G_objService
        ' stays in place and the call returns False, so callers must check the result before
        ' loading or saving.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    '实现了标准的业务对象接口

    '读写对象的状态，设置对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Setting ObjStatus directly skips ChangeObjStatus, so a caller can force any state,
            ' including back to LOADED. Assigning the same value does nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Several error handlers here append ErrorToString() to strErrorMsg instead of
            ' replacing it, so text from an earlier failure can still be in front of the newest
            ' message.
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '其他属性声明 
    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)
            ' The key setter neither compares values nor calls ChangeObjStatus, so changing
            ' InMainID never marks the object changed. LoadFromDB, CopyFromDB and Delete fall back
            ' to this value when they are called without a key.
            lInMainID = Value
        End Set
    End Property
    Public Property InMainType() As Integer
        Get
            InMainType = lInMainType
        End Get
        Set(ByVal Value As Integer)
            ' Each setter from here on follows one pattern: only a real change stores the value
            ' and calls ChangeObjStatus. Assigning the value the field already holds keeps a
            ' LOADED object LOADED.
            If lInMainType <> Value Then
                lInMainType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainCode() As String
        Get
            InMainCode = strInMainCode
        End Get
        Set(ByVal Value As String)
            If strInMainCode <> Value Then
                strInMainCode = Value
                Call ChangeObjStatus()
                ' Ten setters raise bContentChange: InMainCode, InMainDate, InMainQty,
                ' WareHouseNo, InCustomerNo, BuyAgentNo, BuyAgentName, TruckCompanyName,
                ' CustomerCode and TransportCode. SubMakeLogUpdate tests this flag before it
                ' compares the stored row with the fields.
                bContentChange = True 'InMainCode
            End If
        End Set
    End Property
    Public Property InMainDate() As Date
        Get
            InMainDate = dtInMainDate
        End Get
        Set(ByVal Value As Date)
            If dtInMainDate <> Value Then
                dtInMainDate = Value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InMainTime() As String
        Get
            InMainTime = strInMainTime
        End Get
        Set(ByVal Value As String)
            If strInMainTime <> Value Then
                strInMainTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainQty() As Decimal
        Get
            InMainQty = cInMainQty
        End Get
        Set(ByVal Value As Decimal)
            If cInMainQty <> Value Then
                cInMainQty = Value
                Call ChangeObjStatus()
                ' CheckTotal recomputes InMainQty in the database as the sum of the header's
                ' WMSInItem quantities. A value set here can therefore be replaced in the table
                ' the next time CheckTotal runs for this key.
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InMainStatus() As Integer
        Get
            InMainStatus = lInMainStatus
        End Get
        Set(ByVal Value As Integer)
            If lInMainStatus <> Value Then
                lInMainStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainNote() As String
        Get
            InMainNote = strInMainNote
        End Get
        Set(ByVal Value As String)
            If strInMainNote <> Value Then
                strInMainNote = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPersonNo() As String
        Get
            InPersonNo = strInPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPersonNo <> Value Then
                strInPersonNo = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitFlag() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitDate() As Date
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate() As Date
        Get
            ConfirmDate = dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' Zero is ignored: assigning 0 leaves the old value and the status as they were. Any
            ' other new value is stored. For example, with lHBillID at 5, setting 0 keeps 5 and
            ' setting -1 stores -1.
            If lHBillID <> Value And Value <> 0 Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Same zero rule as HBillID. MakeInConfirm and MakeInConfirmCancel run the order check
            ' only when the stored OrderBillID is greater than 0, so the -1 from ClearData skips
            ' that step.
            If lOrderBillID <> Value And Value <> 0 Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainWT() As Decimal
        Get
            InMainWT = cInMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cInMainWT <> Value Then
                ' InMainWT and InMainVol are also totals that CheckTotal rewrites in the table,
                ' from WMSInItem.InItemTolWT and InItemTolVol.
                cInMainWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainVol() As Decimal
        Get
            InMainVol = cInMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cInMainVol <> Value Then
                cInMainVol = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainFeeWT() As Decimal
        Get
            InMainFeeWT = cInMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            If cInMainFeeWT <> Value Then
                cInMainFeeWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InFeeGrpNo() As String
        Get
            InFeeGrpNo = strInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strInFeeGrpNo <> Value Then
                strInFeeGrpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainFlowNo() As String
        Get
            InMainFlowNo = strInMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strInMainFlowNo <> Value Then
                ' SubSetFlowNo fills this field from FL_GenerateFlowNo only while it is empty. A
                ' value set here before that call is kept.
                strInMainFlowNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                Call ChangeObjStatus()
                ' MakeInCommit refuses to commit while the stored WareHouseNo or InCustomerNo is
                ' empty, so both must be saved before receiving is confirmed.
                bContentChange = True 'WareHouseNo
            End If
        End Set
    End Property
    Public Property OBLCode() As String
        Get
            OBLCode = strOBLCode
        End Get
        Set(ByVal Value As String)
            If strOBLCode <> Value Then
                strOBLCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderNo() As String
        Get
            VenderNo = strVenderNo
        End Get
        Set(ByVal Value As String)
            If strVenderNo <> Value Then
                strVenderNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InCustomerNo() As String
        Get
            InCustomerNo = strInCustomerNo
        End Get
        Set(ByVal Value As String)
            If strInCustomerNo <> Value Then
                strInCustomerNo = Value
                Call ChangeObjStatus()
                bContentChange = True 'InCustomerNo
            End If
        End Set
    End Property
    Public Property InMainPkgQty() As Decimal
        Get
            InMainPkgQty = cInMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            ' CheckTotal recomputes InMainPkgQty in the table from WMSInItem.InPackageQty.
            If cInMainPkgQty <> Value Then
                cInMainPkgQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InContractCode() As String
        Get
            InContractCode = strInContractCode
        End Get
        Set(ByVal Value As String)
            If strInContractCode <> Value Then
                strInContractCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderContactor() As String
        Get
            VenderContactor = strVenderContactor
        End Get
        Set(ByVal Value As String)
            If strVenderContactor <> Value Then
                strVenderContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderTel() As String
        Get
            VenderTel = strVenderTel
        End Get
        Set(ByVal Value As String)
            If strVenderTel <> Value Then
                strVenderTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderFax() As String
        Get
            VenderFax = strVenderFax
        End Get
        Set(ByVal Value As String)
            If strVenderFax <> Value Then
                strVenderFax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderEmail() As String
        Get
            VenderEmail = strVenderEmail
        End Get
        Set(ByVal Value As String)
            If strVenderEmail <> Value Then
                strVenderEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerContactor() As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerTel() As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerFax() As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerEmail() As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainCarType() As Integer
        Get
            InMainCarType = lInMainCarType
        End Get
        Set(ByVal Value As Integer)
            If lInMainCarType <> Value Then
                lInMainCarType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainCarNum() As String
        Get
            InMainCarNum = strInMainCarNum
        End Get
        Set(ByVal Value As String)
            If strInMainCarNum <> Value Then
                strInMainCarNum = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainOutQty() As Decimal
        Get
            InMainOutQty = cInMainOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cInMainOutQty <> Value Then
                ' MakeInConfirmCancel refuses while the stored InMainOutQty is above 0. CheckTotal
                ' rewrites this total from WMSInItem.InItemOutQty.
                cInMainOutQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainDriverName() As String
        Get
            InMainDriverName = strInMainDriverName
        End Get
        Set(ByVal Value As String)
            If strInMainDriverName <> Value Then
                strInMainDriverName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainDriverTel() As String
        Get
            InMainDriverTel = strInMainDriverTel
        End Get
        Set(ByVal Value As String)
            If strInMainDriverTel <> Value Then
                strInMainDriverTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainOrder() As String
        Get
            InMainOrder = strInMainOrder
        End Get
        Set(ByVal Value As String)
            If strInMainOrder <> Value Then
                strInMainOrder = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainPOCode() As String
        Get
            InMainPOCode = strInMainPOCode
        End Get
        Set(ByVal Value As String)
            If strInMainPOCode <> Value Then
                strInMainPOCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainPalletCount() As Integer
        Get
            InMainPalletCount = lInMainPalletCount
        End Get
        Set(ByVal Value As Integer)
            ' CheckTotal overwrites the stored pallet count with a count of WMSPallet rows only
            ' when system value 21039 is positive. Otherwise the value written through this
            ' property is kept.
            If lInMainPalletCount <> Value Then
                lInMainPalletCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentNo() As String
        Get
            BuyAgentNo = strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            If strBuyAgentNo <> Value Then
                strBuyAgentNo = Value
                Call ChangeObjStatus()
                bContentChange = True 'BuyAgentNo
            End If
        End Set
    End Property
    Public Property BuyAgentContactor() As String
        Get
            BuyAgentContactor = strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactor <> Value Then
                strBuyAgentContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentTel() As String
        Get
            BuyAgentTel = strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If strBuyAgentTel <> Value Then
                strBuyAgentTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentFax() As String
        Get
            BuyAgentFax = strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If strBuyAgentFax <> Value Then
                strBuyAgentFax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentEmail() As String
        Get
            BuyAgentEmail = strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If strBuyAgentEmail <> Value Then
                strBuyAgentEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderName() As String
        Get
            VenderName = strVenderName
        End Get
        Set(ByVal Value As String)
            If strVenderName <> Value Then
                strVenderName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderContactorName() As String
        Get
            VenderContactorName = strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If strVenderContactorName <> Value Then
                strVenderContactorName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentName() As String
        Get
            BuyAgentName = strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentName <> Value Then
                strBuyAgentName = Value
                Call ChangeObjStatus()
                bContentChange = True 'BuyAgentName
            End If
        End Set
    End Property
    Public Property BuyAgentContactorName() As String
        Get
            BuyAgentContactorName = strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactorName <> Value Then
                strBuyAgentContactorName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckCompanyName() As String
        Get
            TruckCompanyName = strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyName <> Value Then
                strTruckCompanyName = Value
                Call ChangeObjStatus()
                bContentChange = True 'TruckCompanyName
            End If
        End Set
    End Property
    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                Call ChangeObjStatus()
                bContentChange = True 'CustomerCode
            End If
        End Set
    End Property
    Public Property TransportCode() As String
        Get
            TransportCode = strTransportCode
        End Get
        Set(ByVal Value As String)
            If strTransportCode <> Value Then
                strTransportCode = Value
                Call ChangeObjStatus()
                bContentChange = True 'TransportCode
            End If
        End Set
    End Property
    Public Property InBarCode() As String
        Get
            InBarCode = strInBarCode
        End Get
        Set(ByVal Value As String)
            If strInBarCode <> Value Then
                ' SubSetFlowNo generates a bar code only when this field is empty.
                strInBarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StatusDate() As Date
        Get
            StatusDate = dtStatusDate
        End Get
        Set(ByVal Value As Date)
            If dtStatusDate <> Value Then
                dtStatusDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StatusPersonNo() As String
        Get
            StatusPersonNo = strStatusPersonNo
        End Get
        Set(ByVal Value As String)
            If strStatusPersonNo <> Value Then
                strStatusPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSInnerType() As Integer
        Get
            WMSInnerType = lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If lWMSInnerType <> Value Then
                lWMSInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeStartDate() As Date
        Get
            FeeStartDate = dtFeeStartDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeStartDate <> Value Then
                dtFeeStartDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InFeePayType() As Integer
        Get
            InFeePayType = lInFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lInFeePayType <> Value Then
                lInFeePayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InCostGrpNo() As String
        Get
            InCostGrpNo = strInCostGrpNo
        End Get
        Set(ByVal Value As String)
            If strInCostGrpNo <> Value Then
                strInCostGrpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderInDate() As Date
        Get
            OrderInDate = dtOrderInDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderInDate <> Value Then
                dtOrderInDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' A negative argument falls back to the current InMainID. If that is negative too (for
        ' example -1 after ClearData), the function exits with its default False and leaves the
        ' object and strErrorMsg unchanged.
        If lKey < 0 Then lKey = lInMainID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then

            ' A missing row or a read error goes to ErrorHandler. For a missing row LoadDataFromDB
            ' sets no message, so only ErrorToString()'s text is appended.
            If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler

            ' The key is stored only after a successful read. After a failure InMainID is the -1
            ' from ClearData, not the requested key.
            lInMainID = lKey
            LoadFromDB = True
        Else
            ' Without a connection nothing is read, and the handler still clears the object.
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Only the success path reaches this line. The setters use LOADED to detect the first
        ' edit, and CopyFromDB and SubCheckDelete use it to skip a reload.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
        Exit Function

ErrorHandler:
        ' Any failure leaves a fully reset object (status DEFAULT, InMainID -1) rather than one
        ' holding part of a row.
        Call ClearData(False) '错误，不拷贝，清除所有内容
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Uses the same key fallback as LoadFromDB. With no usable key it returns its default
        ' False and leaves the object unchanged.
        If lKey < 0 Then lKey = lInMainID
        If lKey < 0 Then Exit Function

        '如果没有变化，不需要重新装入
        If lKey = lInMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_LOADED Then
            ' This shortcut clears the key and resets the status without reloading.
            lInMainID = -1 '清除关键数据
            ' An edited object is CHANGED1, not LOADED, so this shortcut applies only while the
            ' fields still match the row that was read. Skipping the read therefore gives the same
            ' field values as reloading.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT
            CopyFromDB = True
            Exit Function
        End If

        ' Otherwise a full LoadFromDB runs. If that fails, LoadFromDB has already cleared the
        ' object, so False here also means the fields are empty.
        If LoadFromDB(lKey) = True Then
            ' After a successful copy the object holds the row's values but no key and status
            ' DEFAULT, so it no longer points at the source row.
            lInMainID = -1 '清除关键数据
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' Without a usable key, Delete sets a prompt message and returns False before touching the
        ' database.
        If lKey < 0 Then lKey = lInMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' SubCheckDelete may reload this object, so the fields logged later by
            ' SubMakeLogDelete describe the stored row. If it refuses, Delete returns False with
            ' the check's message left in strErrorMsg.
            If SubCheckDelete(lKey) = False Then Exit Function
            '删除子表
            If SubDeleteSubItems(lKey) = False Then Exit Function

            '取消关联单证
            modDBProcedure.ExecProcedure(G_objService, 200, 2, lKey, 0, "", "")

            '暂时不删除直接的关联单证数据，但保持销售单存根的完整性
            G_objService.DB_ExecUpdateSQL("Update WMSInPreMain Set InMainID=-1,PreCommitFlag=0,PreCommitDate='1900-01-01',PreCommitPersonNo='' Where InMainID='" & CStr(lKey) & "'", False)
            ' The pre-entry rows (whose pre-commit fields are also reset) and the item detail rows
            ' are detached with InMainID=-1 rather than deleted. Neither update's result is
            ' checked, and both run before the header row is removed.
            G_objService.DB_ExecUpdateSQL("Update WMSInItemDtl Set InMainID=-1 Where InMainID='" & CStr(lKey) & "'", False)

            '删除主表
            Dim strSQL As String

            ' The header row is deleted only after its pallets and items were removed by
            ' SubDeleteSubItems and the linked rows were detached above.
            strSQL = "Delete From WMSInMain Where InMainID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '更新发票,费用数据
                strSQL = "Update B2CExpress Set InMainID=-1 Where InMainID=" & CStr(lKey) & vbNewLine
                ' Two UPDATE statements go to the database as one batch, separated by a newline.
                ' They run only after the header delete succeeds, and their result is not checked.
                strSQL = strSQL & "Update WMSOpOutSale Set InMainID=-1 Where InMainID=" & CStr(lKey)
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' The log is written before the ClearData at the end, so SubMakeLogDelete still
                ' sees the deleted row's code, dates and IDs.
                Call SubMakeLogDelete()
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If


            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' On success the object is reset, so it no longer refers to the deleted row.
        Call ClearData(False)
        Exit Function

ErrorHandler:
        ' Failures that reach this handler keep the object's fields; unlike LoadFromDB, this
        ' handler does not call ClearData.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function
    '删除子表
    Private Function SubDeleteSubItems(ByVal lKey As Integer) As Boolean
        ' Deletes the header's child records: every pallet first, then every item, each through
        ' its own object's Delete so each child runs its own rules. The first failure stops at
        ' once, copies that object's ErrorMessage into strErrorMsg and returns False.
        Dim rs As ADODB.Recordset

        ' One WMSPallet instance serves every row; its Delete receives a different key each time
        ' round the loop.
        Dim objPallet As New WMSPallet
        objPallet.SetService(G_objService)
        ' Pallets are read in LocationNo order, and the key is compared as a quoted string here.
        rs = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID='" & CStr(lKey) & "' Order By LocationNo", False)

        Do Until rs.EOF = True
            ' PalletID is trimmed and converted with CInt. This function has no error handler, so
            ' a conversion error goes to the calling Delete's handler.
            If objPallet.Delete( _
                CInt(G_objService.SB_MyTrim(rs.Fields("PalletID").Value))) = False Then
                strErrorMsg = "删除WMSPallet错误！" & objPallet.ErrorMessage
                SubDeleteSubItems = False
                Exit Function
            End If
            rs.MoveNext()
        Loop


        ' Items are deleted only after every pallet of the header is gone, again through one
        ' reused WMSInItem instance.
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)
        rs = G_objService.DB_ExecSelectSQL("Select InItemID from WMSInItem Where InMainID=" & CStr(lKey), False)
        Do Until rs.EOF = True
            If objInItem.Delete( _
                CInt(rs.Fields("InItemID").Value)) = False Then
                strErrorMsg = "删除WMSInItem错误！" & objInItem.ErrorMessage
                SubDeleteSubItems = False
                Exit Function
            End If
            rs.MoveNext()
        Loop

        ' True only after both loops finish. A header with no pallets and no items returns True
        ' straight away.
        SubDeleteSubItems = True
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Copies every column of one WMSInMain row into the fields through the service helpers:
        ' SB_MyVal for numbers, SB_MyTrim for text and DB_MyDate for dates. It never sets
        ' lInMainID or lObjStatus; the callers do that.
        Dim rs As ADODB.Recordset
        On Error GoTo ErrorHandler


        rs = G_objService.DB_ExecSelectSQL("Select * From WMSInMain Where InMainID = " & CStr(lKey), False)

        ' An empty result returns False without a message, so each caller adds its own error text.
        If rs.EOF = True Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If
        ' The result is set to True before the copies. If any copy raises, the handler sets it
        ' back to False, and fields copied before the error keep their new values.
        LoadDataFromDB = True

        ' Each column named here must exist in WMSInMain. A missing column makes Fields raise, and
        ' the whole load returns False.
        lInMainType = G_objService.SB_MyVal(rs.Fields("InMainType").Value) '入库类型
        strInMainCode = G_objService.SB_MyTrim(rs.Fields("InMainCode").Value) '主编号
        dtInMainDate = G_objService.DB_MyDate(rs.Fields("InMainDate").Value) '入库日期
        strInMainTime = G_objService.SB_MyTrim(rs.Fields("InMainTime").Value) '入库时间
        cInMainQty = G_objService.SB_MyVal(rs.Fields("InMainQty").Value) '入库数量合计
        lInMainStatus = G_objService.SB_MyVal(rs.Fields("InMainStatus").Value) '主表状态
        strInMainNote = G_objService.SB_MyTrim(rs.Fields("InMainNote").Value) '入库说明
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value) '制单日期
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value) '制单人编号
        strInPersonNo = G_objService.SB_MyTrim(rs.Fields("InPersonNo").Value) '入库人
        strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value) '部门
        lCommitFlag = G_objService.SB_MyVal(rs.Fields("CommitFlag").Value) '发送标志
        dtCommitDate = G_objService.DB_MyDate(rs.Fields("CommitDate").Value) '发送日期
        strCommitPersonNo = G_objService.SB_MyTrim(rs.Fields("CommitPersonNo").Value) '发送人编号
        lConfirmFlag = G_objService.SB_MyVal(rs.Fields("ConfirmFlag").Value) '确认完成标志
        dtConfirmDate = G_objService.DB_MyDate(rs.Fields("ConfirmDate").Value) '确认完成日期
        strConfirmPersonNo = G_objService.SB_MyTrim(rs.Fields("ConfirmPersonNo").Value) '确认完成人编号
        lHBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value) '单批次ID
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value) '客户订单
        cInMainWT = G_objService.SB_MyVal(rs.Fields("InMainWT").Value) '毛重合计
        cInMainVol = G_objService.SB_MyVal(rs.Fields("InMainVol").Value) '体积合计
        strInMainFlowNo = G_objService.SB_MyTrim(rs.Fields("InMainFlowNo").Value) '操作流水编号
        strWareHouseNo = G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value) '仓库编号
        strOBLCode = G_objService.SB_MyTrim(rs.Fields("OBLCode").Value) 'OBLCode
        strVenderNo = G_objService.SB_MyTrim(rs.Fields("VenderNo").Value) '供应商编号
        strInCustomerNo = G_objService.SB_MyTrim(rs.Fields("InCustomerNo").Value) '礼品所属客户
        cInMainPkgQty = G_objService.SB_MyVal(rs.Fields("InMainPkgQty").Value) '包裹数量
        strInContractCode = G_objService.SB_MyTrim(rs.Fields("InContractCode").Value) '合同编号
        strVenderContactor = G_objService.SB_MyTrim(rs.Fields("VenderContactor").Value) '供应商联系人
        strVenderTel = G_objService.SB_MyTrim(rs.Fields("VenderTel").Value) '供应商电话
        strVenderFax = G_objService.SB_MyTrim(rs.Fields("VenderFax").Value) '供应商传真
        strVenderEmail = G_objService.SB_MyTrim(rs.Fields("VenderEmail").Value) '供应商email
        strCustomerContactor = G_objService.SB_MyTrim(rs.Fields("CustomerContactor").Value) '客户联系人
        strCustomerTel = G_objService.SB_MyTrim(rs.Fields("CustomerTel").Value) '客户电话
        strCustomerFax = G_objService.SB_MyTrim(rs.Fields("CustomerFax").Value) '客户传真
        strCustomerEmail = G_objService.SB_MyTrim(rs.Fields("CustomerEmail").Value) '客户email
        lInMainCarType = G_objService.SB_MyVal(rs.Fields("InMainCarType").Value) '车辆类型
        strInMainCarNum = G_objService.SB_MyTrim(rs.Fields("InMainCarNum").Value) '车牌
        cInMainOutQty = G_objService.SB_MyVal(rs.Fields("InMainOutQty").Value) '合格品合计
        strInMainDriverName = G_objService.SB_MyTrim(rs.Fields("InMainDriverName").Value) '司机姓名
        strInMainDriverTel = G_objService.SB_MyTrim(rs.Fields("InMainDriverTel").Value) '司机手机号
        strInMainOrder = G_objService.SB_MyTrim(rs.Fields("InMainOrder").Value) '客户采购单号
        strInMainPOCode = G_objService.SB_MyTrim(rs.Fields("InMainPOCode").Value) '客户要货采购单号
        lInMainPalletCount = G_objService.SB_MyVal(rs.Fields("InMainPalletCount").Value) '客户要货单的托盘默认数量
        strBuyAgentNo = G_objService.SB_MyTrim(rs.Fields("BuyAgentNo").Value) '送货单位代码
        strBuyAgentContactor = G_objService.SB_MyTrim(rs.Fields("BuyAgentContactor").Value) '送货单位联系人
        strBuyAgentTel = G_objService.SB_MyTrim(rs.Fields("BuyAgentTel").Value) '送货单位电话
        strBuyAgentFax = G_objService.SB_MyTrim(rs.Fields("BuyAgentFax").Value) '送货单位传真
        strBuyAgentEmail = G_objService.SB_MyTrim(rs.Fields("BuyAgentEmail").Value) '送货单位邮件地址
        strVenderName = G_objService.SB_MyTrim(rs.Fields("VenderName").Value) '供应商名称
        strVenderContactorName = G_objService.SB_MyTrim(rs.Fields("VenderContactorName").Value) '供应商联系人
        strBuyAgentName = G_objService.SB_MyTrim(rs.Fields("BuyAgentName").Value) '送货单位名称
        strBuyAgentContactorName = G_objService.SB_MyTrim(rs.Fields("BuyAgentContactorName").Value) '送货单位联系人
        strTruckCompanyName = G_objService.SB_MyTrim(rs.Fields("TruckCompanyName").Value) '运输公司名称
        strCustomerCode = G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value) '客户订单号
        strTransportCode = G_objService.SB_MyTrim(rs.Fields("TransportCode").Value) '运单号
        strInBarCode = G_objService.SB_MyTrim(rs.Fields("InBarCode").Value) '入库货物条形码
        strInvoiceCode = G_objService.SB_MyTrim(rs.Fields("InvoiceCode").Value) '发票号
        dtStatusDate = G_objService.DB_MyDate(rs.Fields("StatusDate").Value) '状态更新日期
        strStatusPersonNo = G_objService.SB_MyTrim(rs.Fields("StatusPersonNo").Value) '状态更新人
        lWMSInnerType = G_objService.SB_MyVal(rs.Fields("WMSInnerType").Value) '仓库内部类型
        cInMainFeeWT = G_objService.SB_MyVal(rs.Fields("InMainFeeWT").Value) '计费重量KG
        strInFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("InFeeGrpNo").Value) '费用计算方法编号
        dtFeeStartDate = G_objService.DB_MyDate(rs.Fields("FeeStartDate").Value) '费用开始计算日期
        lInFeePayType = G_objService.SB_MyVal(rs.Fields("InFeePayType").Value) '费用收款条件
        strInCostGrpNo = G_objService.SB_MyTrim(rs.Fields("InCostGrpNo").Value) '工本费计算方法
        dtOrderInDate = G_objService.DB_MyDate(rs.Fields("OrderInDate").Value) '预计入库日期
        rs.Close()
        Exit Function

ErrorHandler:
        ' The recordset is closed only if it still exists and is open, since the error may come
        ' before or after the query.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds one UPDATE covering every stored column except the key. Text goes through
        ' SB_FormatSQLString inside single quotes, dates are formatted as yyyy-MM-dd HH:mm:ss, and
        ' numbers use CStr. A new column must be added here, in GetInsertSQL and in LoadDataFromDB
        ' together.
        strSQL = "Update WMSInMain Set "
        strSQL = strSQL & "InMainType=" & CStr(lInMainType) & ","
        strSQL = strSQL & "InMainCode='" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        ' Dates are written as literal strings. For example, the ClearData default 1900-01-01
        ' becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "InMainDate='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainTime='" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        strSQL = strSQL & "InMainQty=" & CStr(cInMainQty) & ","
        strSQL = strSQL & "InMainStatus=" & CStr(lInMainStatus) & ","
        strSQL = strSQL & "InMainNote='" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPersonNo='" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "CommitFlag=" & CStr(lCommitFlag) & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & CStr(lConfirmFlag) & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "InMainWT=" & CStr(cInMainWT) & ","
        strSQL = strSQL & "InMainVol=" & CStr(cInMainVol) & ","
        strSQL = strSQL & "InMainFlowNo='" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "OBLCode='" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "InCustomerNo='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "InMainPkgQty=" & CStr(cInMainPkgQty) & ","
        strSQL = strSQL & "InContractCode='" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "InMainCarType=" & CStr(lInMainCarType) & ","
        strSQL = strSQL & "InMainCarNum='" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & "InMainOutQty=" & CStr(cInMainOutQty) & ","
        strSQL = strSQL & "InMainDriverName='" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "InMainDriverTel='" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "InMainOrder='" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "InMainPOCode='" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & "InMainPalletCount=" & CStr(lInMainPalletCount) & ","
        strSQL = strSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "VenderName='" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "InBarCode='" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "StatusDate='" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusPersonNo='" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & "WMSInnerType=" & CStr(lWMSInnerType) & ","
        strSQL = strSQL & "InMainFeeWT=" & CStr(cInMainFeeWT) & ","
        strSQL = strSQL & "FeeStartDate='" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & "InFeePayType=" & CStr(lInFeePayType) & ","
        strSQL = strSQL & "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "OrderInDate='" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The row is chosen by lInMainID. After ClearData or CopyFromDB the key is -1, so the
        ' WHERE clause matches no row.
        strSQL = strSQL & " Where InMainID=" & CStr(lInMainID)
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column names and the values are built in the same sequence. An added column needs an
        ' entry in both halves at the same position, or the values shift into the wrong columns.
        ' InMainID is not listed, so the database supplies the key.
        strSQL = "Insert Into WMSInMain ("
        strSQL = strSQL & "InMainType,"
        strSQL = strSQL & "InMainCode,"
        strSQL = strSQL & "InMainDate,"
        strSQL = strSQL & "InMainTime,"
        strSQL = strSQL & "InMainQty,"
        strSQL = strSQL & "InMainStatus,"
        strSQL = strSQL & "InMainNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InMainWT,"
        strSQL = strSQL & "InMainVol,"
        strSQL = strSQL & "InMainFlowNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "OBLCode,"
        strSQL = strSQL & "VenderNo,"
        strSQL = strSQL & "InCustomerNo,"
        strSQL = strSQL & "InMainPkgQty,"
        strSQL = strSQL & "InContractCode,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "InMainCarType,"
        strSQL = strSQL & "InMainCarNum,"
        strSQL = strSQL & "InMainOutQty,"
        strSQL = strSQL & "InMainDriverName,"
        strSQL = strSQL & "InMainDriverTel,"
        strSQL = strSQL & "InMainOrder,"
        strSQL = strSQL & "InMainPOCode,"
        strSQL = strSQL & "InMainPalletCount,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "VenderName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "InBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "StatusDate,"
        strSQL = strSQL & "StatusPersonNo,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "InMainFeeWT,"
        strSQL = strSQL & "FeeStartDate,"
        strSQL = strSQL & "InFeeGrpNo,"
        strSQL = strSQL & "InFeePayType,"
        strSQL = strSQL & "InCostGrpNo,"
        strSQL = strSQL & "OrderInDate"
        ' The value list starts here and follows the column list above entry for entry, with the
        ' same quoting rules as GetUpdateSQL.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lInMainType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        strSQL = strSQL & CStr(cInMainQty) & ","
        strSQL = strSQL & CStr(lInMainStatus) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & CStr(lCommitFlag) & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & CStr(lConfirmFlag) & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(cInMainWT) & ","
        strSQL = strSQL & CStr(cInMainVol) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & CStr(cInMainPkgQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & CStr(lInMainCarType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & CStr(cInMainOutQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & CStr(lInMainPalletCount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & CStr(lWMSInnerType) & ","
        strSQL = strSQL & CStr(cInMainFeeWT) & ","
        strSQL = strSQL & "'" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & CStr(lInFeePayType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        ' The last value has no trailing comma, which matches the last column name, OrderInDate.
        strSQL = strSQL & "'" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除对象数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to its "no row" state: status DEFAULT, key -1, numbers 0, strings
        ' empty and dates 1900-01-01. The same dates appear in the cancel methods' SQL resets.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT
        lInMainID = -1
        lInMainType = 0 '入库类型
        strInMainCode = "" '主编号
        dtInMainDate = CDate("1900-01-01") '入库日期
        strInMainTime = "" '入库时间
        cInMainQty = 0 '入库数量合计
        lInMainStatus = 0 '主表状态
        strInMainNote = "" '入库说明
        dtMakingDate = CDate("1900-01-01") '制单日期
        strMakingPersonNo = "" '制单人编号
        strInPersonNo = "" '入库人
        strDepartmentNo = "" '部门编号
        lCommitFlag = 0 '发送标志
        dtCommitDate = CDate("1900-01-01") '发送日期
        strCommitPersonNo = "" '发送人编号
        lConfirmFlag = 0 '确认完成标志
        dtConfirmDate = CDate("1900-01-01") '确认完成日期
        strConfirmPersonNo = "" '确认完成人编号
        ' HBillID and OrderBillID reset to -1 rather than 0. Their setters ignore 0, so besides
        ' this method only an explicit negative or positive assignment changes them.
        lHBillID = -1 '单批次ID
        lOrderBillID = -1 '客户订单
        cInMainWT = 0 '毛重合计
        cInMainVol = 0 '体积合计
        strInMainFlowNo = "" '操作流水编号
        strWareHouseNo = "" '仓库编号
        strOBLCode = "" 'OBLCode
        strVenderNo = "" '供应商编号
        strInCustomerNo = "" '礼品所属客户
        cInMainPkgQty = 0 '包裹数量
        strInContractCode = "" '合同编号
        strVenderContactor = "" '供应商联系人
        strVenderTel = "" '供应商电话
        strVenderFax = "" '供应商传真
        strVenderEmail = "" '供应商email
        strCustomerContactor = "" '客户联系人
        strCustomerTel = "" '客户电话
        strCustomerFax = "" '客户传真
        strCustomerEmail = "" '客户email
        lInMainCarType = 0 '车辆类型
        strInMainCarNum = "" '车牌
        cInMainOutQty = 0 '合格品合计
        strInMainDriverName = "" '司机姓名
        strInMainDriverTel = "" '司机手机号
        strInMainOrder = "" '客户采购单号
        strInMainPOCode = "" '客户要货采购单号
        lInMainPalletCount = 0 '客户要货单的托盘默认数量
        strBuyAgentNo = "" '送货单位代码
        strBuyAgentContactor = "" '送货单位联系人
        strBuyAgentTel = "" '送货单位电话
        strBuyAgentFax = "" '送货单位传真
        strBuyAgentEmail = "" '送货单位邮件地址
        strVenderName = "" '供应商名称
        strVenderContactorName = "" '供应商联系人
        strBuyAgentName = "" '送货单位名称
        strBuyAgentContactorName = "" '送货单位联系人
        strTruckCompanyName = "" '运输公司名称
        strCustomerCode = "" '客户订单号
        strTransportCode = "" '运单号
        strInBarCode = "" '入库货物条形码
        strInvoiceCode = "" '发票号
        dtStatusDate = CDate("1900-01-01") '状态更新日期
        strStatusPersonNo = "" '状态更新人
        lWMSInnerType = 0 '仓库内部类型
        cInMainFeeWT = 0 '计费重量KG
        strInFeeGrpNo = "" '费用计算方法编号
        dtFeeStartDate = CDate("1900-01-01") '费用开始计算日期
        lInFeePayType = 0 '费用收款条件
        strInCostGrpNo = "" '工本费计算方法
        dtOrderInDate = CDate("1900-01-01") '预计入库日期
    End Sub

    Private Sub SubMakeLogDelete()
        Dim strTmpLog As String
        ' Builds a pipe-separated summary of the row. For example, InMainID 12, OrderBillID -1 and
        ' HBillID -1 give "(Delete WMSInMain) -- IDs:12,-1,-1|"; code, dates, warehouse, customer,
        ' quantity and department follow.
        strTmpLog = "(Delete WMSInMain) -- IDs:" & Trim(lInMainID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strTmpLog = strTmpLog & " InMainCode=" & Trim(strInMainCode) & "," & Trim(strTransportCode) & "," & Trim(strCustomerCode) & "|"
        strTmpLog = strTmpLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strTmpLog = strTmpLog & " Object=" & Trim(strWareHouseNo) & "," & Trim(strInCustomerNo) & "|"
        strTmpLog = strTmpLog & " PCS=" & cInMainQty & "|"
        strTmpLog = strTmpLog & " DepNo=" & Trim(strDepartmentNo) & "|"

        ' The log entry is recorded against the OrderBillID and InMainID; the other numeric slots
        ' are passed as -1 and the text slots as empty strings.
        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strTmpLog, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub
    Private Sub SubMakeLogUpdate()
        ' Logs only for a saved row (InMainID > 0) with bContentChange raised. It reads the stored
        ' row into a fresh instance and compares it with the fields, so it must run before the row
        ' is updated. After the update, old and new match and only the ID would be logged.
        If lInMainID > 0 And bContentChange = True Then '数据必须存在
            Dim TmpCmpObj As New WMSInMain()

            TmpCmpObj.SetService(G_objService)
            ' The load result is not checked. If it fails, the temporary object is cleared, so
            ' each compared field shows its reset value as the old side.
            TmpCmpObj.LoadFromDB(Me.InMainID)

            Dim strTmpLog As String
            strTmpLog = "(Update WMSInMain) ID=" + lInMainID.ToString

            ' Each differing field adds " label:old—>new". For example, a stored code A1 changed
            ' to A2 appends " 入库编号:A1—>A2".
            If TmpCmpObj.InMainCode <> strInMainCode Then strTmpLog = strTmpLog & " 入库编号:" & TmpCmpObj.InMainCode & "—>" & strInMainCode
            If TmpCmpObj.InMainDate <> dtInMainDate Then strTmpLog = strTmpLog & " 入库日期:" & TmpCmpObj.InMainDate & "—>" & dtInMainDate
            If TmpCmpObj.InMainQty <> cInMainQty Then strTmpLog = strTmpLog & " 合计PCS:" & TmpCmpObj.InMainQty & "—>" & cInMainQty

            ' Nine fields are compared in all. BuyAgentNo raises bContentChange but has no
            ' comparison, so a change to it alone logs only the ID.
            If TmpCmpObj.WareHouseNo <> strWareHouseNo Then strTmpLog = strTmpLog & " 操作仓库:" & TmpCmpObj.WareHouseNo & "—>" & strWareHouseNo
            If TmpCmpObj.InCustomerNo <> strInCustomerNo Then strTmpLog = strTmpLog & " 委托客户:" & TmpCmpObj.InCustomerNo & "—>" & strInCustomerNo
            If TmpCmpObj.BuyAgentName <> strBuyAgentName Then strTmpLog = strTmpLog & " 送货单位:" & TmpCmpObj.BuyAgentName & "—>" & strBuyAgentName
            If TmpCmpObj.TruckCompanyName <> strTruckCompanyName Then strTmpLog = strTmpLog & " 运输公司:" & TmpCmpObj.TruckCompanyName & "—>" & strTruckCompanyName
            If TmpCmpObj.TransportCode <> strTransportCode Then strTmpLog = strTmpLog & " 运单号:" & TmpCmpObj.TransportCode & "—>" & strTransportCode
            If TmpCmpObj.CustomerCode <> strCustomerCode Then strTmpLog = strTmpLog & " 客户订单号:" & TmpCmpObj.CustomerCode & "—>" & strCustomerCode

            ' The finished line is logged as a WMS inbound entry, even when no compared field
            ' differs.
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strTmpLog, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
        End If

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False) '初始化数据
    End Sub

    Private Sub ChangeObjStatus()

        ' Only LOADED moves, to CHANGED1. DEFAULT, CHANGED1 and NEW stay as they are, so setters
        ' on a new or already changed object do not alter its status.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_DEFAULT

            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED1

            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED1

            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW

        End Select
    End Sub

    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' Recomputes the header totals in the database from its WMSInItem rows. It works on the
        ' stored row for lKeyID rather than on this object's fields, and runs only if that row
        ' loads into a temporary instance.
        Dim objTmp As New WMSInMain
        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKeyID) = True Then

            Dim strSQL As String

            ' Each subquery sums its item column with ISNULL per row, so a NULL item value counts
            ' as 0. For example, items of 10 and 5 pieces give InMainQty 15. A header with no
            ' items gets NULL, since SUM over no rows is NULL.
            strSQL = "Update WMSInMain Set InMainQty=(Select SUM(ISNULL(InItemQty, 0)) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL += "InMainOutQty=(Select SUM(ISNULL(InItemOutQty, 0)) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL += "InMainVol=(Select SUM(ISNULL(InItemTolVol, 0)) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL += "InMainWT=(Select SUM(ISNULL(InItemTolWT, 0)) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL += "InMainPkgQty=(Select SUM(ISNULL(InPackageQty, 0)) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID)"

            ' When system value 21039 is positive, the pallet count is also rewritten as the
            ' number of WMSPallet rows for the header.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21039)) > 0 Then
                strSQL += ",InMainPalletCount=(Select Count(*) From WMSPallet Where WMSPallet.InMainID=WMSInMain.InMainID)"
            End If

            strSQL += " Where WMSInMain.InMainID=" & lKeyID

            ' The result of the update is not checked, and this object's own fields are not
            ' refreshed.
            G_objService.DB_ExecUpdateSQL(strSQL, False)

        End If
    End Sub

    Private Sub SubSetFlowNo()

        ' The flow number and bar code are generated only when empty, from FL_GenerateFlowNo with
        ' codes 1000 and 1012. Existing values are kept.
        If strInMainFlowNo.Length = 0 Then strInMainFlowNo = G_objService.FL_GenerateFlowNo(1000, "")
        If strInBarCode.Length = 0 Then strInBarCode = G_objService.FL_GenerateFlowNo(1012, "")  '条码
    End Sub

    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean

        ' Zero and negative keys are refused before any database access.
        If lKey <= 0 Then
            strErrorMsg = "lInMainID错误!"
            Return False
        End If

        ' Reloads unless this object already holds that key in LOADED state. A CHANGED1 object is
        ' reloaded, so its unsaved edits are replaced by the stored row.
        If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_LOADED _
            Or lKey <> lInMainID Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lInMainID装载数据错误!"
                Return False
            End If
        End If

        ' Any ConfirmFlag above 0 blocks deletion; MakeInConfirmCancel resets it to 0.
        If lConfirmFlag > 0 Then
            strErrorMsg = "此入库已完成,不能删除!"
            Return False
        End If

        '检查此入库是否有出库信息
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        ' Any WMSOutItem row that points at an item of this header blocks deletion. The query only
        ' needs to return one row.
        strSQL = "Select WMSOutItem.OutItemID From WMSOutItem,WMSInItem,WMSInMain Where " _
        & "WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
        & "And (WMSInMain.InMainID=" & lKey & ")"
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rs.EOF = False Then
            strErrorMsg = "此入库信息有已出库记录,不能删除!"
            rs.Close()
            Return False
        End If
        rs.Close()

        '检查订单是否有费用记录

        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where (SvcOrderFee.InMainID=" & lKey & ")"
        ' Any SvcOrderFee row with this InMainID blocks deletion, after the outbound check has
        ' passed.
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rs.EOF = False Then
            strErrorMsg = "此入库信息有费用记录,不能删除!"
            rs.Close()
            Return False
        End If
        rs.Close()

        Return True

    End Function

    '确认入库提交
    Public Function MakeInCommit(ByVal lKeyID As Integer) As Boolean
        ' Loads straight into this object's fields without touching lObjStatus, so any unsaved
        ' edits on this object are replaced by the stored row; lInMainID is set to the key.
        If LoadDataFromDB(lKeyID) = False Then
            ' If the load fails, only this message is set. Fields copied before a read error keep
            ' their new values.
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' The key is stored only after the load succeeds. lObjStatus is left as it was.
        lInMainID = lKeyID

        ' Both the warehouse and the inbound customer must be non-empty in the stored row.
        If strWareHouseNo.Length = 0 Or strInCustomerNo.Length = 0 Then
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            Return False
        End If

        ' Only a CommitFlag of exactly 1 blocks a repeat commit.
        If lCommitFlag = 1 Then
            strErrorMsg = "该订单已确认收货，不可重复进行操作！"
            Return False
        End If


        Dim strSql As String
        strSql = "SELECT InItemID FROM WMSInItem WHERE InMainID=" & CStr(lKeyID)
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' The loop body runs only when the query is empty at the start, and then returns. So at
        ' least one WMSInItem row is required, and with items present the loop is skipped.
        Do Until rs.EOF = False
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            Return False
        Loop

        '对比货物数量和上架库位时的数量
        Dim rs2 As ADODB.Recordset
        ' For each item, PltQty sums PalletInCount over the pallet details for that item whose
        ' pallet LocationNo exists in MTLocation. For example, InItemQty 100 with pallets of 60
        ' and 40 passes, while 60 alone fails.
        strSql = "Select InItemQty,(Select SUM(PalletInCount) From WMSPallet,WMSPalletDtl,MTLocation where WMSPallet.LocationNo=MTLocation.LocationNo " & _
                 "And WMSPallet.PalletID=WMSPalletDtl.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID) As PltQty From WMSInItem Where WMSInItem.InMainID=" & CStr(lKeyID)
        rs2 = G_objService.DB_ExecSelectSQL(strSql, False)
        Do Until rs2.EOF = True
            ' The first item whose quantity differs stops the commit. Nothing has been written yet
            ' at this point.
            If G_objService.SB_MyVal(rs2.Fields(0).Value) <> G_objService.SB_MyVal(rs2.Fields(1).Value) Then
                strErrorMsg = "上架错误，货物PCS与上架PCS不一致，不可完成！"
                Return False
            End If
            rs2.MoveNext()
        Loop

        ' The flag, the server time from GETDATE() and parameter string 101 are written in one
        ' UPDATE. This object's lCommitFlag keeps the value it was loaded with.
        strSql = "Update WMSInMain Set CommitFlag=1,CommitDate=GETDATE(),CommitPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where InMainID=" & CStr(lKeyID)


        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
            ' The log is written only after the update succeeds, using the loaded OrderBillID and
            ' key.
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "确认收货(CommitFlag) N->Y", lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If
        ' On failure the service's message replaces strErrorMsg.
        strErrorMsg = G_objService.ErrorMessage
        Return False

    End Function

    '取消确认入库提交

    Public Function MakeInCommitCancel(ByVal lKeyID As Integer) As Boolean
        Dim bolSuccess As Boolean = False
        Dim objTmp As New WMSInMain

        ' The checks use a temporary instance, so this object's fields and status are left
        ' unchanged.
        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If

        ' Refuses when CommitFlag is 0, since there is nothing to cancel.
        If objTmp.CommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            Return False
        End If

        ' A ConfirmFlag of exactly 1 blocks the cancel; MakeInConfirmCancel has to run first.
        If objTmp.ConfirmFlag = 1 Then
            strErrorMsg = "已经入库完成，不可取消确认收货！如要操作请先取消入库完成！"
            Return False
        End If

        Dim strSql As String
        ' Resets the commit fields to the same values ClearData uses: 0, 1900-01-01 and an empty
        ' string.
        strSql = "Update WMSInMain Set CommitFlag=0,CommitDate='1900-01-01',CommitPersonNo='' Where InMainID=" & CStr(lKeyID)

        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "取消确认收货(CommitFlag) Y->N", objTmp.OrderBillID, -1, objTmp.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If

    End Function

    '确认入库完成
    Public Function MakeInConfirm(ByVal lKeyID As Integer) As Boolean
        Dim bolSuccess As Boolean = False
        Dim strSql As String = ""

        ' Confirms inbound completion. It loads the row into a temporary instance and runs three
        ' quantity checks: pallet totals against item quantity, serial totals against item
        ' quantity, and serial totals against pallet details. It then stamps items and the header,
        ' clears and touches pallets, occupies locations, backs up items, runs script 98100, logs,
        ' recomputes totals, and runs optional order, fee, average-price and buy-fee steps.
        Dim objTmp As New WMSInMain

        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If

        ' Relies on the stored InMainQty total. A header whose items exist but whose stored total
        ' is still 0 is refused until CheckTotal or a save updates it.
        If objTmp.InMainQty <= 0 Then
            strErrorMsg = "入库记录中没有货物，不可完成！"
            Return False
        End If

        ' Any nonzero ConfirmFlag counts as already confirmed.
        If objTmp.ConfirmFlag > 0 Then
            strErrorMsg = "此入库已完成，不可重复操作！"
            Return False
        End If

        '检查货物的数量
        strSql = "Select InItemQty,(Select SUM(PalletInCount) From WMSPallet,WMSPalletDtl,MTLocation where WMSPallet.LocationNo=MTLocation.LocationNo " & _
                 "And WMSPallet.PalletID=WMSPalletDtl.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID) As PltQty From WMSInItem Where WMSInItem.InMainID=" & CStr(lKeyID)
        Dim rs2 As ADODB.Recordset
        rs2 = G_objService.DB_ExecSelectSQL(strSql, False)
        ' This is the same pallet-against-item check as MakeInCommit, repeated because pallets can
        ' change between commit and confirm.
        Do Until rs2.EOF = True
            If G_objService.SB_MyVal(rs2.Fields(0).Value) <> G_objService.SB_MyVal(rs2.Fields(1).Value) Then
                strErrorMsg = "上架错误，货物PCS与上架PCS不一致，不可完成！"
                Return False
            End If
            rs2.MoveNext()
        Loop


        '更新货物的数量等信息
        '检查货物的数量
        Dim rs1 As ADODB.Recordset
        ' For each item, SUM(DtlQty) of its serial rows is compared with InItemQty. Items without
        ' serial rows drop out of the join, and a zero sum is skipped. For example, InItemQty 50
        ' with a serial total of 48 fails, while no serial rows passes.
        rs1 = G_objService.DB_ExecSelectSQL("Select SUM(DtlQty),WMSInItem.InItemQty from WMSInItemDtl," & _
                                            "WMSInItem Where WMSInItemDtl.InItemID=WMSInItem.InItemID " & _
                                            "And WMSInItem.InMainID=" & lKeyID & "  group by WMSInItemDtl.InItemID,WMSInItem.InItemQty", False)
        Do Until rs1.EOF = True
            If G_objService.SB_MyVal(rs1.Fields(0).Value) > 0 Then
                If G_objService.SB_MyVal(rs1.Fields(0).Value) <> G_objService.SB_MyVal(rs1.Fields(1).Value) Then
                    strErrorMsg = "入库货物序列号数量不一致,请检查!"
                    Return False
                End If
            End If
            rs1.MoveNext()
        Loop


        '检查货物明细的数量
        Dim rs As ADODB.Recordset
        ' For each pallet detail of this header, the serial rows attached to it must total its
        ' PalletInCount whenever that total is positive.
        rs = G_objService.DB_ExecSelectSQL("Select SUM(DtlQty) AS QtyBarCode,WMSPalletDtl.PalletInCount From WMSInItemDtl,WMSPalletDtl,WMSInItem Where WMSInItemDtl.PalletDtlID=WMSPalletDtl.PalletDtlID " & _
                                            "And WMSPalletDtl.InItemID=WMSInItem.InItemID " & _
                                            "And WMSInItem.InMainID=" & lKeyID & " Group by WMSPalletDtl.PalletDtlID,WMSPalletDtl.PalletInCount", False)
        Do Until rs.EOF = True
            If G_objService.SB_MyVal(rs.Fields(0).Value) > 0 Then
                If G_objService.SB_MyVal(rs.Fields(0).Value) <> G_objService.SB_MyVal(rs.Fields("PalletInCount").Value) Then
                    strErrorMsg = "托盘明细PCS与序列号个数不一致,请检查!"
                    Return False
                End If
            End If
            rs.MoveNext()
        Loop


        '置所有的入库项为入库成功状态
        strSql = "Update WMSInItem Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.LG_GetParaStr(101) & _
            "' Where ConfirmFlag=0 And InMainID=" & CStr(lKeyID)

        ' Only items still at ConfirmFlag 0 are stamped, so items confirmed earlier through
        ' MakeItemConfirm keep their own date and person. The result is not checked.
        G_objService.DB_ExecUpdateSQL(strSql, False)


        '设置主表的状态

        strSql = "Update WMSInMain set InMainStatus=10,ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.LG_GetParaStr(101) & _
            "',StatusDate=GetDate(),StatusPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where InMainID=" & CStr(lKeyID)

        ' Everything after this depends on the header update. If it fails, the item stamps above
        ' stay in the table and the function returns False.
        If G_objService.DB_ExecUpdateSQL(strSql, False) Then


            ' Two statements go in one batch. The first clears the pallets owned by the header.
            ' The second updates ChangeDate on every pallet holding any of its items, even one
            ' whose InMainID is different.
            strSql = "Update WMSPallet Set ClearFlag=1,ClearDate=GetDate(),ClearPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where InMainID=" & CStr(lKeyID) & ";"
            strSql = strSql & "Update WMSPallet Set ChangeDate=GetDate() Where PalletID In (Select PalletID From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=" & CStr(lKeyID) & ")"
            G_objService.DB_ExecUpdateSQL(strSql, False)

            Dim objLC As New MTLocation
            objLC.SetService(G_objService)
            Dim rs3 As ADODB.Recordset
            ' Each pallet of the header calls MakeLocationOccupy with its LocationNo, 0 and its
            ' PalletID; results are not checked.
            rs3 = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID=" & CStr(lKeyID), False)
            Do Until rs3.EOF = True
                objLC.MakeLocationOccupy(G_objService.SB_MyTrim(rs3.Fields("LocationNo").Value), 0, _
                                         CInt(G_objService.SB_MyVal(rs3.Fields("PalletID").Value)))
                rs3.MoveNext()
            Loop

            ' The item snapshot is taken after the pallet updates and before the script,
            ' CheckTotal and the fee steps run.
            Call SubMakeInItemBackup(lKeyID)

            ' The script is called with code 98100 and the header key; the other two arguments are
            ' -1.
            Call SubExecScript(G_objService, 98100, lKeyID, -1, -1)


            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, _
                "入库完成(ConfirmFlag):N->Y", objTmp.OrderBillID, -1, objTmp.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

            ' Success is fixed here. Failures in CheckTotal and the optional steps below do not
            ' change the returned True.
            bolSuccess = True

            '检查上次的条码数量是否正确
            Call CheckTotal(lKeyID)

            ' The order check runs only for a positive OrderBillID, using the value loaded before
            ' confirmation.
            If objTmp.OrderBillID > 0 Then
                '检查订单是否完成

                Dim objOBL As New WMSFunMain
                objOBL.SetService(G_objService)
                objOBL.MakeCheckOBLIn(0, objTmp.OrderBillID)
            End If


            ' The fee step runs when system value 21036 is positive. Its second argument is True
            ' only when system value 21037 is also positive.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21036)) > 0 Then
                Dim bolAllowToSale As Boolean = False
                '手工入库时需要核准费用
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21037)) > 0 Then
                    bolAllowToSale = True
                End If

                Call MakeFee(lKeyID, bolAllowToSale)
            End If

            '计算单货品的平均价格
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041)) > 0 Then
                ' Each distinct cargo number on the header has its average price recalculated when
                ' system value 21041 is positive.
                Call SubCacuAvgPri(lKeyID)
            End If


            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21042)) > 0 Then
                ' The buy-fee step runs only when system value 21042 is positive.
                Call SubMakeBuyFee(lKeyID)
            End If

        End If
        Return bolSuccess


    End Function

    '取消确认入库完成
    Public Function MakeInConfirmCancel(ByVal lKeyID As Integer) As Boolean
        Dim bolSuccess As Boolean = False
        ' Undoes completion. Its guards run in order: the row loads, InMainOutQty is not positive,
        ' and ConfirmFlag is not 0. A failing guard sets the message and falls to End Function, so
        ' the result is the default False.
        Dim objTmp As New WMSInMain

        ' The checks read a temporary instance, so this object's fields and status are left
        ' unchanged.
        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            bolSuccess = False
        ElseIf objTmp.InMainOutQty > 0 Then
            strErrorMsg = "此单已有出库，不可取消入库!"
            bolSuccess = False
        ElseIf objTmp.ConfirmFlag = 0 Then
            strErrorMsg = "此记录未入库完成！"
            bolSuccess = False
        Else
            '检查此入库是否有出库信息
            Dim rs As ADODB.Recordset
            Dim strSQL As String

            ' Any pre-outbound allocation row pointing at this header's items blocks the cancel,
            ' before anything is written.
            strSQL = "Select WMSOutPreItemDtl.OutPreItemDtlID from WMSOutPreItemDtl,WMSInItem,WMSInMain where " _
            & "WMSOutPreItemDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
            & "And (WMSInMain.InMainID=" & lKeyID & ")"

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If rs.EOF = False Then
                strErrorMsg = "此入库记录有已配货，不可取消入库!"
                Return False
            End If

            ' Outbound item rows block the cancel with the same message as allocation rows.
            strSQL = "Select WMSOutItem.OutItemID from WMSOutItem,WMSInItem,WMSInMain where " _
            & "WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID " _
            & "And (WMSInMain.InMainID=" & lKeyID & ")"

            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            If rs.EOF = False Then
                strErrorMsg = "此入库记录有已配货，不可取消入库!"
                Return False
            End If

            '置所有的入库项为未入库完成状态
            strSql = "Update WMSInItem Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where InMainID=" & CStr(lKeyID)

            ' All items of the header are reset, with no ConfirmFlag filter, including items
            ' confirmed one by one.
            G_objService.DB_ExecUpdateSQL(strSql, False)

            ' Pallet clear fields go back to 0, 1900-01-01 and an empty string. The result is not
            ' checked.
            strSql = "Update WMSPallet Set ClearFlag=0,ClearDate='1900-01-01',ClearPersonNo=''  where InMainID=" & CStr(lKeyID)

            G_objService.DB_ExecUpdateSQL(strSql, False)

            '设置主表的状态
            strSql = "Update WMSInMain Set InMainStatus=0,ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='',StatusDate='1900-01-01',StatusPersonNo='' Where InMainID=" & CStr(lKeyID)

            ' The return value depends only on this header update. The location release, pallet
            ' deletes and totals below run whether it succeeds or not.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, _
               "取消入库完成(ConfirmFlag):Y->N", objTmp.OrderBillID, -1, objTmp.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

                bolSuccess = True
            End If

            '关联托盘解

            Dim objPallet As New WMSPallet
            Dim objLC As New MTLocation
            objPallet.SetService(G_objService)
            objLC.SetService(G_objService)
            Dim rs1 As ADODB.Recordset
            ' Locations are released with code 5 only when system value 21064 is 0; with any other
            ' value the locations are left as they are.
            rs1 = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID='" & CStr(lKeyID) & "' Order By LocationNo", False)
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21064)) = 0 Then
                Do Until rs1.EOF = True
                    objLC.MakeLocationRelease(G_objService.SB_MyTrim(rs1.Fields("LocationNo").Value), 5)
                    rs1.MoveNext()
                Loop
            End If

            ' The pallets are queried again because the first recordset was read to its end, or
            ' not read at all, in the release loop.
            rs1 = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID='" & CStr(lKeyID) & "' Order By LocationNo", False)
            Do Until rs1.EOF = True
                ' Every pallet of the header is deleted through WMSPallet.Delete, and each result
                ' is ignored.
                objPallet.Delete( _
                    CInt(G_objService.SB_MyTrim(rs1.Fields("PalletID").Value)))
                rs1.MoveNext()
            Loop

            '检查上次的条码数量是否正确
            Call CheckTotal(lKeyID)

            If objTmp.OrderBillID > 0 Then
                '检查订单是否完成

                Dim objOBL As New WMSFunMain
                objOBL.SetService(G_objService)
                objOBL.MakeCheckOBLIn(0, objTmp.OrderBillID)
            End If


            '计算单货品的平均价格
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041)) > 0 Then
                ' Average prices are recalculated for the header's cargo, the same as at
                ' confirmation.
                Call SubCacuAvgPri(lKeyID)
            End If

            ' Reached only after the guards pass, so bolSuccess reflects the header update.
            Return bolSuccess

        End If
    End Function

    Public Function MakeItemConfirm(ByVal lInItemID As Integer) As Boolean
        Dim bolSuccess As Boolean = False
        Dim strSql As String = ""

        ' Confirms one item by itself. The item must have a positive quantity, a matching placed
        ' quantity (or none placed), a matching serial count, and must not be confirmed yet. Each
        ' of its pallets is then cleared and set on its location, and the item is saved with
        ' ConfirmFlag 1.
        Dim objItem As New WMSInItem

        objItem.SetService(G_objService)

        If objItem.LoadFromDB(lInItemID) = False Then
            strErrorMsg = "没有找到对应的货物!"
            Return False
        End If

        ' The item's own stored quantity must be above 0.
        If objItem.InItemQty <= 0 Then
            strErrorMsg = "货物PCS为0，不可完成！"
            Return False
        End If


        Dim rs As ADODB.Recordset
        ' The CASE turns a NULL sum into 0, so an item with no pallet details reads as 0 placed.
        rs = G_objService.DB_ExecSelectSQL("Select case when sum(PalletInCount) is null then 0 else sum(PalletInCount)  end from WMSPalletDtl,WMSInItem where WMSPalletDtl.InItemID=WMSInItem.InItemID " & _
                                            "and WMSInItem.InItemID='" & lInItemID & "' ", False)

        ' Fails only when pallets hold a nonzero total that differs from InItemQty. For example,
        ' with quantity 20, a placed total of 0 or 20 passes and 15 fails.
        If objItem.InItemQty <> rs.Fields(0).Value And rs.Fields(0).Value <> 0 Then
            strErrorMsg = "货物明细合计PCS与库位合计PCS不一致，不可完成！"
            Return False
        End If

        '检查货物明细的数量
        Dim rs1 As ADODB.Recordset
        ' Counts serial rows with count(*), not SUM(DtlQty) as MakeInConfirm does, so each serial
        ' row counts as one piece. An item with no serial rows returns no row and passes.
        rs1 = G_objService.DB_ExecSelectSQL("Select count(*),WMSInItem.InItemQty  from WMSInItemDtl," & _
                                            "WMSInItem Where WMSInItemDtl.InItemID=WMSInItem.InItemID " & _
                                            " and WMSInItem.InItemID='" & lInItemID & "'  group by WMSInItemDtl.InItemID,WMSInItem.InItemQty", False)
        Do Until rs1.EOF = True
            If rs1.Fields(0).Value <> rs1.Fields(1).Value Then
                strErrorMsg = "货物明细PCS与条形码个数不一致,请新增条形码"
                Return False
            End If
            rs1.MoveNext()
        Loop

        ' The already-confirmed check comes after the quantity checks, so a confirmed item with a
        ' mismatch reports the quantity message.
        If objItem.ConfirmFlag = 1 Then
            strErrorMsg = "此记录已入库！"
            Return False
        End If

        Dim objPlt As New WMSPallet
        Dim objLC As New MTLocation
        '设置库位
        Dim rs2 As ADODB.Recordset
        ' The item's pallets are processed in LocationNo order, each reloaded as a full WMSPallet.
        rs2 = G_objService.DB_ExecSelectSQL("select  WMSPallet.PalletID from WMSInItem,WMSPalletDtl,WMSPallet where WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSPalletDtl.PalletID=WMSPallet.PalletID  and WMSInItem.InItemID='" & lInItemID & "'  order by Locationno", False)
        Do Until rs2.EOF = True
            '托盘状态修改
            objPlt.SetService(G_objService)
            ' A pallet that fails to load is skipped without an error.
            If objPlt.LoadFromDB(CInt(rs2.Fields("PalletID").Value)) = True Then

                ' A pallet with no LocationNo stops the confirm. Pallets earlier in the loop have
                ' already been saved and their locations updated.
                If objPlt.LocationNo = "" Then
                    strErrorMsg = "托盘条码为'" & objPlt.PalletBarCode & "'未上架 "
                    Return False
                End If
                ' Only pallets not yet cleared are stamped and saved, and a failed save returns
                ' with the pallet's own message.
                If objPlt.ClearFlag = 0 Then
                    objPlt.ClearFlag = 1
                    objPlt.ClearDate = Now
                    objPlt.ClearPersonNo = G_objService.LG_GetParaStr(101)
                    If objPlt.SaveToDB(-1) = False Then
                        strErrorMsg = "此单下库位为'" & objPlt.LocationNo & "' " & objPlt.ErrorMessage
                        Return False
                    End If
                End If
                '库位操作
                objLC.SetService(G_objService)
                If objLC.LoadFromDB(objPlt.LocationNo) = True Then
                    '原库位转至对应的旧.
                    objLC.PrePalletID = objLC.PalletID
                    objLC.PalletID = CInt(G_objService.SB_MyVal(rs2.Fields("PalletID").Value))
                    objLC.LCStatus = 1
                    objLC.SaveToDB()
                End If

            End If
            rs2.MoveNext()
        Loop

        ' The item is saved last, so its ConfirmFlag changes only after all of its pallets were
        ' processed. A failed save returns the item's message.
        objItem.ConfirmFlag = 1
        objItem.ConfirmDate = Now
        objItem.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
        If objItem.SaveToDB() = True Then
            bolSuccess = True
        Else
            strErrorMsg = objItem.ErrorMessage
        End If
        Return bolSuccess

    End Function
    '生成预出库单
    Public Function MakeOutPreMain(ByVal lMyInMainID As Integer, ByVal lMyOrderBillID As Integer) As Integer
        Dim strSql As String

        ' Creates a pre-outbound order that mirrors a confirmed inbound order. It returns 0 for
        ' refusals before anything is written, the new OutPreMainID on success, and -1 when the
        ' header save fails.
        Dim objInMain As New WMSInMain
        objInMain.SetService(G_objService)
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)
        If objInMain.LoadFromDB(lMyInMainID) = False Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If

        ' Only a confirmed inbound order (nonzero ConfirmFlag) can be mirrored.
        If objInMain.ConfirmFlag = 0 Then
            strErrorMsg = "入库未完成，不可操作！"
            Return 0
        End If

        '检查是否已出库
        Dim rs As ADODB.Recordset
        strSql = "SELECT InItemID,InItemQty,InItemAllocateQty FROM WMSInItem WHERE InMainID=" & CStr(lMyInMainID)
        rs = New ADODB.Recordset
        ' Opened as a static, read-only cursor so the same recordset can be rewound with MoveFirst
        ' after the check loop.
        G_objService.DB_GetRecordSet(rs, strSql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        Do Until rs.EOF = True
            ' Any item with a positive InItemAllocateQty blocks the operation.
            If G_objService.SB_MyVal(rs.Fields("InItemAllocateQty").Value) > 0 Then
                strErrorMsg = "入库下有已配货或已出库货物，不可操作！"
                Return 0
            End If
            rs.MoveNext()
        Loop


        '创建预出库单
        Dim objOutPre As New WMSOutPreMain
        objOutPre.SetService(G_objService)
        Dim objOutPreItem As New WMSOutPreItem
        objOutPreItem.SetService(G_objService)

        ' The order link comes from the argument, not from the inbound row's own OrderBillID.
        objOutPre.OrderBillID = lMyOrderBillID
        objOutPre.OutPreMainCode = objInMain.InMainCode
        objOutPre.OutPreMainDate = Now
        objOutPre.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOutPre.MakingDate = Now
        objOutPre.OutPreMainDate = Now
        objOutPre.VenderContactor = objInMain.VenderContactor
        objOutPre.VenderTel = objInMain.VenderTel
        objOutPre.VenderFax = objInMain.VenderFax
        objOutPre.VenderEmail = objInMain.VenderEmail

        objOutPre.CustomerContactor = objInMain.CustomerContactor

        objOutPre.CustomerTel = objInMain.CustomerTel
        objOutPre.CustomerFax = objInMain.CustomerFax
        objOutPre.CustomerEmail = objInMain.CustomerEmail
        objOutPre.CustomerCode = objInMain.CustomerCode
        objOutPre.WareHouseNo = objInMain.WareHouseNo
        objOutPre.OutPreMainType = objInMain.InMainType
        objOutPre.OutPreMainNote = objInMain.InMainNote
        objOutPre.PreOutCustomerNo = objInMain.InCustomerNo

        objOutPre.OutPreContractCode = objInMain.InContractCode
        ' The department comes from parameter string 100 instead of the inbound row's
        ' DepartmentNo.
        objOutPre.DepartmentNo = G_objService.LG_GetParaStr(100)
        objOutPre.OutPreMainPkgQty = objInMain.InMainPkgQty
        objOutPre.TransportCode = objInMain.TransportCode
        objOutPre.TruckCompanyName = objInMain.TruckCompanyName
        objOutPre.WMSInnerType = objInMain.WMSInnerType

        ' The check loop left the recordset at its end, so it is rewound before the item copies.
        rs.MoveFirst()

        If objOutPre.SaveToDB() = True Then
            Do Until rs.EOF = True
                If objInItem.LoadFromDB(CInt(rs.Fields("InItemID").Value)) Then
                    ' The item object is reset for each row so values do not carry over from the
                    ' previous item.
                    objOutPreItem.ClearData(False)

                    objOutPreItem.OutPreMainID = objOutPre.OutPreMainID

                    objOutPreItem.OutPreItemCargoNo = objInItem.InItemCargoNo
                    ' MakeDefFromMaterial runs before the copies, so each value copied from the
                    ' inbound item replaces the material default.
                    objOutPreItem.MakeDefFromMaterial()
                    objOutPreItem.OutPreItemQty = objInItem.InItemQty
                    objOutPreItem.OutPreItemColor = objInItem.InItemColor
                    objOutPreItem.OutPreItemCode = objInItem.InItemCode
                    objOutPreItem.OutPreItemHSCode = objInItem.InItemHSCode
                    objOutPreItem.OutPreItemStyleNo = objInItem.InItemStyleNo
                    objOutPreItem.OutPreItemCodeNo = objInItem.InItemCodeNo
                    objOutPreItem.OutPreItemMatch1No = objInItem.InItemMatch1No
                    objOutPreItem.OutPreItemMatch2No = objInItem.InItemMatch2No
                    objOutPreItem.OutPreItemMatch3No = objInItem.InItemMatch3No
                    objOutPreItem.OutPreItemMatch4No = objInItem.InItemMatch4No
                    objOutPreItem.OutPreItemMatch5No = objInItem.InItemMatch5No
                    objOutPreItem.OutPreItemMatch6No = objInItem.InItemMatch6No
                    objOutPreItem.OutPreItemMatch7No = objInItem.InItemMatch7No
                    objOutPreItem.OutPreItemCargoName = objInItem.InItemCargoName
                    objOutPreItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage

                    objOutPreItem.OutPreItemLength = objInItem.InItemLength
                    objOutPreItem.OutPreItemHeight = objInItem.InItemHeight
                    objOutPreItem.OutPreItemWidth = objInItem.InItemWidth
                    objOutPreItem.OutPreItemVolumn = objInItem.InItemVolumn
                    objOutPreItem.OutPreItemWeight = objInItem.InItemWeight
                    objOutPreItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage
                    objOutPreItem.OutPreItemPri = objInItem.InItemPri
                    ' The amount, total volume and total weight are derived from the per-piece
                    ' values. For example, price 2.5 with quantity 4 gives amount 10, and a volume
                    ' of 0.2 gives total volume 0.8.
                    objOutPreItem.OutPreItemAmount = objOutPreItem.OutPreItemPri * objOutPreItem.OutPreItemQty
                    objOutPreItem.OutPreItemTolVol = objOutPreItem.OutPreItemVolumn * objOutPreItem.OutPreItemQty
                    objOutPreItem.OutPreItemTolWt = objOutPreItem.OutPreItemWeight * objOutPreItem.OutPreItemQty

                    ' Item save results are not checked, so the returned ID does not show whether
                    ' every item was saved.
                    objOutPreItem.SaveToDB()
                End If
                rs.MoveNext()
            Loop
            Return objOutPre.OutPreMainID
        Else
            strErrorMsg = objOutPre.ErrorMessage
            Return -1
        End If
    End Function

    Private Sub SubMakeInItemBackup(ByVal lMyInMainID As Integer)
        Dim ObjBackUp As New WMSInItemInit
        ObjBackUp.SetService(G_objService)

        ' Runs only when system value 21035 is positive. It first deletes the header's old
        ' WMSInItemInit rows, so repeated confirmations replace the snapshot instead of adding to
        ' it.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21035)) > 0 Then
            Dim strSql As String
            strSql = "Delete From WMSInItemInit Where InMainID=" & lMyInMainID
            G_objService.DB_ExecUpdateSQL(strSql, False)

            Dim rs As ADODB.Recordset
            rs = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem Where InMainID=" & lMyInMainID, False)

            Do Until rs.EOF = True
                ObjBackUp.ClearData(False)
                ' Each item is copied into a cleared backup object by key and saved; results are
                ' not checked.
                ObjBackUp.CopyFromInItem(CInt(rs.Fields("InItemID").Value))
                ObjBackUp.SaveToDB()
                rs.MoveNext()
            Loop
        End If
    End Sub

    Private Sub SubCacuAvgPri(ByVal lMyInMainID As Integer)
        Dim objCargo As New MTMaterial
        objCargo.SetService(G_objService)
        Dim rs2 As ADODB.Recordset
        ' DISTINCT makes each cargo number appear once, so a material used on several items is
        ' recalculated only once, via MakeCacuAvtPri with 0 and the trimmed number.
        rs2 = G_objService.DB_ExecSelectSQL("Select Distinct InItemCargoNo from WMSInItem Where InMainID=" & lMyInMainID, False)
        Do Until rs2.EOF = True
            objCargo.MakeCacuAvtPri(0, G_objService.SB_MyTrim(rs2.Fields("InItemCargoNo").Value))
            rs2.MoveNext()
        Loop
    End Sub
End Class
