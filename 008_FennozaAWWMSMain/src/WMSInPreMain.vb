' Holds one inbound plan row of table WMSInPreMain in private fields behind change-tracking
' properties, and moves that row to and from the database through the service object G_objService.
' SetService must first receive a connected service, because every load, delete, commit,
' conversion and merge goes through G_objService. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object Original. Property setters then move it to Modified through
' ChangeObjStatus, and ClearData returns it to New with its key fields at -1. GetInsertSQL and
' GetUpdateSQL turn the fields back into SQL text, while the custom operations commit a plan, turn
' it into an actual inbound receipt with items, merge duplicate item lines, recompute totals from
' the items and delete a plan together with its items.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Partial Public Class WMSInPreMain
    Inherits SysBaseCargo


    ''' <summary>
    ''' Life-cycle state of the object. It is New after construction, ClearData or a successful
    ''' Delete, Original after a successful LoadFromDB, and Modified once a tracked property changes
    ''' a loaded value. CopyFromDB reads it to decide whether a reload is needed, and
    ''' MakeFromOutPreMain reads it to refuse any object that is not New.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.SysObjNew
    ''' <summary>
    ''' Text of the last failure, exposed through ErrorMessage. Plain failure paths overwrite it,
    ''' but the On Error handlers in LoadFromDB, Delete and LoadDataFromDB append ErrorToString to
    ''' whatever it already holds, so one message can combine text from more than one step.
    ''' </summary>
    Dim strErrorMsg As String = ""

    ''' <summary>
    ''' Every instance starts in the New state with cleared fields, so ids start at -1 and dates at
    ''' 1900-01-01 rather than at the type defaults.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. On False the previously stored
    ''' G_objService is left as it was, so a caller should check the result before it loads or saves
    ''' through this object.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' The setter writes the status directly and does not run ChangeObjStatus, so a caller can
    ''' force Original or New without touching any data field.
    ''' </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of strErrorMsg. Check it after a method returns False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property
#Region "定义数据变量"

    ''' <summary>
    ''' Primary key of the plan row; -1 means that no row is loaded yet. Unlike most setters below,
    ''' this one does not call ChangeObjStatus, so assigning an id leaves the status unchanged.
    ''' LoadFromDB, CopyFromDB and Delete fall back to this value when they get no key.
    ''' </summary>
    Dim lInPreMainID As Integer
    Public Property InPreMainID As Integer
        Get
            Return lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            lInPreMainID = Value
        End Set
    End Property

    ''' <summary>
    ''' Plan type. MakeFromOutPreMain sets it from its argument, and MakeToInMain copies it into the
    ''' receipt's InMainType.
    ''' </summary>
    Dim lInPreMainType As Integer
    Public Property InPreMainType As Integer
        Get
            Return lInPreMainType
        End Get
        Set(ByVal Value As Integer)
            ' This equality check, repeated in every tracked setter, keeps an Original object
            ' Original when a form writes back the value it just read. Only a real change calls
            ' ChangeObjStatus, which marks a loaded object as Modified.
            If lInPreMainType = Value Then Return
            lInPreMainType = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Flow number of the plan. When it is empty, SubSetFlowNo fills it from FL_GenerateFlowNo
    ''' called with 1002.
    ''' </summary>
    Dim strInPreMainFlowNo As String
    Public Property InPreMainFlowNo As String
        Get
            Return strInPreMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strInPreMainFlowNo = Value Then Return
            strInPreMainFlowNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Plan code. MakeToInMain copies it into InMainCode, and the delete log records it.
    ''' </summary>
    Dim strInPreMainCode As String
    Public Property InPreMainCode As String
        Get
            Return strInPreMainCode
        End Get
        Set(ByVal Value As String)
            If strInPreMainCode = Value Then Return
            strInPreMainCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets it to 1900-01-01. Both SQL builders write it as text in the form yyyy-MM-dd
    ''' HH:mm:ss, and MakeFromOutPreMain sets it to Now.
    ''' </summary>
    Dim dtMakingDate As DateTime
    Public Property MakingDate As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeFromOutPreMain fills it from LG_GetParaStr(101). MakeToInMain does not carry it over,
    ''' because the receipt gets the current user instead.
    ''' </summary>
    Dim strMakingPersonNo As String
    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Total quantity of the plan. CheckTotal recomputes the stored column as the sum of the item
    ''' InPreItemQty values, so this field only shows the new total after a reload.
    ''' </summary>
    Dim cInPreMainQty As Decimal
    Public Property InPreMainQty As Decimal
        Get
            Return cInPreMainQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainQty = Value Then Return
            cInPreMainQty = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Status code of the plan. It is read, cleared to 0 and written back like the other numbers,
    ''' and no method shown branches on it.
    ''' </summary>
    Dim lInPreMainStatus As Integer
    Public Property InPreMainStatus As Integer
        Get
            Return lInPreMainStatus
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainStatus = Value Then Return
            lInPreMainStatus = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Note text. MakeToInMain copies it into the receipt's InMainNote.
    ''' </summary>
    Dim strInPreMainNote As String
    Public Property InPreMainNote As String
        Get
            Return strInPreMainNote
        End Get
        Set(ByVal Value As String)
            If strInPreMainNote = Value Then Return
            strInPreMainNote = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeFromOutPreMain fills it from LG_GetParaStr(100). MakeToInMain copies it to the receipt,
    ''' and the delete log records it.
    ''' </summary>
    Dim strDepartmentNo As String
    Public Property DepartmentNo As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Return
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeInPreCommit and MakeToInMain set this flag to 1 in the database only. The in-memory
    ''' value changes only after the next load.
    ''' </summary>
    Dim lPreCommitFlag As Integer
    Public Property PreCommitFlag As Integer
        Get
            Return lPreCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreCommitFlag = Value Then Return
            lPreCommitFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' The commit SQL takes this date from GETDATE() on the database server, not from the client
    ''' clock.
    ''' </summary>
    Dim dtPreCommitDate As DateTime
    Public Property PreCommitDate As DateTime
        Get
            Return dtPreCommitDate
        End Get
        Set(ByVal Value As DateTime)
            If dtPreCommitDate = Value Then Return
            dtPreCommitDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' The commit SQL fills it with LG_GetParaStr(101) after passing that value through
    ''' SB_FormatSQLString.
    ''' </summary>
    Dim strPreCommitPersonNo As String
    Public Property PreCommitPersonNo As String
        Get
            Return strPreCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreCommitPersonNo = Value Then Return
            strPreCommitPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeInPreCommit refuses to run when this flag is 1. No method in this class sets it.
    ''' </summary>
    Dim lPreConfirmFlag As Integer
    Public Property PreConfirmFlag As Integer
        Get
            Return lPreConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreConfirmFlag = Value Then Return
            lPreConfirmFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim dtPreConfirmDate As DateTime
    Public Property PreConfirmDate As DateTime
        Get
            Return dtPreConfirmDate
        End Get
        Set(ByVal Value As DateTime)
            If dtPreConfirmDate = Value Then Return
            dtPreConfirmDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strPreConfirmPersonNo As String
    Public Property PreConfirmPersonNo As String
        Get
            Return strPreConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreConfirmPersonNo = Value Then Return
            strPreConfirmPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets it to -1. MakeToInMain passes it to the receipt, which then hands it to every
    ''' converted item, and the delete log records it.
    ''' </summary>
    Dim lHBillID As Integer
    Public Property HBillID As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID = Value Then Return
            lHBillID = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets it to -1. MakeToInMain passes it to the receipt, and it becomes the order
    ''' reference in the commit and delete log entries.
    ''' </summary>
    Dim lOrderBillID As Integer
    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID = Value Then Return
            lOrderBillID = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Total weight. CheckTotal recomputes the stored column as the sum of the item InPreItemTolWT
    ''' values.
    ''' </summary>
    Dim cInPreMainWT As Decimal
    Public Property InPreMainWT As Decimal
        Get
            Return cInPreMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainWT = Value Then Return
            cInPreMainWT = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Total volume. CheckTotal recomputes the stored column as the sum of the item InPreItemTolVol
    ''' values.
    ''' </summary>
    Dim cInPreMainVol As Decimal
    Public Property InPreMainVol As Decimal
        Get
            Return cInPreMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainVol = Value Then Return
            cInPreMainVol = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeInPreCommit and MakeToInMain both require it to be non-empty, together with
    ''' InPreCustomerNo. MakeFromOutPreMain fills it from its strWHNo argument or from
    ''' LG_GetParaStr(110).
    ''' </summary>
    Dim strWareHouseNo As String
    Public Property WareHouseNo As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo = Value Then Return
            strWareHouseNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Vendor number. It always becomes the receipt's VenderNo, and with lType 1 MakeToInMain also
    ''' uses it as the receipt's inbound customer.
    ''' </summary>
    Dim strPreVenderNo As String
    Public Property PreVenderNo As String
        Get
            Return strPreVenderNo
        End Get
        Set(ByVal Value As String)
            If strPreVenderNo = Value Then Return
            strPreVenderNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Inbound customer. MakeInPreCommit and MakeToInMain refuse to run when it is empty, and with
    ''' any lType other than 1 MakeToInMain uses it as the receipt's InCustomerNo.
    ''' </summary>
    Dim strInPreCustomerNo As String
    Public Property InPreCustomerNo As String
        Get
            Return strInPreCustomerNo
        End Get
        Set(ByVal Value As String)
            If strInPreCustomerNo = Value Then Return
            strInPreCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Id of the actual inbound receipt made from this plan; ClearData sets it to -1. Any value
    ''' above 0 blocks MakeToInMain and Delete, and MakeCombineItem reads the stored column for the
    ''' same check. MakeToInMain sets it after a successful conversion.
    ''' </summary>
    Dim lInMainID As Integer
    Public Property InMainID As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID = Value Then Return
            lInMainID = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Package count. CheckTotal recomputes the stored column as the sum of the item
    ''' InPrePackageQty values.
    ''' </summary>
    Dim cInPreMainPkgQty As Decimal
    Public Property InPreMainPkgQty As Decimal
        Get
            Return cInPreMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainPkgQty = Value Then Return
            cInPreMainPkgQty = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Plan date. It is cleared to 1900-01-01 and stored as formatted text like the other dates.
    ''' </summary>
    Dim dtInPreMainDate As DateTime
    Public Property InPreMainDate As DateTime
        Get
            Return dtInPreMainDate
        End Get
        Set(ByVal Value As DateTime)
            If dtInPreMainDate = Value Then Return
            dtInPreMainDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Expected arrival date. MakeToInMain copies it into both InMainDate and OrderInDate of the
    ''' receipt.
    ''' </summary>
    Dim dtOrderInDate As DateTime
    Public Property OrderInDate As DateTime
        Get
            Return dtOrderInDate
        End Get
        Set(ByVal Value As DateTime)
            If dtOrderInDate = Value Then Return
            dtOrderInDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Contract code. MakeToInMain copies it into InContractCode.
    ''' </summary>
    Dim strInPreContractCode As String
    Public Property InPreContractCode As String
        Get
            Return strInPreContractCode
        End Get
        Set(ByVal Value As String)
            If strInPreContractCode = Value Then Return
            strInPreContractCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeToInMain copies this vendor contact and the vendor telephone, fax and e-mail below onto
    ''' the receipt one field at a time.
    ''' </summary>
    Dim strVenderContactor As String
    Public Property VenderContactor As String
        Get
            Return strVenderContactor
        End Get
        Set(ByVal Value As String)
            If strVenderContactor = Value Then Return
            strVenderContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strVenderTel As String
    Public Property VenderTel As String
        Get
            Return strVenderTel
        End Get
        Set(ByVal Value As String)
            If strVenderTel = Value Then Return
            strVenderTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strVenderFax As String
    Public Property VenderFax As String
        Get
            Return strVenderFax
        End Get
        Set(ByVal Value As String)
            If strVenderFax = Value Then Return
            strVenderFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strVenderEmail As String
    Public Property VenderEmail As String
        Get
            Return strVenderEmail
        End Get
        Set(ByVal Value As String)
            If strVenderEmail = Value Then Return
            strVenderEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeToInMain copies this customer contact and the customer telephone, fax and e-mail below
    ''' onto the receipt under the same names.
    ''' </summary>
    Dim strCustomerContactor As String
    Public Property CustomerContactor As String
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor = Value Then Return
            strCustomerContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strCustomerTel As String
    Public Property CustomerTel As String
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel = Value Then Return
            strCustomerTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strCustomerFax As String
    Public Property CustomerFax As String
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax = Value Then Return
            strCustomerFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strCustomerEmail As String
    Public Property CustomerEmail As String
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail = Value Then Return
            strCustomerEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeToInMain copies the driver name, driver telephone and car number below into the
    ''' receipt's InMainDriverName, InMainDriverTel and InMainCarNum.
    ''' </summary>
    Dim strInPreMainDriveName As String
    Public Property InPreMainDriveName As String
        Get
            Return strInPreMainDriveName
        End Get
        Set(ByVal Value As String)
            If strInPreMainDriveName = Value Then Return
            strInPreMainDriveName = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strInPreMainDriveTel As String
    Public Property InPreMainDriveTel As String
        Get
            Return strInPreMainDriveTel
        End Get
        Set(ByVal Value As String)
            If strInPreMainDriveTel = Value Then Return
            strInPreMainDriveTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strInPreMainCarNum As String
    Public Property InPreMainCarNum As String
        Get
            Return strInPreMainCarNum
        End Get
        Set(ByVal Value As String)
            If strInPreMainCarNum = Value Then Return
            strInPreMainCarNum = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Outbound flow number. It is loaded, cleared and written with the other columns, and
    ''' MakeToInMain does not copy it to the receipt.
    ''' </summary>
    Dim strOutMainFlowNo As String
    Public Property OutMainFlowNo As String
        Get
            Return strOutMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strOutMainFlowNo = Value Then Return
            strOutMainFlowNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeToInMain copies this buy-agent number and the buy-agent contact, telephone, fax, e-mail
    ''' and name below onto the receipt under the same names.
    ''' </summary>
    Dim strBuyAgentNo As String
    Public Property BuyAgentNo As String
        Get
            Return strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            If strBuyAgentNo = Value Then Return
            strBuyAgentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentContactor As String
    Public Property BuyAgentContactor As String
        Get
            Return strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactor = Value Then Return
            strBuyAgentContactor = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentTel As String
    Public Property BuyAgentTel As String
        Get
            Return strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If strBuyAgentTel = Value Then Return
            strBuyAgentTel = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentFax As String
    Public Property BuyAgentFax As String
        Get
            Return strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If strBuyAgentFax = Value Then Return
            strBuyAgentFax = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentEmail As String
    Public Property BuyAgentEmail As String
        Get
            Return strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If strBuyAgentEmail = Value Then Return
            strBuyAgentEmail = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentName As String
    Public Property BuyAgentName As String
        Get
            Return strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentName = Value Then Return
            strBuyAgentName = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Vendor name. MakeToInMain copies it into the receipt's VenderName.
    ''' </summary>
    Dim strPreVenderName As String
    Public Property PreVenderName As String
        Get
            Return strPreVenderName
        End Get
        Set(ByVal Value As String)
            If strPreVenderName = Value Then Return
            strPreVenderName = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strBuyAgentContactorName As String
    Public Property BuyAgentContactorName As String
        Get
            Return strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactorName = Value Then Return
            strBuyAgentContactorName = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim strVenderContactorName As String
    Public Property VenderContactorName As String
        Get
            Return strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If strVenderContactorName = Value Then Return
            strVenderContactorName = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Transport company name, copied onto the receipt unchanged.
    ''' </summary>
    Dim strTruckCompanyName As String
    Public Property TruckCompanyName As String
        Get
            Return strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyName = Value Then Return
            strTruckCompanyName = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Customer code. It is copied to the receipt and appears in the delete log next to
    ''' InPreMainCode.
    ''' </summary>
    Dim strCustomerCode As String
    Public Property CustomerCode As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode = Value Then Return
            strCustomerCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Transport code. It is copied to the receipt and appears in the delete log.
    ''' </summary>
    Dim strTransportCode As String
    Public Property TransportCode As String
        Get
            Return strTransportCode
        End Get
        Set(ByVal Value As String)
            If strTransportCode = Value Then Return
            strTransportCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets it to -1. Like the InPreMainID setter, this setter does not call
    ''' ChangeObjStatus, so changing it does not mark a loaded object as Modified.
    ''' </summary>
    Dim lOutOrderBillID As Integer
    Public Property OutOrderBillID As Integer
        Get
            Return lOutOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOutOrderBillID = Value
        End Set
    End Property

    ''' <summary>
    ''' Order number. When it is empty, SubSetFlowNo fills it from FL_GenerateFlowNo called with
    ''' 1006, and MakeToInMain copies it into InMainOrder.
    ''' </summary>
    Dim strInPreMainOrder As String
    Public Property InPreMainOrder As String
        Get
            Return strInPreMainOrder
        End Get
        Set(ByVal Value As String)
            If strInPreMainOrder = Value Then Return
            strInPreMainOrder = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Bar code. When it is empty, SubSetFlowNo fills it from FL_GenerateFlowNo called with 1012,
    ''' and MakeToInMain copies it into InBarCode.
    ''' </summary>
    Dim strInPreBarCode As String
    Public Property InPreBarCode As String
        Get
            Return strInPreBarCode
        End Get
        Set(ByVal Value As String)
            If strInPreBarCode = Value Then Return
            strInPreBarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Invoice code, copied to the receipt's InvoiceCode.
    ''' </summary>
    Dim strInvoiceCode As String
    Public Property InvoiceCode As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode = Value Then Return
            strInvoiceCode = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Inner type value, copied unchanged to the receipt's WMSInnerType.
    ''' </summary>
    Dim lWMSInnerType As Integer
    Public Property WMSInnerType As Integer
        Get
            Return lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If lWMSInnerType = Value Then Return
            lWMSInnerType = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fee weight, copied to the receipt's InMainFeeWT. CheckTotal does not recompute it.
    ''' </summary>
    Dim cInPreMainFeeWT As Decimal
    Public Property InPreMainFeeWT As Decimal
        Get
            Return cInPreMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainFeeWT = Value Then Return
            cInPreMainFeeWT = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fee group number, copied to the receipt's InFeeGrpNo.
    ''' </summary>
    Dim strInFeeGrpNo As String
    Public Property InFeeGrpNo As String
        Get
            Return strInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strInFeeGrpNo = Value Then Return
            strInFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' This id and the two that follow are cleared to -1 and stored as plain numbers. No method in
    ''' this class reads them for any decision.
    ''' </summary>
    Dim lInPreMainOut1ID As Integer
    Public Property InPreMainOut1ID As Integer
        Get
            Return lInPreMainOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut1ID = Value Then Return
            lInPreMainOut1ID = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim lInPreMainOut2ID As Integer
    Public Property InPreMainOut2ID As Integer
        Get
            Return lInPreMainOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut2ID = Value Then Return
            lInPreMainOut2ID = Value
            ChangeObjStatus()
        End Set
    End Property

    Dim lInPreMainOut3ID As Integer
    Public Property InPreMainOut3ID As Integer
        Get
            Return lInPreMainOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut3ID = Value Then Return
            lInPreMainOut3ID = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fee payment type, copied to the receipt's InFeePayType.
    ''' </summary>
    Dim lInFeePayType As Integer
    Public Property InFeePayType As Integer
        Get
            Return lInFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lInFeePayType = Value Then Return
            lInFeePayType = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Car type, copied to the receipt's InMainCarType.
    ''' </summary>
    Dim lInPreMainCarType As Integer
    Public Property InPreMainCarType As Integer
        Get
            Return lInPreMainCarType
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainCarType = Value Then Return
            lInPreMainCarType = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Cost group number, copied to the receipt's InCostGrpNo.
    ''' </summary>
    Dim strInCostGrpNo As String
    Public Property InCostGrpNo As String
        Get
            Return strInCostGrpNo
        End Get
        Set(ByVal Value As String)
            If strInCostGrpNo = Value Then Return
            strInCostGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Pallet count. It is stored and cleared to 0, and CheckTotal does not recompute it.
    ''' </summary>
    Dim cInPreMainPalletCount As Decimal
    Public Property InPreMainPalletCount As Decimal
        Get
            Return cInPreMainPalletCount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainPalletCount = Value Then Return
            cInPreMainPalletCount = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Purchase order code, copied to the receipt's InMainPOCode.
    ''' </summary>
    Dim strInPreMainPOCode As String
    Public Property InPreMainPOCode As String
        Get
            Return strInPreMainPOCode
        End Get
        Set(ByVal Value As String)
            If strInPreMainPOCode = Value Then Return
            strInPreMainPOCode = Value
            ChangeObjStatus()
        End Set
    End Property
#End Region
#Region "定义对象操作函数及属性"


    ''' <summary>
    ''' Reads one row into the fields and marks the object Original. With no argument it reloads the
    ''' current InPreMainID; if that is also negative, for example -1 on a new object, it returns
    ''' False at once and leaves the state untouched. Any failure, whether no connection, a missing
    ''' row or a runtime error, goes to L1, which runs ClearData and so resets the fields, the id
    ''' and the status to New before returning False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lInPreMainID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not set the key field, so the key is stored only here, once
                ' the row has been found.
                lInPreMainID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status is set only on success, so a failed read never leaves the object marked
        ' Original.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjOriginal
        Return LoadFromDB
L1:
        ' Clearing here also sets the id to -1, so after a failed reload the object no longer
        ' refers to the key it had before.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns the object into a new, unsaved plan based on a stored one. When the same key is
    ''' already loaded and unmodified, InPreMainID is set to -1 and the status switched to New, and
    ''' the database is not read again. Otherwise the plan is loaded and InPreMainID is set to -1,
    ''' so in both cases the copy no longer refers to the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInPreMainID
        If lKey < 0 Then Return False
        ' The shortcut applies only to an Original object with the same key. A Modified object
        ' with that key is read again from the database, which throws away its unsaved edits
        ' before the copy is made.
        If lKey = lInPreMainID And lObjStatus = SysConst.SysObjStatusConstants.SysObjOriginal Then
            lInPreMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjNew
            Return True
        End If
        ' If the load fails, LoadFromDB's handler has already cleared the object, so False leaves
        ' a blank New object.
        If LoadFromDB(lKey) Then
            lInPreMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a plan together with its item lines. It reloads the row so that the checks and the
    ''' log see stored values, refuses a plan that already has a receipt, removes each item through
    ''' WMSInPreItem.Delete, deletes the plan row, writes the delete log, and resets InPreMainID to
    ''' -1 in WMSOpOutSale rows that pointed at the plan.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lInPreMainID
        ' A negative key with no current id returns at once with a prompt message. Key 0 passes
        ' this check and is refused in the next branch.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' Id 0 is refused here, so only positive ids reach the database.
            If lKey <= 0 Then
                strErrorMsg = "lInPreMainID错误!"
                Return False
            End If
            ' The reload overwrites any unsaved edits in this object. SubCheckDelete and the log
            ' both depend on these freshly loaded values.
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lInPreMainID装载数据错误!"
                Return False
            End If
            ' SubCheckDelete reads the lInMainID that LoadFromDB has just set.
            If Not SubCheckDelete(lKey) Then Return False

            Dim strSQL As String
            Dim objInPreItem As WMSInPreItem = New WMSInPreItem
            objInPreItem.SetService(G_objService)
            ' Items are removed one at a time through the item class rather than with one SQL
            ' delete. The first failure returns False, and the plan row stays in place together
            ' with the items not yet reached.
            Dim rsTemp As Recordset = G_objService.DB_ExecSelectSQL("Select InPreItemID From WMSInPreItem Where InPreMainID=" & CStr(lKey), False)
            Do Until rsTemp.EOF
                If Not objInPreItem.Delete(rsTemp.Fields("InPreItemID").Value, "") Then
                    strErrorMsg = "删除OutPreItem错误!" & objInPreItem.ErrorMessage
                    Return False
                End If
                rsTemp.MoveNext()
            Loop
            ' The plan row is deleted only after every item has been removed.
            strSQL = "Delete From WMSInPreMain Where InPreMainID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The log is written after the row is gone but before ClearData, so it still
                ' records the loaded field values.
                Call SubMakeLogDelete()
                ' The result of this update is not checked, and Delete returns True whether or not
                ' any WMSOpOutSale row matched.
                strSQL = "Update WMSOpOutSale Set InPreMainID=-1 Where InPreMainID=" & CStr(lKey)
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                lObjStatus = SysConst.SysObjStatusConstants.SysObjNew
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
        ' After a successful delete the fields are reset and the id is set to -1, leaving the
        ' object New.
        Call ClearData()
        Return Delete
L1:
        ' Unlike LoadFromDB's handler, this one does not clear the fields, so after a failure they
        ' keep whatever was loaded last.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads columns by name from the row with this key straight into the private fields. Writing
    ''' the fields directly bypasses the property setters, so ChangeObjStatus is not called during a
    ''' load. Numbers pass through SB_MyVal, strings through SB_MyTrim and dates through DB_MyDate
    ''' on the service, and the key field and the status are left for LoadFromDB to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As Recordset : rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSInPreMain Where InPreMainID = " & CStr(lKey), False)
        ' When no row matches, the recordset is closed and False is returned without changing any
        ' field; LoadFromDB then clears them.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lInPreMainType = G_objService.SB_MyVal(rsTemp.Fields("InPreMainType").Value)
        strInPreMainFlowNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainFlowNo").Value)
        strInPreMainCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        cInPreMainQty = G_objService.SB_MyVal(rsTemp.Fields("InPreMainQty").Value)
        lInPreMainStatus = G_objService.SB_MyVal(rsTemp.Fields("InPreMainStatus").Value)
        strInPreMainNote = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        lPreCommitFlag = G_objService.SB_MyVal(rsTemp.Fields("PreCommitFlag").Value)
        dtPreCommitDate = G_objService.DB_MyDate(rsTemp.Fields("PreCommitDate").Value)
        strPreCommitPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("PreCommitPersonNo").Value)
        lPreConfirmFlag = G_objService.SB_MyVal(rsTemp.Fields("PreConfirmFlag").Value)
        dtPreConfirmDate = G_objService.DB_MyDate(rsTemp.Fields("PreConfirmDate").Value)
        strPreConfirmPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("PreConfirmPersonNo").Value)
        lHBillID = G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        cInPreMainWT = G_objService.SB_MyVal(rsTemp.Fields("InPreMainWT").Value)
        cInPreMainVol = G_objService.SB_MyVal(rsTemp.Fields("InPreMainVol").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
        strPreVenderNo = G_objService.SB_MyTrim(rsTemp.Fields("PreVenderNo").Value)
        strInPreCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreCustomerNo").Value)
        lInMainID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
        cInPreMainPkgQty = G_objService.SB_MyVal(rsTemp.Fields("InPreMainPkgQty").Value)
        dtInPreMainDate = G_objService.DB_MyDate(rsTemp.Fields("InPreMainDate").Value)
        dtOrderInDate = G_objService.DB_MyDate(rsTemp.Fields("OrderInDate").Value)
        strInPreContractCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreContractCode").Value)
        strVenderContactor = G_objService.SB_MyTrim(rsTemp.Fields("VenderContactor").Value)
        strVenderTel = G_objService.SB_MyTrim(rsTemp.Fields("VenderTel").Value)
        strVenderFax = G_objService.SB_MyTrim(rsTemp.Fields("VenderFax").Value)
        strVenderEmail = G_objService.SB_MyTrim(rsTemp.Fields("VenderEmail").Value)
        strCustomerContactor = G_objService.SB_MyTrim(rsTemp.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(rsTemp.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(rsTemp.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(rsTemp.Fields("CustomerEmail").Value)
        strInPreMainDriveName = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainDriveName").Value)
        strInPreMainDriveTel = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainDriveTel").Value)
        strInPreMainCarNum = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainCarNum").Value)
        strOutMainFlowNo = G_objService.SB_MyTrim(rsTemp.Fields("OutMainFlowNo").Value)
        strBuyAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentNo").Value)
        strBuyAgentContactor = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentContactor").Value)
        strBuyAgentTel = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentTel").Value)
        strBuyAgentFax = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentFax").Value)
        strBuyAgentEmail = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentEmail").Value)
        strBuyAgentName = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentName").Value)
        strPreVenderName = G_objService.SB_MyTrim(rsTemp.Fields("PreVenderName").Value)
        strBuyAgentContactorName = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentContactorName").Value)
        strVenderContactorName = G_objService.SB_MyTrim(rsTemp.Fields("VenderContactorName").Value)
        strTruckCompanyName = G_objService.SB_MyTrim(rsTemp.Fields("TruckCompanyName").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTemp.Fields("CustomerCode").Value)
        strTransportCode = G_objService.SB_MyTrim(rsTemp.Fields("TransportCode").Value)
        lOutOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OutOrderBillID").Value)
        strInPreMainOrder = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainOrder").Value)
        strInPreBarCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreBarCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rsTemp.Fields("InvoiceCode").Value)
        lWMSInnerType = G_objService.SB_MyVal(rsTemp.Fields("WMSInnerType").Value)
        cInPreMainFeeWT = G_objService.SB_MyVal(rsTemp.Fields("InPreMainFeeWT").Value)
        strInFeeGrpNo = G_objService.SB_MyTrim(rsTemp.Fields("InFeeGrpNo").Value)
        lInPreMainOut1ID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainOut1ID").Value)
        lInPreMainOut2ID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainOut2ID").Value)
        lInPreMainOut3ID = G_objService.SB_MyVal(rsTemp.Fields("InPreMainOut3ID").Value)
        lInFeePayType = G_objService.SB_MyVal(rsTemp.Fields("InFeePayType").Value)
        lInPreMainCarType = G_objService.SB_MyVal(rsTemp.Fields("InPreMainCarType").Value)
        strInCostGrpNo = G_objService.SB_MyTrim(rsTemp.Fields("InCostGrpNo").Value)
        cInPreMainPalletCount = G_objService.SB_MyVal(rsTemp.Fields("InPreMainPalletCount").Value)
        strInPreMainPOCode = G_objService.SB_MyTrim(rsTemp.Fields("InPreMainPOCode").Value)

        ' On the success path the recordset is closed before LoadDataFromDB returns its True
        ' result.
        rsTemp.Close()
        Return LoadDataFromDB
L0:
        ' The recordset is closed only when it exists and is still open, because an error can
        ' happen before the query returns.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE statement that writes every data column from the current fields, not only
    ''' the changed ones, and keys it on lInPreMainID; the function only returns the text and does
    ''' not run it. Strings go through SB_FormatSQLString and are quoted, dates are formatted as
    ''' yyyy-MM-dd HH:mm:ss, and numbers use CStr. For id 42 and type 3 the text starts with "Update
    ''' WMSInPreMain Set InPreMainType=3," and ends with " Where InPreMainID=42". A new column must
    ''' be added here, in GetInsertSQL and in LoadDataFromDB.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update WMSInPreMain Set "
        GetUpdateSQL &= "InPreMainType=" & CStr(lInPreMainType) & ","
        GetUpdateSQL &= "InPreMainFlowNo='" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        GetUpdateSQL &= "InPreMainCode='" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        GetUpdateSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL &= "InPreMainQty=" & CStr(cInPreMainQty) & ","
        GetUpdateSQL &= "InPreMainStatus=" & CStr(lInPreMainStatus) & ","
        GetUpdateSQL &= "InPreMainNote='" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        GetUpdateSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetUpdateSQL &= "PreCommitFlag=" & CStr(lPreCommitFlag) & ","
        GetUpdateSQL &= "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        GetUpdateSQL &= "PreConfirmFlag=" & CStr(lPreConfirmFlag) & ","
        GetUpdateSQL &= "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        GetUpdateSQL &= "HBillID=" & CStr(lHBillID) & ","
        GetUpdateSQL &= "OrderBillID=" & CStr(lOrderBillID) & ","
        GetUpdateSQL &= "InPreMainWT=" & CStr(cInPreMainWT) & ","
        GetUpdateSQL &= "InPreMainVol=" & CStr(cInPreMainVol) & ","
        GetUpdateSQL &= "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        GetUpdateSQL &= "PreVenderNo='" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        GetUpdateSQL &= "InPreCustomerNo='" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        GetUpdateSQL &= "InMainID=" & CStr(lInMainID) & ","
        GetUpdateSQL &= "InPreMainPkgQty=" & CStr(cInPreMainPkgQty) & ","
        GetUpdateSQL &= "InPreMainDate='" & Format(dtInPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "OrderInDate='" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "InPreContractCode='" & G_objService.SB_FormatSQLString(strInPreContractCode) & "',"
        GetUpdateSQL &= "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        GetUpdateSQL &= "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        GetUpdateSQL &= "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        GetUpdateSQL &= "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        GetUpdateSQL &= "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        GetUpdateSQL &= "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        GetUpdateSQL &= "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        GetUpdateSQL &= "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        GetUpdateSQL &= "InPreMainDriveName='" & G_objService.SB_FormatSQLString(strInPreMainDriveName) & "',"
        GetUpdateSQL &= "InPreMainDriveTel='" & G_objService.SB_FormatSQLString(strInPreMainDriveTel) & "',"
        GetUpdateSQL &= "InPreMainCarNum='" & G_objService.SB_FormatSQLString(strInPreMainCarNum) & "',"
        GetUpdateSQL &= "OutMainFlowNo='" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        GetUpdateSQL &= "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        GetUpdateSQL &= "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        GetUpdateSQL &= "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        GetUpdateSQL &= "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        GetUpdateSQL &= "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        GetUpdateSQL &= "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        GetUpdateSQL &= "PreVenderName='" & G_objService.SB_FormatSQLString(strPreVenderName) & "',"
        GetUpdateSQL &= "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        GetUpdateSQL &= "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        GetUpdateSQL &= "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        GetUpdateSQL &= "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        GetUpdateSQL &= "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        GetUpdateSQL &= "OutOrderBillID=" & CStr(lOutOrderBillID) & ","
        GetUpdateSQL &= "InPreMainOrder='" & G_objService.SB_FormatSQLString(strInPreMainOrder) & "',"
        GetUpdateSQL &= "InPreBarCode='" & G_objService.SB_FormatSQLString(strInPreBarCode) & "',"
        GetUpdateSQL &= "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        GetUpdateSQL &= "WMSInnerType=" & CStr(lWMSInnerType) & ","
        GetUpdateSQL &= "InPreMainFeeWT=" & CStr(cInPreMainFeeWT) & ","
        GetUpdateSQL &= "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        GetUpdateSQL &= "InPreMainOut1ID=" & CStr(lInPreMainOut1ID) & ","
        GetUpdateSQL &= "InPreMainOut2ID=" & CStr(lInPreMainOut2ID) & ","
        GetUpdateSQL &= "InPreMainOut3ID=" & CStr(lInPreMainOut3ID) & ","
        GetUpdateSQL &= "InFeePayType=" & CStr(lInFeePayType) & ","
        GetUpdateSQL &= "InPreMainCarType=" & CStr(lInPreMainCarType) & ","
        GetUpdateSQL &= "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        GetUpdateSQL &= "InPreMainPalletCount=" & CStr(cInPreMainPalletCount) & ","
        ' The last column has no trailing comma because the Where clause follows straight after
        ' it.
        GetUpdateSQL &= "InPreMainPOCode='" & G_objService.SB_FormatSQLString(strInPreMainPOCode) & "'"
        ' The key comes from the field, so while it is still -1 the clause reads Where
        ' InPreMainID=-1.
        GetUpdateSQL &= " Where InPreMainID=" & CStr(lInPreMainID)
    End Function

    ''' <summary>
    ''' Builds an INSERT with the same columns in the same order as GetUpdateSQL but without
    ''' InPreMainID, so the key is not supplied here. On a freshly cleared object the values begin
    ''' 0,'','','1900-01-01 00:00:00','', and every id-like column is written as -1. The function
    ''' only returns the text and does not run it.
    ''' </summary>
    Public Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into WMSInPreMain ("
        GetInsertSQL &= "InPreMainType,"
        GetInsertSQL &= "InPreMainFlowNo,"
        GetInsertSQL &= "InPreMainCode,"
        GetInsertSQL &= "MakingDate,"
        GetInsertSQL &= "MakingPersonNo,"
        GetInsertSQL &= "InPreMainQty,"
        GetInsertSQL &= "InPreMainStatus,"
        GetInsertSQL &= "InPreMainNote,"
        GetInsertSQL &= "DepartmentNo,"
        GetInsertSQL &= "PreCommitFlag,"
        GetInsertSQL &= "PreCommitDate,"
        GetInsertSQL &= "PreCommitPersonNo,"
        GetInsertSQL &= "PreConfirmFlag,"
        GetInsertSQL &= "PreConfirmDate,"
        GetInsertSQL &= "PreConfirmPersonNo,"
        GetInsertSQL &= "HBillID,"
        GetInsertSQL &= "OrderBillID,"
        GetInsertSQL &= "InPreMainWT,"
        GetInsertSQL &= "InPreMainVol,"
        GetInsertSQL &= "WareHouseNo,"
        GetInsertSQL &= "PreVenderNo,"
        GetInsertSQL &= "InPreCustomerNo,"
        GetInsertSQL &= "InMainID,"
        GetInsertSQL &= "InPreMainPkgQty,"
        GetInsertSQL &= "InPreMainDate,"
        GetInsertSQL &= "OrderInDate,"
        GetInsertSQL &= "InPreContractCode,"
        GetInsertSQL &= "VenderContactor,"
        GetInsertSQL &= "VenderTel,"
        GetInsertSQL &= "VenderFax,"
        GetInsertSQL &= "VenderEmail,"
        GetInsertSQL &= "CustomerContactor,"
        GetInsertSQL &= "CustomerTel,"
        GetInsertSQL &= "CustomerFax,"
        GetInsertSQL &= "CustomerEmail,"
        GetInsertSQL &= "InPreMainDriveName,"
        GetInsertSQL &= "InPreMainDriveTel,"
        GetInsertSQL &= "InPreMainCarNum,"
        GetInsertSQL &= "OutMainFlowNo,"
        GetInsertSQL &= "BuyAgentNo,"
        GetInsertSQL &= "BuyAgentContactor,"
        GetInsertSQL &= "BuyAgentTel,"
        GetInsertSQL &= "BuyAgentFax,"
        GetInsertSQL &= "BuyAgentEmail,"
        GetInsertSQL &= "BuyAgentName,"
        GetInsertSQL &= "PreVenderName,"
        GetInsertSQL &= "BuyAgentContactorName,"
        GetInsertSQL &= "VenderContactorName,"
        GetInsertSQL &= "TruckCompanyName,"
        GetInsertSQL &= "CustomerCode,"
        GetInsertSQL &= "TransportCode,"
        GetInsertSQL &= "OutOrderBillID,"
        GetInsertSQL &= "InPreMainOrder,"
        GetInsertSQL &= "InPreBarCode,"
        GetInsertSQL &= "InvoiceCode,"
        GetInsertSQL &= "WMSInnerType,"
        GetInsertSQL &= "InPreMainFeeWT,"
        GetInsertSQL &= "InFeeGrpNo,"
        GetInsertSQL &= "InPreMainOut1ID,"
        GetInsertSQL &= "InPreMainOut2ID,"
        GetInsertSQL &= "InPreMainOut3ID,"
        GetInsertSQL &= "InFeePayType,"
        GetInsertSQL &= "InPreMainCarType,"
        GetInsertSQL &= "InCostGrpNo,"
        GetInsertSQL &= "InPreMainPalletCount,"
        GetInsertSQL &= "InPreMainPOCode"
        ' From here on each value must sit at the same position as its column in the list above; a
        ' shift would put data into the wrong column without any error.
        GetInsertSQL &= ") Values("
        GetInsertSQL &= CStr(lInPreMainType) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        GetInsertSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL &= CStr(cInPreMainQty) & ","
        GetInsertSQL &= CStr(lInPreMainStatus) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetInsertSQL &= CStr(lPreCommitFlag) & ","
        GetInsertSQL &= "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        GetInsertSQL &= CStr(lPreConfirmFlag) & ","
        GetInsertSQL &= "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        GetInsertSQL &= CStr(lHBillID) & ","
        GetInsertSQL &= CStr(lOrderBillID) & ","
        GetInsertSQL &= CStr(cInPreMainWT) & ","
        GetInsertSQL &= CStr(cInPreMainVol) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        GetInsertSQL &= CStr(lInMainID) & ","
        GetInsertSQL &= CStr(cInPreMainPkgQty) & ","
        GetInsertSQL &= "'" & Format(dtInPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreContractCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainDriveName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainDriveTel) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainCarNum) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPreVenderName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        GetInsertSQL &= CStr(lOutOrderBillID) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainOrder) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreBarCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        GetInsertSQL &= CStr(lWMSInnerType) & ","
        GetInsertSQL &= CStr(cInPreMainFeeWT) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        GetInsertSQL &= CStr(lInPreMainOut1ID) & ","
        GetInsertSQL &= CStr(lInPreMainOut2ID) & ","
        GetInsertSQL &= CStr(lInPreMainOut3ID) & ","
        GetInsertSQL &= CStr(lInFeePayType) & ","
        GetInsertSQL &= CStr(lInPreMainCarType) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        GetInsertSQL &= CStr(cInPreMainPalletCount) & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInPreMainPOCode) & "'"
        GetInsertSQL &= ")"
    End Function

    ''' <summary>
    ''' Resets the data fields and the status to New. Strings become empty, numbers 0, dates
    ''' 1900-01-01, and the id-like fields (InPreMainID, HBillID, OrderBillID, InMainID,
    ''' OutOrderBillID and the three Out ids) -1. Because InMainID is -1 after this, MakeToInMain
    ''' and SubCheckDelete treat the plan as not yet converted. Strings are set to "" rather than
    ''' left as Nothing, so .Length can be read on them later.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjNew
        lInPreMainID = -1
        lInPreMainType = 0
        strInPreMainFlowNo = ""
        strInPreMainCode = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        cInPreMainQty = 0
        lInPreMainStatus = 0
        strInPreMainNote = ""
        strDepartmentNo = ""
        lPreCommitFlag = 0
        dtPreCommitDate = CDate("1900-01-01")
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = CDate("1900-01-01")
        strPreConfirmPersonNo = ""
        lHBillID = -1
        lOrderBillID = -1
        cInPreMainWT = 0
        cInPreMainVol = 0
        strWareHouseNo = ""
        strPreVenderNo = ""
        strInPreCustomerNo = ""
        lInMainID = -1
        cInPreMainPkgQty = 0
        dtInPreMainDate = CDate("1900-01-01")
        dtOrderInDate = CDate("1900-01-01")
        strInPreContractCode = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strInPreMainDriveName = ""
        strInPreMainDriveTel = ""
        strInPreMainCarNum = ""
        strOutMainFlowNo = ""
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strBuyAgentName = ""
        strPreVenderName = ""
        strBuyAgentContactorName = ""
        strVenderContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        lOutOrderBillID = -1
        strInPreMainOrder = ""
        strInPreBarCode = ""
        strInvoiceCode = ""
        lWMSInnerType = 0
        cInPreMainFeeWT = 0
        strInFeeGrpNo = ""
        lInPreMainOut1ID = -1
        lInPreMainOut2ID = -1
        lInPreMainOut3ID = -1
        lInFeePayType = 0
        lInPreMainCarType = 0
        strInCostGrpNo = ""
        cInPreMainPalletCount = 0
        strInPreMainPOCode = ""

    End Sub

    ''' <summary>
    ''' Called only by the constructor; it gives a new object the same blank state as ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub


    ''' <summary>
    ''' Only an Original object moves, and it moves to Modified. A New object stays New, so setting
    ''' fields on an unsaved object does not make it look loaded, and Modified and Destroyed stay as
    ''' they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjNew

            Case SysConst.SysObjStatusConstants.SysObjModified

            Case SysConst.SysObjStatusConstants.SysObjOriginal
                lObjStatus = SysConst.SysObjStatusConstants.SysObjModified
            Case SysConst.SysObjStatusConstants.SysObjDestroyed

        End Select
    End Sub


    ''' <summary>
    ''' Fills the flow number, bar code and order number from FL_GenerateFlowNo, called with 1002,
    ''' 1012 and 1006, but only for the fields that are still empty, so a value that was entered or
    ''' loaded is kept. .Length is read directly, so each field must hold a string and not Nothing.
    ''' </summary>
    Private Sub SubSetFlowNo()
        If strInPreMainFlowNo.Length = 0 Then strInPreMainFlowNo = G_objService.FL_GenerateFlowNo(1002, "")
        If strInPreBarCode.Length = 0 Then strInPreBarCode = G_objService.FL_GenerateFlowNo(1012, "")
        If strInPreMainOrder.Length = 0 Then strInPreMainOrder = G_objService.FL_GenerateFlowNo(1006, "")
    End Sub
#End Region
#Region "定制操作函数"

    ''' <summary>
    ''' Marks a stored plan as committed without creating a receipt. It reloads the row, requires a
    ''' warehouse and an inbound customer, refuses a plan that is already confirmed or has no item
    ''' lines, then writes PreCommitFlag=1, the database time and the current user, and logs the
    ''' change. Only the database row changes; the in-memory PreCommit fields keep the values just
    ''' loaded. If the update reports failure, the function ends with the Boolean default False and
    ''' leaves strErrorMsg as it was.
    ''' </summary>
    Public Function MakeInPreCommit(ByVal lKeyID As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim strLogs As String
        ' The reload discards any unsaved edits and gives the checks below the stored values.
        If Not LoadFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            MakeInPreCommit = False
            Exit Function
        End If
        ' The commit stops if either the warehouse or the inbound customer is an empty string.
        If strWareHouseNo.Length = 0 Or strInPreCustomerNo.Length = 0 Then
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            MakeInPreCommit = False
            Exit Function
        End If
        If lPreConfirmFlag = 1 Then    '已确认
            strErrorMsg = "该订单已确认收货，不可重复进行操作！"
            MakeInPreCommit = False
            Exit Function
        End If

        strSQL = "SELECT InPreItemID FROM WMSInPreItem WHERE InPreMainID=" & CStr(lKeyID)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' The loop body exits on its first pass, so it works as a single empty-result check. With
        ' no item rows the function returns False, and with at least one row the body is skipped.
        While rsTemp.EOF
            strErrorMsg = "该入库计划信息下没有货物，不可确认收货！"
            MakeInPreCommit = False
            Exit Function
        End While

        strSQL = "Update WMSInPreMain Set PreCommitFlag=1,PreCommitDate=GETDATE(),PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where InPreMainID=" & CStr(lKeyID)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            strLogs = "入库计划确认收货 N->Y"
            ' The log entry carries the order bill and the plan id, with the other id slots at -1
            ' and the text slots empty.
            G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, strLogs, lOrderBillID, lKeyID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            MakeInPreCommit = True
        Else
        End If
    End Function

    ''' <summary>
    ''' Creates an actual inbound receipt (WMSInMain) from this plan, converts every plan item into
    ''' an inbound item, and links the plan to the new receipt. It requires a warehouse and an
    ''' inbound customer, and it refuses a plan whose InMainID is already above 0.
    ''' </summary>
    Public Function MakeToInMain(ByVal lPreInMain As Integer, Optional ByVal lType As Integer = 0) As Boolean
        Dim objAWInMain As AWWMSMain.WMSInMain
        Dim objAWInItem As WMSInItem
        Dim objAWInPreItem As AWWMSMain.WMSInPreItem
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset
        ' The reload makes the InMainID check and every copied value come from the stored row, not
        ' from unsaved edits.
        If Not LoadFromDB(lPreInMain) Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        If strWareHouseNo.Length = 0 Or strInPreCustomerNo.Length = 0 Then
            strErrorMsg = "入库计划信息不完整，请检查！"
            Return False
        End If
        ' ClearData sets InMainID to -1, so a plan that was never converted passes. Any value
        ' above 0 counts as already generated, as in SubCheckDelete.
        If lInMainID > 0 Then
            strErrorMsg = "入库计划已生成实际入库，不可重复生成！"
            Return False
        End If

        ' All three helper objects get the same service object as this plan, so their database
        ' work goes through it.
        objAWInMain = New WMSInMain
        objAWInItem = New WMSInItem
        objAWInPreItem = New WMSInPreItem
        objAWInMain.SetService(G_objService)
        objAWInItem.SetService(G_objService)
        objAWInPreItem.SetService(G_objService)

        ' The plan's expected arrival date becomes the receipt date.
        objAWInMain.InMainDate = dtOrderInDate
        objAWInMain.InMainNote = strInPreMainNote
        objAWInMain.MakingDate = Now
        ' Both the maker and the receiver of the receipt are the current user from
        ' LG_GetParaStr(101), and the receipt's making date is the client time Now.
        objAWInMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objAWInMain.InPersonNo = G_objService.LG_GetParaStr(101)
        objAWInMain.DepartmentNo = strDepartmentNo
        objAWInMain.HBillID = lHBillID
        objAWInMain.OrderBillID = lOrderBillID
        objAWInMain.WareHouseNo = strWareHouseNo
        objAWInMain.VenderNo = strPreVenderNo

        ' With lType 1 the vendor becomes the receipt's inbound customer; any other value,
        ' including the default 0, keeps the plan's customer. For example, vendor V1 and customer
        ' C1 give InCustomerNo V1 when lType is 1 and C1 when lType is 0 or 2.
        If lType = 1 Then
            objAWInMain.InCustomerNo = strPreVenderNo
        Else
            objAWInMain.InCustomerNo = Me.strInPreCustomerNo
        End If

        objAWInMain.WMSInnerType = lWMSInnerType

        objAWInMain.InMainType = lInPreMainType
        objAWInMain.InMainCode = strInPreMainCode
        objAWInMain.InMainNote = strInPreMainNote
        objAWInMain.VenderNo = strPreVenderNo
        objAWInMain.VenderName = strPreVenderName
        objAWInMain.InContractCode = strInPreContractCode

        objAWInMain.VenderTel = strVenderTel
        objAWInMain.VenderFax = strVenderFax
        objAWInMain.VenderEmail = strVenderEmail
        objAWInMain.VenderContactor = strVenderContactor

        objAWInMain.CustomerContactor = strCustomerContactor
        objAWInMain.CustomerTel = strCustomerTel
        objAWInMain.CustomerFax = strCustomerFax
        objAWInMain.CustomerEmail = strCustomerEmail

        objAWInMain.BuyAgentNo = strBuyAgentNo
        objAWInMain.BuyAgentContactor = strBuyAgentContactor
        objAWInMain.BuyAgentTel = strBuyAgentTel
        objAWInMain.BuyAgentFax = strBuyAgentFax
        objAWInMain.BuyAgentEmail = strBuyAgentEmail
        objAWInMain.BuyAgentName = strBuyAgentName
        objAWInMain.VenderName = strPreVenderName
        objAWInMain.BuyAgentContactorName = strBuyAgentContactorName
        objAWInMain.VenderContactorName = strVenderContactorName
        objAWInMain.TruckCompanyName = strTruckCompanyName

        objAWInMain.CustomerCode = strCustomerCode
        objAWInMain.TransportCode = strTransportCode

        objAWInMain.InMainOrder = strInPreMainOrder
        objAWInMain.InBarCode = strInPreBarCode
        objAWInMain.InvoiceCode = strInvoiceCode
        objAWInMain.InMainFeeWT = cInPreMainFeeWT
        objAWInMain.InFeeGrpNo = strInFeeGrpNo
        objAWInMain.InCostGrpNo = strInCostGrpNo
        objAWInMain.InFeePayType = lInFeePayType

        objAWInMain.InMainCarNum = strInPreMainCarNum
        objAWInMain.InMainCarType = lInPreMainCarType
        objAWInMain.InMainDriverName = strInPreMainDriveName
        objAWInMain.InMainDriverTel = strInPreMainDriveTel

        objAWInMain.OrderInDate = dtOrderInDate

        objAWInMain.InMainPOCode = strInPreMainPOCode
        strSQL = ""
        ' Items are converted only after the receipt has been saved, because each item needs the
        ' receipt's InMainID. If the save fails, nothing else is written and the plan stays
        ' unlinked.
        If objAWInMain.SaveToDB(-1) Then
            rsTemp = G_objService.DB_ExecSelectSQL("Select InPreItemID from WMSInPreItem Where InPreMainID=" & lPreInMain.ToString(), False)
            Do Until rsTemp.EOF
                ' Each plan item is converted with the receipt's id, order bill and house bill.
                ' The Boolean result of MakeToInItem is not checked, so a failed item stops
                ' neither the loop nor the link written below.
                objAWInPreItem.MakeToInItem(rsTemp.Fields("InPreItemID").Value, objAWInMain.InMainID, objAWInMain.OrderBillID, objAWInMain.HBillID)
                rsTemp.MoveNext()
            Loop
            ' The commit mark and the link to the receipt are written in one update after the
            ' items: PreCommitFlag=1, the database time, the current user and the new InMainID.
            ' The result of this update is not checked.
            strSQL = "Update WMSInPreMain Set PreCommitFlag=1,PreCommitDate=GetDate(),PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & _
                        "',InMainID= " & objAWInMain.InMainID & " Where InPreMainID=" & CStr(lPreInMain) & vbCrLf
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Keeps the in-memory InMainID in step with the new link without a reload.
            Me.lInMainID = objAWInMain.InMainID
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds pipe-separated log text from the fields of the plan being deleted (ids, codes, making
    ''' date and person, warehouse and customer, quantities and department) and writes it as a
    ''' maintenance entry against the order bill and the plan id. For ids 42, 7 and -1 the text
    ''' contains "IDs:42,7,-1|". It depends on Delete calling it before ClearData.
    ''' </summary>
    Private Sub SubMakeLogDelete()
        Dim strProcess As String
        Dim strLogs As String
        strProcess = "删除入库计划(Delete WMSInPreMain) -- IDs:" & Trim(lInPreMainID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLogs = strProcess & " InPreMainCode=" & Trim(strInPreMainCode) & "," & Trim(strTransportCode) & "," & Trim(strCustomerCode) & "|"
        strLogs = strLogs & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLogs = strLogs & " Object=" & Trim(strWareHouseNo) & "," & Trim(strInPreCustomerNo) & "|"
        strLogs = strLogs & " PCS=" & cInPreMainQty & "," & Trim(cInPreMainPkgQty) & "|"
        strLogs = strLogs & " DepNo=" & Trim(strDepartmentNo) & "|"
        G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, "删除入库计划 " & strLogs, lOrderBillID, lInPreMainID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    ''' <summary>
    ''' Prepares the header of a new, unsaved plan. The object must be New and the outbound plan
    ''' with the given id must load. It then sets the type, the making date to Now, the maker from
    ''' LG_GetParaStr(101), the department from LG_GetParaStr(100), the warehouse and the inbound
    ''' customer, and returns True. Nothing is written to the database here.
    ''' </summary>
    Public Function MakeFromOutPreMain(ByVal lOutPreMain As Integer, ByVal InPreMainType As Integer, ByVal strCustomerNo As String, Optional ByVal strWHNo As String = "") As Boolean
        Dim objOutPreMain As New WMSOutPreMain
        Dim objOutPreItem As New WMSOutPreItem
        objOutPreMain.SetService(G_objService)
        objOutPreItem.SetService(G_objService)
        ' The check runs before any load, so an object that is loaded or modified is refused
        ' without any change to its fields.
        If Me.lObjStatus <> SysConst.SysObjStatusConstants.SysObjNew Then
            strErrorMsg = "部件当前状态必须为新增状态"
            MakeFromOutPreMain = False
            Exit Function
        End If
        If Not objOutPreMain.LoadFromDB(lOutPreMain) Then
            ' On failure, the outbound plan's own error text is passed through.
            strErrorMsg = objOutPreMain.ErrorMessage
            Return False
        End If
        lInPreMainType = InPreMainType
        dtMakingDate = Now

        strMakingPersonNo = G_objService.LG_GetParaStr(101)
        strDepartmentNo = G_objService.LG_GetParaStr(100)

        ' An explicit warehouse argument takes priority. The default empty argument falls back to
        ' LG_GetParaStr(110).
        If strWHNo.Length > 0 Then
            strWareHouseNo = strWHNo
        Else
            strWareHouseNo = G_objService.LG_GetParaStr(110)
        End If
        strInPreCustomerNo = strCustomerNo
        Return True

    End Function

    ''' <summary>
    ''' Recomputes the stored quantity, volume, weight and package totals of a plan as sums over its
    ''' WMSInPreItem rows, and ISNULL turns a plan with no items into zeros. For example, two items
    ''' with quantities 5 and 3 set InPreMainQty to 8. A separate instance is loaded only to confirm
    ''' that the row exists; this object's fields are not refreshed, so a reload is needed to see
    ''' the new totals.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim objAWIn As New WMSInPreMain
        objAWIn.SetService(G_objService)
        If objAWIn.LoadFromDB(lKeyID) Then
            Dim strSQL As String
            strSQL = ""
            ' Each correlated subquery ties its sum to the outer row being updated, and the final
            ' Where clause limits the update to the requested plan.
            strSQL = "Update WMSInPreMain Set InPreMainQty=(Select ISNULL(SUM(InPreItemQty), 0) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSQL = strSQL & "InPreMainVol=(Select ISNULL(SUM(InPreItemTolVol), 0) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSQL = strSQL & "InPreMainWT=(Select ISNULL(SUM(InPreItemTolWT), 0) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSQL = strSQL & "InPreMainPkgQty=(Select ISNULL(SUM(InPrePackageQty), 0) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID)"
            strSQL = strSQL & " Where WMSInPreMain.InPreMainID=" & CStr(lKeyID)
            ' The result of the update is not checked, and the Sub reports nothing back to the
            ' caller.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            If objAWIn.OrderBillID > 0 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges item lines of one plan that share cargo, style, code, match and match-type values
    ''' into a single line. It is refused once the plan has an actual inbound receipt (InMainID
    ''' above 0) or when the plan row does not exist. It returns True only if at least one merge
    ''' batch succeeded.
    ''' </summary>
    Public Function MakeCombineItem(ByVal lKeyID As Integer) As Boolean
        Dim bHaveCombined As Boolean = False
        Dim objAWInPreItem As WMSInPreItem  'the key data object
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim strLogs As String
        ' The InMainID check reads the table directly instead of loading the object, so this
        ' object's fields and status stay untouched.
        strSQL = "Select InMainID,OrderBillID From WMSInPreMain where WMSInPreMain.InPreMainID=" & CStr(lKeyID)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTemp.EOF Then
            If G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value) > 0 Then
                strErrorMsg = "此入库计划已实际入库，不可合并货物信息!"
                Return False
            End If
        Else
            strErrorMsg = "此入库计划不存在!"
            Return False
        End If
        ' The new item's default values act as the first reference. The first row that differs
        ' from them becomes the reference in the Else branch.
        objAWInPreItem = New WMSInPreItem
        'Try to get combine possibility
        strSQL = "Select * from WMSInPreItem Where InPreMainID=" & CStr(lKeyID) & _
        " Order By InPreItemCargoNo,InPreItemStyleNo,InPreItemCodeNo,InPreItemMatch1No,InPreItemMatch2No,InPreItemMatch3No,InPreItemMatch4No,InPreItemMatch5No,InPreItemMatch6No,InPreItemMatch7No,InPreItemMatch1Type,InPreItemMatch2Type"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Rows are sorted by the same twelve keys that are compared, so equal rows come next to
        ' each other and one pass can check each row against the last kept row. For rows A (qty
        ' 5), A (qty 3), B (qty 2), the first A becomes the reference, the second A is added to it
        ' to give qty 8 and is then deleted, and B becomes the new reference.
        Do Until rsTemp.EOF
            If G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCargoNo").Value) = objAWInPreItem.InPreItemCargoNo And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemStyleNo").Value) = objAWInPreItem.InPreItemStyleNo And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCodeNo").Value) = objAWInPreItem.InPreItemCodeNo And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch1No").Value) = objAWInPreItem.InPreItemMatch1No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch2No").Value) = objAWInPreItem.InPreItemMatch2No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch3No").Value) = objAWInPreItem.InPreItemMatch3No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch4No").Value) = objAWInPreItem.InPreItemMatch4No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch5No").Value) = objAWInPreItem.InPreItemMatch5No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch6No").Value) = objAWInPreItem.InPreItemMatch6No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch7No").Value) = objAWInPreItem.InPreItemMatch7No And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch1Type").Value) = objAWInPreItem.InPreItemMatch1Type And _
            G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch2Type").Value) = objAWInPreItem.InPreItemMatch2Type Then
                ' The duplicate row's quantity, packages, total weight, total volume, net weight
                ' and amount are added to the reference row by SQL column arithmetic. The
                ' duplicate is deleted in the same two-statement batch, with the statements
                ' separated by line breaks.
                strSQL = "Update WMSInPreItem Set InPreItemQty=InPreItemQty+" & G_objService.SB_MyVal(rsTemp.Fields("InPreItemQty").Value) & _
                ",InPrePackageQty=InPrePackageQty+" & G_objService.SB_MyVal(rsTemp.Fields("InPrePackageQty").Value) & _
                ",InPreItemTolWt=InPreItemTolWt+" & G_objService.SB_MyVal(rsTemp.Fields("InPreItemTolWt").Value) & _
                ",InPreItemTolVol=InPreItemTolVol+" & G_objService.SB_MyVal(rsTemp.Fields("InPreItemTolVol").Value) & _
                ",InPreItemNetWt=InPreItemNetWt+" & G_objService.SB_MyVal(rsTemp.Fields("InPreItemNetWt").Value) & _
                ",InPreItemAmount=InPreItemAmount+" & G_objService.SB_MyVal(rsTemp.Fields("InPreItemAmount").Value) & _
                " Where InPreItemID=" & CStr(objAWInPreItem.InPreItemID) & vbCrLf
                strSQL = strSQL & "Delete From WMSInPreItem Where InPreItemID=" & G_objService.SB_MyTrim(rsTemp.Fields("InPreItemID").Value) & vbCrLf
                ' Only a batch that succeeds sets bHaveCombined and writes a log. After a failure
                ' the loop moves on and the reference row stays the same.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    bHaveCombined = True
                    strLogs = "入库计划货物信息(InPreItem)合并！品名：" & objAWInPreItem.InPreItemCargoNo & " 型号：" & objAWInPreItem.InPreItemStyleNo & " 批号：" & objAWInPreItem.InPreItemCodeNo & " 数量：" & G_objService.SB_MyTrim(rsTemp.Fields("InPreItemQty").Value) & " "
                    ' The order bill id for the log comes from the duplicate item row's
                    ' OrderBillID column, not from the plan.
                    G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, strLogs, G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value), lKeyID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                End If
            Else
                ' A row with different keys becomes the new reference. Only its id and the twelve
                ' compared keys are kept, because the merge adds quantities in SQL and needs no
                ' totals in memory.
                objAWInPreItem.InPreItemID = G_objService.SB_MyVal(rsTemp.Fields("InPreItemID").Value)
                objAWInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCargoNo").Value)
                objAWInPreItem.InPreItemStyleNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemStyleNo").Value)
                objAWInPreItem.InPreItemCodeNo = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemCodeNo").Value)
                objAWInPreItem.InPreItemMatch1No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch1No").Value)
                objAWInPreItem.InPreItemMatch2No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch2No").Value)
                objAWInPreItem.InPreItemMatch3No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch3No").Value)
                objAWInPreItem.InPreItemMatch4No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch4No").Value)
                objAWInPreItem.InPreItemMatch5No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch5No").Value)
                objAWInPreItem.InPreItemMatch6No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch6No").Value)
                objAWInPreItem.InPreItemMatch7No = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch7No").Value)
                objAWInPreItem.InPreItemMatch1Type = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch1Type").Value)
                objAWInPreItem.InPreItemMatch2Type = G_objService.SB_MyTrim(rsTemp.Fields("InPreItemMatch2Type").Value)
            End If

            rsTemp.MoveNext()
        Loop

        ' When nothing was merged, the function returns False with this message, even though no
        ' error occurred.
        If Not bHaveCombined Then
            strErrorMsg = "没有可合并的货物信息!"
        End If
        Return bHaveCombined
    End Function

    ''' <summary>
    ''' Allows deletion only while the loaded plan has no receipt, meaning InMainID is not above 0.
    ''' It reads the field rather than the lKey argument, so LoadFromDB(lKey) must run first, as it
    ''' does in Delete.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        If Me.lInMainID > 0 Then
            strErrorMsg = "此入库计划已经生成实际入库,不能删除!"
            Return False
        End If
        Return True
    End Function

#End Region

End Class
