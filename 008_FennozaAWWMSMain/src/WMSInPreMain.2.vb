' Represents one inbound plan header row of the WMSInPreMain table in memory and moves it to and
' from the database through the service object that SetService stores in G_objService. LoadFromDB
' fills the private fields through LoadDataFromDB and marks the object Browsing. From then on, the
' property setters call ChangeObjStatus, so the first real change turns the status into Modified.
' GetInsertSQL and GetUpdateSQL turn the same fields back into SQL text, and ClearData resets them
' all to empty values. The remaining public methods work by plan key against the database: Delete
' removes the plan with its item lines, MakeInPreCommit marks it committed, MakeToInMain also
' builds a WMSInMain receipt with converted items, CheckTotal recomputes header totals and
' MakeCombineItem merges duplicate item lines, with failures leaving text in strErrorMsg.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysBaseCargo

''' <summary>
''' Each instance holds one plan header, and its fields mirror the table's columns one for one. The
''' methods below read and write them through G_objService.
''' </summary>
Public Class WMSInPreMain
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' In-memory edit state, never stored in the table. It starts at 0, and within this class only
    ''' LoadFromDB sets Browsing, which is what lets the setters report changes.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = 0
    ''' <summary>
    ''' Holds the failure text for callers. ClearData does not reset it. Some paths replace it,
    ''' while the On Error handlers append ErrorToString() to whatever it already holds, so text
    ''' from an earlier failure can remain at the front.
    ''' </summary>
    Dim strErrorMsg As String = ""
    ''' <summary>
    ''' Row key, where -1 means the object refers to no row. LoadFromDB sets it only after the row
    ''' loads, and CopyFromDB and ClearData put it back to -1.
    ''' </summary>
    Dim lInPreMainID As Integer
    Dim lInPreMainType As Integer
    ''' <summary>
    ''' Together with strInPreBarCode and strInPreMainOrder, this is one of the three numbers that
    ''' SubSetFlowNo fills when they are empty.
    ''' </summary>
    Dim strInPreMainFlowNo As String
    Dim strInPreMainCode As String
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' The four totals cInPreMainQty, cInPreMainWT, cInPreMainVol and cInPreMainPkgQty are
    ''' recomputed in the table by CheckTotal from the item lines. The copies in memory change only
    ''' on a reload.
    ''' </summary>
    Dim cInPreMainQty As Decimal
    Dim lInPreMainStatus As Integer
    Dim strInPreMainNote As String
    Dim strDepartmentNo As String
    ''' <summary>
    ''' MakeInPreCommit and MakeToInMain set this to 1 in the table, together with PreCommitDate and
    ''' PreCommitPersonNo, but they never change the field in memory.
    ''' </summary>
    Dim lPreCommitFlag As Integer
    Dim dtPreCommitDate As Date
    Dim strPreCommitPersonNo As String
    ''' <summary>
    ''' A value of 1 makes MakeInPreCommit refuse. In this class, only the property setter and the
    ''' load change it.
    ''' </summary>
    Dim lPreConfirmFlag As Integer
    Dim dtPreConfirmDate As Date
    Dim strPreConfirmPersonNo As String
    ''' <summary>
    ''' lHBillID and lOrderBillID become -1 in ClearData. MakeToInMain copies both to the receipt,
    ''' and the log calls pass lOrderBillID as their bill argument.
    ''' </summary>
    Dim lHBillID As Integer
    Dim lOrderBillID As Integer
    Dim cInPreMainWT As Decimal
    Dim cInPreMainVol As Decimal
    ''' <summary>
    ''' strWareHouseNo and strInPreCustomerNo must both be non-empty before MakeInPreCommit or
    ''' MakeToInMain will go on.
    ''' </summary>
    Dim strWareHouseNo As String
    Dim strPreVenderNo As String
    Dim strInPreCustomerNo As String
    ''' <summary>
    ''' Link to the actual receipt that MakeToInMain creates. A value greater than 0 blocks Delete,
    ''' a second MakeToInMain and MakeCombineItem, and ClearData sets it to -1.
    ''' </summary>
    Dim lInMainID As Integer
    Dim cInPreMainPkgQty As Decimal
    ''' <summary>
    ''' Dates start as 1900-01-01 from ClearData. MakeToInMain builds both receipt dates from
    ''' dtOrderInDate, not from this field.
    ''' </summary>
    Dim dtInPreMainDate As Date
    Dim dtOrderInDate As Date
    Dim strInPreContractCode As String
    Dim strVenderContactor As String
    Dim strVenderTel As String
    Dim strVenderFax As String
    Dim strVenderEmail As String
    Dim strCustomerContactor As String
    Dim strCustomerTel As String
    Dim strCustomerFax As String
    Dim strCustomerEmail As String
    Dim strInPreMainDriveName As String
    Dim strInPreMainDriveTel As String
    Dim strInPreMainCarNum As String
    Dim strOutMainFlowNo As String
    Dim strBuyAgentNo As String
    Dim strBuyAgentContactor As String
    Dim strBuyAgentTel As String
    Dim strBuyAgentFax As String
    Dim strBuyAgentEmail As String
    Dim strBuyAgentName As String
    Dim strPreVenderName As String
    Dim strBuyAgentContactorName As String
    Dim strVenderContactorName As String
    Dim strTruckCompanyName As String
    Dim strCustomerCode As String
    Dim strTransportCode As String
    ''' <summary>
    ''' Its property setter skips change tracking, yet GetUpdateSQL and GetInsertSQL still write it.
    ''' </summary>
    Dim lOutOrderBillID As Integer
    ''' <summary>
    ''' MakeToInMain copies strInPreMainOrder and strInPreBarCode into the receipt's InMainOrder and
    ''' InBarCode.
    ''' </summary>
    Dim strInPreMainOrder As String
    Dim strInPreBarCode As String
    Dim strInvoiceCode As String
    Dim lWMSInnerType As Integer
    Dim cInPreMainFeeWT As Decimal
    Dim strInFeeGrpNo As String
    ''' <summary>
    ''' ClearData sets all three Out IDs to -1, and MakeToInMain does not copy them to the receipt.
    ''' </summary>
    Dim lInPreMainOut1ID As Integer
    Dim lInPreMainOut2ID As Integer
    Dim lInPreMainOut3ID As Integer
    Dim lInFeePayType As Integer
    Dim lInPreMainCarType As Integer
    Dim strInCostGrpNo As String
    ''' <summary>
    ''' MakeToInMain does not copy this to the receipt, and CheckTotal does not recompute it.
    ''' </summary>
    Dim cInPreMainPalletCount As Decimal
    Dim strInPreMainPOCode As String

    ''' <summary>
    ''' A new object starts cleared, with ID -1 and status 0.
    ''' </summary>
    Public Sub New()
        ' No service is assigned here. The database methods use G_objService, which SetService
        ' assigns.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts only a connected service. When not connected, it returns False and leaves the
    ''' current service in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' A Nothing argument raises NullReferenceException here, and since this function has no On
        ' Error, the error reaches the caller.
        If objSvc.DB_IsConnect = True Then
            ' Every later method on this object uses this service, and it is also handed to the
            ' helper objects those methods create.
            G_objService = objSvc
            SetService = True
        Else
            ' The previous service is kept, so an object that was already connected stays usable
            ' after a refused call.
            SetService = False
        End If

    End Function

    ''' <summary>
    ''' Setting Browsing by hand turns on change tracking without a load, and setting Newed or 0
    ''' turns it off. MakeFromOutPreMain depends on the caller setting Newed here.
    ''' </summary>
    Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status never calls ChangeObjStatus.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers read the failure text here after a method returns False.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other column properties, the setter assigns without comparing and without calling
    ''' ChangeObjStatus, so changing the key leaves a Browsing object Browsing.
    ''' </summary>
    Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' A key set here lets LoadFromDB, CopyFromDB and Delete be called without arguments,
            ' since they fall back to lInPreMainID.
            lInPreMainID = Value
        End Set
    End Property

    ''' <summary>
    ''' The column properties below follow one pattern: the field changes only when the value
    ''' differs, and only then is ChangeObjStatus called. Assigning an equal value never marks a
    ''' Browsing object Modified.
    ''' </summary>
    Property InPreMainType() As Integer
        Get
            InPreMainType = lInPreMainType
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainType <> Value Then
                lInPreMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainFlowNo() As String
        Get
            InPreMainFlowNo = strInPreMainFlowNo
        End Get
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and an empty string as equal, so assigning Nothing to
            ' an empty field counts as no change.
            If strInPreMainFlowNo <> Value Then
                strInPreMainFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainCode() As String
        Get
            InPreMainCode = strInPreMainCode
        End Get
        Set(ByVal Value As String)
            If strInPreMainCode <> Value Then
                strInPreMainCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date comparison includes the time part, so the same day with a different time still
            ' counts as a change.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property MakingPersonNo() As String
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

    Property InPreMainQty() As Decimal
        Get
            InPreMainQty = cInPreMainQty
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so 1.0 and 1.00 are equal and do not count as a
            ' change.
            If cInPreMainQty <> Value Then
                cInPreMainQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a stored column, separate from ObjStatus, which lives only in memory.
    ''' </summary>
    Property InPreMainStatus() As Integer
        Get
            InPreMainStatus = lInPreMainStatus
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainStatus <> Value Then
                lInPreMainStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainNote() As String
        Get
            InPreMainNote = strInPreMainNote
        End Get
        Set(ByVal Value As String)
            If strInPreMainNote <> Value Then
                strInPreMainNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property DepartmentNo() As String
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

    ''' <summary>
    ''' A value set here reaches the table only through an update built by GetUpdateSQL.
    ''' MakeInPreCommit and MakeToInMain write the column directly instead.
    ''' </summary>
    Property PreCommitFlag() As Integer
        Get
            PreCommitFlag = lPreCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreCommitFlag <> Value Then
                lPreCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreCommitDate() As Date
        Get
            PreCommitDate = dtPreCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtPreCommitDate <> Value Then
                dtPreCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreCommitPersonNo() As String
        Get
            PreCommitPersonNo = strPreCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreCommitPersonNo <> Value Then
                strPreCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreConfirmFlag() As Integer
        Get
            PreConfirmFlag = lPreConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreConfirmFlag <> Value Then
                lPreConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreConfirmDate() As Date
        Get
            PreConfirmDate = dtPreConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtPreConfirmDate <> Value Then
                dtPreConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreConfirmPersonNo() As String
        Get
            PreConfirmPersonNo = strPreConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreConfirmPersonNo <> Value Then
                strPreConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainWT() As Decimal
        Get
            InPreMainWT = cInPreMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainWT <> Value Then
                cInPreMainWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainVol() As Decimal
        Get
            InPreMainVol = cInPreMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainVol <> Value Then
                cInPreMainVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreVenderNo() As String
        Get
            PreVenderNo = strPreVenderNo
        End Get
        Set(ByVal Value As String)
            If strPreVenderNo <> Value Then
                strPreVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreCustomerNo() As String
        Get
            InPreCustomerNo = strInPreCustomerNo
        End Get
        Set(ByVal Value As String)
            If strInPreCustomerNo <> Value Then
                strInPreCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Delete reloads the row before SubCheckDelete reads lInMainID. Setting this in memory without
    ''' saving therefore does not change whether Delete is allowed.
    ''' </summary>
    Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainPkgQty() As Decimal
        Get
            InPreMainPkgQty = cInPreMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainPkgQty <> Value Then
                cInPreMainPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainDate() As Date
        Get
            InPreMainDate = dtInPreMainDate
        End Get
        Set(ByVal Value As Date)
            If dtInPreMainDate <> Value Then
                dtInPreMainDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OrderInDate() As Date
        Get
            OrderInDate = dtOrderInDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderInDate <> Value Then
                dtOrderInDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreContractCode() As String
        Get
            InPreContractCode = strInPreContractCode
        End Get
        Set(ByVal Value As String)
            If strInPreContractCode <> Value Then
                strInPreContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property VenderContactor() As String
        Get
            VenderContactor = strVenderContactor
        End Get
        Set(ByVal Value As String)
            If strVenderContactor <> Value Then
                strVenderContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property VenderTel() As String
        Get
            VenderTel = strVenderTel
        End Get
        Set(ByVal Value As String)
            If strVenderTel <> Value Then
                strVenderTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property VenderFax() As String
        Get
            VenderFax = strVenderFax
        End Get
        Set(ByVal Value As String)
            If strVenderFax <> Value Then
                strVenderFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property VenderEmail() As String
        Get
            VenderEmail = strVenderEmail
        End Get
        Set(ByVal Value As String)
            If strVenderEmail <> Value Then
                strVenderEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CustomerContactor() As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CustomerTel() As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CustomerFax() As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CustomerEmail() As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainDriveName() As String
        Get
            InPreMainDriveName = strInPreMainDriveName
        End Get
        Set(ByVal Value As String)
            If strInPreMainDriveName <> Value Then
                strInPreMainDriveName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainDriveTel() As String
        Get
            InPreMainDriveTel = strInPreMainDriveTel
        End Get
        Set(ByVal Value As String)
            If strInPreMainDriveTel <> Value Then
                strInPreMainDriveTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainCarNum() As String
        Get
            InPreMainCarNum = strInPreMainCarNum
        End Get
        Set(ByVal Value As String)
            If strInPreMainCarNum <> Value Then
                strInPreMainCarNum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property OutMainFlowNo() As String
        Get
            OutMainFlowNo = strOutMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strOutMainFlowNo <> Value Then
                strOutMainFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentNo() As String
        Get
            BuyAgentNo = strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            If strBuyAgentNo <> Value Then
                strBuyAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentContactor() As String
        Get
            BuyAgentContactor = strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactor <> Value Then
                strBuyAgentContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentTel() As String
        Get
            BuyAgentTel = strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If strBuyAgentTel <> Value Then
                strBuyAgentTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentFax() As String
        Get
            BuyAgentFax = strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If strBuyAgentFax <> Value Then
                strBuyAgentFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentEmail() As String
        Get
            BuyAgentEmail = strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If strBuyAgentEmail <> Value Then
                strBuyAgentEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentName() As String
        Get
            BuyAgentName = strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentName <> Value Then
                strBuyAgentName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property PreVenderName() As String
        Get
            PreVenderName = strPreVenderName
        End Get
        Set(ByVal Value As String)
            If strPreVenderName <> Value Then
                strPreVenderName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyAgentContactorName() As String
        Get
            BuyAgentContactorName = strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactorName <> Value Then
                strBuyAgentContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property VenderContactorName() As String
        Get
            VenderContactorName = strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If strVenderContactorName <> Value Then
                strVenderContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TruckCompanyName() As String
        Get
            TruckCompanyName = strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyName <> Value Then
                strTruckCompanyName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property TransportCode() As String
        Get
            TransportCode = strTransportCode
        End Get
        Set(ByVal Value As String)
            If strTransportCode <> Value Then
                strTransportCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like InPreMainID, the setter writes the field directly, so a change here never moves the
    ''' status to Modified.
    ''' </summary>
    Property OutOrderBillID() As Integer
        Get
            OutOrderBillID = lOutOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOutOrderBillID = Value
        End Set
    End Property

    Property InPreMainOrder() As String
        Get
            InPreMainOrder = strInPreMainOrder
        End Get
        Set(ByVal Value As String)
            If strInPreMainOrder <> Value Then
                strInPreMainOrder = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreBarCode() As String
        Get
            InPreBarCode = strInPreBarCode
        End Get
        Set(ByVal Value As String)
            If strInPreBarCode <> Value Then
                strInPreBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property WMSInnerType() As Integer
        Get
            WMSInnerType = lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If lWMSInnerType <> Value Then
                lWMSInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainFeeWT() As Decimal
        Get
            InPreMainFeeWT = cInPreMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainFeeWT <> Value Then
                cInPreMainFeeWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InFeeGrpNo() As String
        Get
            InFeeGrpNo = strInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strInFeeGrpNo <> Value Then
                strInFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainOut1ID() As Integer
        Get
            InPreMainOut1ID = lInPreMainOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut1ID <> Value Then
                lInPreMainOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainOut2ID() As Integer
        Get
            InPreMainOut2ID = lInPreMainOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut2ID <> Value Then
                lInPreMainOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainOut3ID() As Integer
        Get
            InPreMainOut3ID = lInPreMainOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainOut3ID <> Value Then
                lInPreMainOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InFeePayType() As Integer
        Get
            InFeePayType = lInFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lInFeePayType <> Value Then
                lInFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainCarType() As Integer
        Get
            InPreMainCarType = lInPreMainCarType
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainCarType <> Value Then
                lInPreMainCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InCostGrpNo() As String
        Get
            InCostGrpNo = strInCostGrpNo
        End Get
        Set(ByVal Value As String)
            If strInCostGrpNo <> Value Then
                strInCostGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainPalletCount() As Decimal
        Get
            InPreMainPalletCount = cInPreMainPalletCount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainPalletCount <> Value Then
                cInPreMainPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Property InPreMainPOCode() As String
        Get
            InPreMainPOCode = strInPreMainPOCode
        End Get
        Set(ByVal Value As String)
            If strInPreMainPOCode <> Value Then
                strInPreMainPOCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads a plan by key, falling back to the current ID when no key is given. A negative key
    ''' returns False without clearing the object or setting a message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in this method jumps to L1, including one raised when G_objService is
        ' Nothing.
        On Error GoTo L1
        ' -1 is the default, so a call with no argument reloads the current row. For example, with
        ' ID 12 in memory, row 12 is loaded.
        If lKey < 0 Then lKey = lInPreMainID
        ' Exit Function here returns the default False, because LoadFromDB has not been assigned
        ' yet.
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' A missing row makes LoadDataFromDB return False, which clears the object through L1.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            ' The key is assigned here because LoadDataFromDB fills every field except the key.
            lInPreMainID = lKey
            LoadFromDB = True
        Else
            ' The message is replaced, not appended, before L1 appends ErrorToString().
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Browsing is set only after a successful load, which is what lets setters move the status
        ' to Modified.
        lObjStatus = SysObjStatusConstants.Browsing
        Exit Function
L1:
        ' Any failure leaves a cleared object with ID -1 and status 0. The error text is appended
        ' to the existing message, not replacing it.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a plan as the source of a copy. When it loads, the ID becomes -1 so this object no
    ''' longer refers to the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key falls back the same way as in LoadFromDB. When both the argument and
        ' lInPreMainID are negative, the method returns the default False.
        If lKey < 0 Then lKey = lInPreMainID
        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lInPreMainID And lObjStatus = SysObjStatusConstants.Browsing Then
            ' Only the ID and the status change on this path; every field keeps its loaded value.
            lInPreMainID = -1
            lObjStatus = 0
            Return (True)
        End If
        ' A failed load here has already cleared the object through LoadFromDB, so the False
        ' result comes with an empty object.
        If LoadFromDB(lKey) = True Then
            ' Every other field keeps the source row's value, including lInMainID, the commit and
            ' confirm flags, and the generated numbers.
            lInPreMainID = -1
            ' Status 0 is left alone by ChangeObjStatus, so later property edits do not turn it
            ' into Modified.
            lObjStatus = 0
            Return (True)
        End If

        Return (False)

    End Function

    ''' <summary>
    ''' Deletes a plan with its item lines and clears links to it from WMSOpOutSale. The plan is
    ''' loaded first, so SubCheckDelete and the delete log see current data.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Runtime errors jump to L1, which only appends the error text and does not clear the
        ' object.
        On Error GoTo L1
        ' The key falls back the same way as in LoadFromDB, but a missing key here also sets a
        ' message.
        If lKey < 0 Then lKey = lInPreMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' Zero passes the negative-key check above but is rejected here.
            If lKey <= 0 Then
                strErrorMsg = "lInPreMainID错误!"
                Exit Function
            ElseIf LoadFromDB(lKey) = False Then
                ' The failed load has already cleared the object, and this assignment replaces the
                ' error text that LoadFromDB built.
                strErrorMsg = "lInPreMainID装载数据错误!"
                Exit Function
            End If
            ' A plan linked to an actual receipt (InMainID greater than 0) is never deleted.
            If SubCheckDelete(lKey) = False Then Exit Function
            Dim strSql As String
            Dim objRs As ADODB.Recordset
            Dim objItem As WMSInPreItem

            ' One item object is reused for every line, and each Delete call gets the line's own
            ' key.
            objItem = New WMSInPreItem
            objItem.SetService(G_objService)

            ' Items are deleted one by one through WMSInPreItem.Delete before the header. This
            ' method opens no transaction, so items removed before a failure stay removed while
            ' the header remains.
            objRs = G_objService.DB_ExecSelectSQL("Select InPreItemID From WMSInPreItem Where InPreMainID=" & lKey)
            ' Each InPreItemID of the plan is visited once. The first item delete that fails stops
            ' the method with that item's message, and the header is not touched.
            Do While objRs.EOF = False
                If objItem.Delete(objRs.Fields("InPreItemID").Value) = False Then
                    strErrorMsg = "删除OutPreItem错误!" & objItem.ErrorMessage
                    Exit Function
                End If
                objRs.MoveNext()
            Loop

            ' This point is reached only after every item line of the plan was deleted without
            ' error.
            strSql = "Delete From WMSInPreMain Where InPreMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql) Then
                ' Must run before ClearData because the log text is built from the loaded fields.
                SubMakeLogDelete()
                ' The result of this update is not checked, so Delete still returns True if it
                ' fails.
                strSql = "Update WMSOpOutSale Set InPreMainID=-1 Where InPreMainID=" & lKey
                G_objService.DB_ExecUpdateSQL(strSql)
                lObjStatus = SysObjStatusConstants.Newed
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

        ' Also resets the status to 0 and the ID to -1.
        ClearData()
        Exit Function
L1:
        ' Only the error text is appended here. The object keeps what the earlier LoadFromDB put
        ' in it, including Browsing status if that load succeeded.
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Fills every field except lInPreMainID, which the caller sets. Column names here must match
    ''' the table and the two SQL builders.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Errors go to L0, which closes the recordset if it is open and returns False.
        On Error GoTo L0
        Dim objRs As ADODB.Recordset

        ' Select * returns every column, and each one is then read by name below. A renamed or
        ' missing column raises an error that lands in L0.
        objRs = G_objService.DB_ExecSelectSQL("Select * From WMSInPreMain Where InPreMainID = " & lKey)
        ' No matching row is the normal not-found case. It returns False without touching any
        ' field or the message.
        If objRs.EOF = True Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If

        ' This is set before the fields are read. A failing field read still returns False through
        ' L0.
        LoadDataFromDB = True

        ' Numbers go through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate, and
        ' each result is stored in its typed field. If a read fails midway, the fields already
        ' read keep their new values until LoadFromDB clears them through L1.
        lInPreMainType = G_objService.SB_MyVal(objRs.Fields("InPreMainType").Value)
        strInPreMainFlowNo = G_objService.SB_MyTrim(objRs.Fields("InPreMainFlowNo").Value)
        strInPreMainCode = G_objService.SB_MyTrim(objRs.Fields("InPreMainCode").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        cInPreMainQty = G_objService.SB_MyVal(objRs.Fields("InPreMainQty").Value)
        lInPreMainStatus = G_objService.SB_MyVal(objRs.Fields("InPreMainStatus").Value)
        strInPreMainNote = G_objService.SB_MyTrim(objRs.Fields("InPreMainNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        lPreCommitFlag = G_objService.SB_MyVal(objRs.Fields("PreCommitFlag").Value)
        dtPreCommitDate = G_objService.DB_MyDate(objRs.Fields("PreCommitDate").Value)
        strPreCommitPersonNo = G_objService.SB_MyTrim(objRs.Fields("PreCommitPersonNo").Value)
        lPreConfirmFlag = G_objService.SB_MyVal(objRs.Fields("PreConfirmFlag").Value)
        dtPreConfirmDate = G_objService.DB_MyDate(objRs.Fields("PreConfirmDate").Value)
        strPreConfirmPersonNo = G_objService.SB_MyTrim(objRs.Fields("PreConfirmPersonNo").Value)
        lHBillID = G_objService.SB_MyVal(objRs.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value)
        cInPreMainWT = G_objService.SB_MyVal(objRs.Fields("InPreMainWT").Value)
        cInPreMainVol = G_objService.SB_MyVal(objRs.Fields("InPreMainVol").Value)
        strWareHouseNo = G_objService.SB_MyTrim(objRs.Fields("WareHouseNo").Value)
        strPreVenderNo = G_objService.SB_MyTrim(objRs.Fields("PreVenderNo").Value)
        strInPreCustomerNo = G_objService.SB_MyTrim(objRs.Fields("InPreCustomerNo").Value)
        ' This column is read like any other. SubCheckDelete and MakeToInMain later test this
        ' loaded value.
        lInMainID = G_objService.SB_MyVal(objRs.Fields("InMainID").Value)
        cInPreMainPkgQty = G_objService.SB_MyVal(objRs.Fields("InPreMainPkgQty").Value)
        dtInPreMainDate = G_objService.DB_MyDate(objRs.Fields("InPreMainDate").Value)
        dtOrderInDate = G_objService.DB_MyDate(objRs.Fields("OrderInDate").Value)
        strInPreContractCode = G_objService.SB_MyTrim(objRs.Fields("InPreContractCode").Value)
        strVenderContactor = G_objService.SB_MyTrim(objRs.Fields("VenderContactor").Value)
        strVenderTel = G_objService.SB_MyTrim(objRs.Fields("VenderTel").Value)
        strVenderFax = G_objService.SB_MyTrim(objRs.Fields("VenderFax").Value)
        strVenderEmail = G_objService.SB_MyTrim(objRs.Fields("VenderEmail").Value)
        strCustomerContactor = G_objService.SB_MyTrim(objRs.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(objRs.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(objRs.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(objRs.Fields("CustomerEmail").Value)
        strInPreMainDriveName = G_objService.SB_MyTrim(objRs.Fields("InPreMainDriveName").Value)
        strInPreMainDriveTel = G_objService.SB_MyTrim(objRs.Fields("InPreMainDriveTel").Value)
        strInPreMainCarNum = G_objService.SB_MyTrim(objRs.Fields("InPreMainCarNum").Value)
        strOutMainFlowNo = G_objService.SB_MyTrim(objRs.Fields("OutMainFlowNo").Value)
        strBuyAgentNo = G_objService.SB_MyTrim(objRs.Fields("BuyAgentNo").Value)
        strBuyAgentContactor = G_objService.SB_MyTrim(objRs.Fields("BuyAgentContactor").Value)
        strBuyAgentTel = G_objService.SB_MyTrim(objRs.Fields("BuyAgentTel").Value)
        strBuyAgentFax = G_objService.SB_MyTrim(objRs.Fields("BuyAgentFax").Value)
        strBuyAgentEmail = G_objService.SB_MyTrim(objRs.Fields("BuyAgentEmail").Value)
        strBuyAgentName = G_objService.SB_MyTrim(objRs.Fields("BuyAgentName").Value)
        strPreVenderName = G_objService.SB_MyTrim(objRs.Fields("PreVenderName").Value)
        strBuyAgentContactorName = G_objService.SB_MyTrim(objRs.Fields("BuyAgentContactorName").Value)
        strVenderContactorName = G_objService.SB_MyTrim(objRs.Fields("VenderContactorName").Value)
        strTruckCompanyName = G_objService.SB_MyTrim(objRs.Fields("TruckCompanyName").Value)
        strCustomerCode = G_objService.SB_MyTrim(objRs.Fields("CustomerCode").Value)
        strTransportCode = G_objService.SB_MyTrim(objRs.Fields("TransportCode").Value)
        lOutOrderBillID = G_objService.SB_MyVal(objRs.Fields("OutOrderBillID").Value)
        strInPreMainOrder = G_objService.SB_MyTrim(objRs.Fields("InPreMainOrder").Value)
        strInPreBarCode = G_objService.SB_MyTrim(objRs.Fields("InPreBarCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objRs.Fields("InvoiceCode").Value)
        lWMSInnerType = G_objService.SB_MyVal(objRs.Fields("WMSInnerType").Value)
        cInPreMainFeeWT = G_objService.SB_MyVal(objRs.Fields("InPreMainFeeWT").Value)
        strInFeeGrpNo = G_objService.SB_MyTrim(objRs.Fields("InFeeGrpNo").Value)
        lInPreMainOut1ID = G_objService.SB_MyVal(objRs.Fields("InPreMainOut1ID").Value)
        lInPreMainOut2ID = G_objService.SB_MyVal(objRs.Fields("InPreMainOut2ID").Value)
        lInPreMainOut3ID = G_objService.SB_MyVal(objRs.Fields("InPreMainOut3ID").Value)
        lInFeePayType = G_objService.SB_MyVal(objRs.Fields("InFeePayType").Value)
        lInPreMainCarType = G_objService.SB_MyVal(objRs.Fields("InPreMainCarType").Value)
        strInCostGrpNo = G_objService.SB_MyTrim(objRs.Fields("InCostGrpNo").Value)
        cInPreMainPalletCount = G_objService.SB_MyVal(objRs.Fields("InPreMainPalletCount").Value)
        strInPreMainPOCode = G_objService.SB_MyTrim(objRs.Fields("InPreMainPOCode").Value)
        objRs.Close()
        Exit Function
L0:
        ' objRs is still Nothing when the select itself failed, so it is checked before its State
        ' is read.
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return (False)
    End Function

    ''' <summary>
    ''' Writes every column back, changed or not. The WHERE clause uses lInPreMainID, so a cleared
    ''' object (ID -1) matches no row.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' The statement is built by plain concatenation. Each SET entry ends with a comma except
        ' the last one before the WHERE.
        Dim strSQL As String
        strSQL = "Update WMSInPreMain Set "
        ' Integer and Decimal fields are appended unquoted through VB's default number-to-text
        ' conversion. For example, a quantity of 15 gives InPreMainQty=15.
        strSQL = strSQL & "InPreMainType=" & lInPreMainType & ","
        ' Text fields are wrapped in single quotes after SB_FormatSQLString.
        strSQL = strSQL & "InPreMainFlowNo='" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        strSQL = strSQL & "InPreMainCode='" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        ' Dates are formatted as yyyy-MM-dd HH:mm:ss, with 24-hour time, and written as quoted
        ' text.
        strSQL = strSQL & "MakingDate='" & VB.Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPreMainQty=" & cInPreMainQty & ","
        strSQL = strSQL & "InPreMainStatus=" & lInPreMainStatus & ","
        strSQL = strSQL & "InPreMainNote='" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "PreCommitFlag=" & lPreCommitFlag & ","
        strSQL = strSQL & "PreCommitDate='" & VB.Format$(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "PreConfirmFlag=" & lPreConfirmFlag & ","
        strSQL = strSQL & "PreConfirmDate='" & VB.Format$(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InPreMainWT=" & cInPreMainWT & ","
        strSQL = strSQL & "InPreMainVol=" & cInPreMainVol & ","
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "PreVenderNo='" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "InPreCustomerNo='" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "InPreMainPkgQty=" & cInPreMainPkgQty & ","
        strSQL = strSQL & "InPreMainDate='" & VB.Format$(dtInPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderInDate='" & VB.Format$(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InPreContractCode='" & G_objService.SB_FormatSQLString(strInPreContractCode) & "',"
        strSQL = strSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "InPreMainDriveName='" & G_objService.SB_FormatSQLString(strInPreMainDriveName) & "',"
        strSQL = strSQL & "InPreMainDriveTel='" & G_objService.SB_FormatSQLString(strInPreMainDriveTel) & "',"
        strSQL = strSQL & "InPreMainCarNum='" & G_objService.SB_FormatSQLString(strInPreMainCarNum) & "',"
        strSQL = strSQL & "OutMainFlowNo='" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        strSQL = strSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "PreVenderName='" & G_objService.SB_FormatSQLString(strPreVenderName) & "',"
        strSQL = strSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "OutOrderBillID=" & lOutOrderBillID & ","
        strSQL = strSQL & "InPreMainOrder='" & G_objService.SB_FormatSQLString(strInPreMainOrder) & "',"
        strSQL = strSQL & "InPreBarCode='" & G_objService.SB_FormatSQLString(strInPreBarCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "WMSInnerType=" & lWMSInnerType & ","
        strSQL = strSQL & "InPreMainFeeWT=" & cInPreMainFeeWT & ","
        strSQL = strSQL & "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & "InPreMainOut1ID=" & lInPreMainOut1ID & ","
        strSQL = strSQL & "InPreMainOut2ID=" & lInPreMainOut2ID & ","
        strSQL = strSQL & "InPreMainOut3ID=" & lInPreMainOut3ID & ","
        strSQL = strSQL & "InFeePayType=" & lInFeePayType & ","
        strSQL = strSQL & "InPreMainCarType=" & lInPreMainCarType & ","
        strSQL = strSQL & "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "InPreMainPalletCount=" & cInPreMainPalletCount & ","
        ' The last SET entry has no trailing comma, so a column added after it needs one.
        strSQL = strSQL & "InPreMainPOCode='" & G_objService.SB_FormatSQLString(strInPreMainPOCode) & "'"
        strSQL = strSQL & " Where InPreMainID=" & lInPreMainID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the values list must match one for one, 66 entries each, in the same
    ''' order as GetUpdateSQL and LoadDataFromDB. InPreMainID is not part of the insert.
    ''' </summary>
    Public Function GetInsertSQL() As String
        ' This is Public, unlike GetUpdateSQL. The new row's key is not part of the statement, so
        ' InPreMainID must come from the database.
        Dim strSQL As String
        strSQL = "Insert Into WMSInPreMain ("
        strSQL = strSQL & "InPreMainType,"
        strSQL = strSQL & "InPreMainFlowNo,"
        strSQL = strSQL & "InPreMainCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPreMainQty,"
        strSQL = strSQL & "InPreMainStatus,"
        strSQL = strSQL & "InPreMainNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "PreCommitFlag,"
        strSQL = strSQL & "PreCommitDate,"
        strSQL = strSQL & "PreCommitPersonNo,"
        strSQL = strSQL & "PreConfirmFlag,"
        strSQL = strSQL & "PreConfirmDate,"
        strSQL = strSQL & "PreConfirmPersonNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InPreMainWT,"
        strSQL = strSQL & "InPreMainVol,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "PreVenderNo,"
        strSQL = strSQL & "InPreCustomerNo,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "InPreMainPkgQty,"
        strSQL = strSQL & "InPreMainDate,"
        strSQL = strSQL & "OrderInDate,"
        strSQL = strSQL & "InPreContractCode,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "InPreMainDriveName,"
        strSQL = strSQL & "InPreMainDriveTel,"
        strSQL = strSQL & "InPreMainCarNum,"
        strSQL = strSQL & "OutMainFlowNo,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "PreVenderName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "OutOrderBillID,"
        strSQL = strSQL & "InPreMainOrder,"
        strSQL = strSQL & "InPreBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "InPreMainFeeWT,"
        strSQL = strSQL & "InFeeGrpNo,"
        strSQL = strSQL & "InPreMainOut1ID,"
        strSQL = strSQL & "InPreMainOut2ID,"
        strSQL = strSQL & "InPreMainOut3ID,"
        strSQL = strSQL & "InFeePayType,"
        strSQL = strSQL & "InPreMainCarType,"
        strSQL = strSQL & "InCostGrpNo,"
        strSQL = strSQL & "InPreMainPalletCount,"
        ' The last column has no comma before the closing parenthesis, and a column added here
        ' needs its value at the same position in the values list below.
        strSQL = strSQL & "InPreMainPOCode"
        strSQL = strSQL & ") Values("
        ' Text values go through SB_FormatSQLString inside quotes. Numbers are concatenated as
        ' they are, and dates are written as text. For example, the cleared date becomes
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & lInPreMainType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        strSQL = strSQL & "'" & VB.Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & cInPreMainQty & ","
        strSQL = strSQL & lInPreMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lPreCommitFlag & ","
        strSQL = strSQL & "'" & VB.Format$(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & lPreConfirmFlag & ","
        strSQL = strSQL & "'" & VB.Format$(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & cInPreMainWT & ","
        strSQL = strSQL & cInPreMainVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & cInPreMainPkgQty & ","
        strSQL = strSQL & "'" & VB.Format$(dtInPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & VB.Format$(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainDriveName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainDriveTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainCarNum) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreVenderName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & lOutOrderBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & lWMSInnerType & ","
        strSQL = strSQL & cInPreMainFeeWT & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & lInPreMainOut1ID & ","
        strSQL = strSQL & lInPreMainOut2ID & ","
        strSQL = strSQL & lInPreMainOut3ID & ","
        strSQL = strSQL & lInFeePayType & ","
        strSQL = strSQL & lInPreMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & cInPreMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainPOCode) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value. Linked IDs become -1, flags and types become 0, and
    ''' dates become 1900-01-01. With lInMainID at -1, SubCheckDelete allows deletion.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status 0 rather than Newed, so ChangeObjStatus ignores later edits until a load or a
        ' caller sets the status.
        lObjStatus = 0
        lInPreMainID = -1
        ' Types, flags and codes reset to 0, text to empty, and quantities, weights and volumes to
        ' 0.
        lInPreMainType = 0
        strInPreMainFlowNo = ""
        strInPreMainCode = ""
        ' The string literal is converted to a Date and acts as the "no date" value that is saved
        ' and loaded like any other date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        cInPreMainQty = 0
        lInPreMainStatus = 0
        strInPreMainNote = ""
        strDepartmentNo = ""
        lPreCommitFlag = 0
        dtPreCommitDate = "1900-01-01"
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = "1900-01-01"
        strPreConfirmPersonNo = ""
        ' Reference IDs use -1 as the no-link value. MakeToInMain and SubCheckDelete test InMainID
        ' with > 0, so both -1 and 0 count as unlinked.
        lHBillID = -1
        lOrderBillID = -1
        cInPreMainWT = 0
        cInPreMainVol = 0
        strWareHouseNo = ""
        strPreVenderNo = ""
        strInPreCustomerNo = ""
        lInMainID = -1
        cInPreMainPkgQty = 0
        dtInPreMainDate = "1900-01-01"
        dtOrderInDate = "1900-01-01"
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
    ''' Runs ClearData with its default argument, and the constructor is its only caller in this
    ''' class.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Browsing moves to Modified. Newed, Modified, Deleted and 0 stay as they are, so a new
    ''' or copied object never becomes Modified.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' The column setters call this only after a value has really changed.
        Select Case lObjStatus
            Case SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Newed
            Case SysObjStatusConstants.Browsing
                ' modify status to changed
                lObjStatus = SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Deleted
        End Select

    End Sub


    ''' <summary>
    ''' Fills only empty numbers. Values already set are kept, each from its own FL_GenerateFlowNo
    ''' code.
    ''' </summary>
    Private Sub SubSetFlowNo()
        ' Fields are written directly, so a Browsing object does not become Modified here, and
        ' nothing is saved by this step.
        If strInPreMainFlowNo.Length = 0 Then
            strInPreMainFlowNo = G_objService.FL_GenerateFlowNo(1002, "")
        End If

        If strInPreBarCode.Length = 0 Then
            strInPreBarCode = G_objService.FL_GenerateFlowNo(1012, "")
        End If

        If strInPreMainOrder.Length = 0 Then
            strInPreMainOrder = G_objService.FL_GenerateFlowNo(1006, "")
        End If
    End Sub

    ''' <summary>
    ''' Marks a loaded plan as committed. It requires warehouse and customer numbers and at least
    ''' one item line, and refuses when PreConfirmFlag is 1. It returns False without a message if
    ''' the update itself fails.
    ''' </summary>
    Public Function MakeInPreCommit(ByVal lKeyID As Integer) As Boolean
        ' The row is loaded first, so every check below uses stored values, not unsaved edits. A
        ' failed load also clears the object.
        If LoadFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Exit Function
        End If
        ' Or evaluates both sides, and either an empty warehouse or an empty customer number stops
        ' the commit.
        If strWareHouseNo.Length = 0 Or strInPreCustomerNo.Length = 0 Then
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            Exit Function
        End If
        ' Only PreConfirmFlag is tested. A plan that is already committed can be committed again,
        ' which rewrites the date and person and logs once more.
        If lPreConfirmFlag = 1 Then
            strErrorMsg = "该订单已确认收货，不可重复进行操作！"
            Exit Function
        End If
        Dim strSql As String, strLog As String
        Dim objRs As ADODB.Recordset
        strSql = "SELECT InPreItemID FROM WMSInPreItem WHERE InPreMainID=" & lKeyID
        objRs = G_objService.DB_ExecSelectSQL(strSql)
        ' The body runs at most once. With no item rows the method exits with an error; otherwise
        ' the loop is skipped.
        Do While objRs.EOF
            strErrorMsg = "该入库计划信息下没有货物，不可确认收货！"
            Exit Function
        Loop
        ' Only the database row changes. lPreCommitFlag and the other fields in memory keep their
        ' loaded values.
        strSql = "Update WMSInPreMain Set PreCommitFlag=1,PreCommitDate=GETDATE()," & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where InPreMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSql) Then
            strLog = "确认收货 N->Y"
            ' lOrderBillID here is the value loaded by LoadFromDB at the top of this method.
            G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, strLog, lOrderBillID, lKeyID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Turns the plan into an actual inbound receipt and copies every item line into it. It refuses
    ''' when the plan cannot be loaded, lacks a warehouse or customer, or already has InMainID
    ''' greater than 0.
    ''' </summary>
    Public Function MakeToInMain(ByVal lPreInMain As Integer) As Boolean
        ' The same load-first rule as in MakeInPreCommit applies: the checks and every value
        ' copied below come from the stored row.
        If LoadFromDB(lPreInMain) = False Then
            strErrorMsg = "装载数据错误！"
            Exit Function
        End If
        If strWareHouseNo.Length = 0 Or strInPreCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划信息不完整，请检查！"
            Exit Function
        End If
        ' This guard is what stops a second conversion. It relies on InMainID being written back
        ' by the update below.
        If lInMainID > 0 Then
            strErrorMsg = "出库计划已生成实际入库，不可重复生成！"
            Exit Function
        End If
        Dim objInMain As WMSInMain, objInItem As WMSInItem, objPreItem As WMSInPreItem
        Dim strSql As String, strLog As String
        Dim objRs As ADODB.Recordset

        objInMain = New WMSInMain
        objInItem = New WMSInItem
        objPreItem = New WMSInPreItem
        ' Each helper object gets this object's service before use.
        objInMain.SetService(G_objService)
        objInItem.SetService(G_objService)
        objPreItem.SetService(G_objService)

        ' Both InMainDate and OrderInDate of the receipt come from the plan's OrderInDate.
        objInMain.InMainDate = dtOrderInDate
        objInMain.InMainNote = strInPreMainNote
        ' Now is the local clock. The plan's own MakingDate is not carried over.
        objInMain.MakingDate = Now
        ' MakingPersonNo and InPersonNo take the same LG_GetParaStr(101) value that the plan's
        ' commit fields use.
        objInMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objInMain.InPersonNo = G_objService.LG_GetParaStr(101)
        objInMain.DepartmentNo = strDepartmentNo
        objInMain.HBillID = lHBillID
        objInMain.OrderBillID = lOrderBillID
        objInMain.WareHouseNo = strWareHouseNo
        ' VenderNo, InMainNote and VenderName are each assigned twice below from the same source
        ' fields, so the second assignment leaves the same value.
        objInMain.VenderNo = strPreVenderNo
        objInMain.InCustomerNo = strInPreCustomerNo
        objInMain.WMSInnerType = lWMSInnerType
        ' Plan type and inner type carry over unchanged; for example, type 3 on the plan gives
        ' InMainType 3.
        objInMain.InMainType = lInPreMainType
        objInMain.InMainCode = strInPreMainCode
        objInMain.InMainNote = strInPreMainNote
        objInMain.VenderNo = strPreVenderNo
        objInMain.VenderName = strPreVenderName
        objInMain.InContractCode = strInPreContractCode
        objInMain.VenderTel = strVenderTel
        objInMain.VenderFax = strVenderFax
        objInMain.VenderEmail = strVenderEmail
        objInMain.VenderContactor = strVenderContactor
        objInMain.CustomerContactor = strCustomerContactor
        objInMain.CustomerTel = strCustomerTel
        objInMain.CustomerFax = strCustomerFax
        objInMain.CustomerEmail = strCustomerEmail
        objInMain.BuyAgentNo = strBuyAgentNo
        objInMain.BuyAgentContactor = strBuyAgentContactor
        objInMain.BuyAgentTel = strBuyAgentTel
        objInMain.BuyAgentFax = strBuyAgentFax
        objInMain.BuyAgentEmail = strBuyAgentEmail
        objInMain.BuyAgentName = strBuyAgentName
        objInMain.VenderName = strPreVenderName
        objInMain.BuyAgentContactorName = strBuyAgentContactorName
        objInMain.VenderContactorName = strVenderContactorName
        objInMain.TruckCompanyName = strTruckCompanyName
        objInMain.CustomerCode = strCustomerCode
        objInMain.TransportCode = strTransportCode
        objInMain.InMainOrder = strInPreMainOrder
        objInMain.InBarCode = strInPreBarCode
        objInMain.InvoiceCode = strInvoiceCode
        ' The fee weight is copied, but the header quantity, weight, volume, package and pallet
        ' totals are not.
        objInMain.InMainFeeWT = cInPreMainFeeWT
        objInMain.InFeeGrpNo = strInFeeGrpNo
        objInMain.InCostGrpNo = strInCostGrpNo
        objInMain.InFeePayType = lInFeePayType
        objInMain.InMainCarNum = strInPreMainCarNum
        objInMain.InMainCarType = lInPreMainCarType
        objInMain.InMainDriverName = strInPreMainDriveName
        objInMain.InMainDriverTel = strInPreMainDriveTel
        objInMain.OrderInDate = dtOrderInDate
        objInMain.InMainPOCode = strInPreMainPOCode
        strLog = ""

        ' The header must be saved before the loop, because each item conversion needs the
        ' InMainID, OrderBillID and HBillID that objInMain holds after saving. If the save fails,
        ' the function returns False and the plan is left untouched.
        If objInMain.SaveToDB(-1) Then
            ' Items are read again from the table by plan key, so item lines added or changed
            ' since the load are included.
            objRs = G_objService.DB_ExecSelectSQL("Select InPreItemID from WMSInPreItem Where InPreMainID=" & lPreInMain.ToString)
            Do While objRs.EOF = False
                ' The return value of MakeToInItem is not checked, so the loop continues through
                ' every item regardless of the outcome.
                objPreItem.MakeToInItem(objRs.Fields("InPreItemID").Value, objInMain.InMainID, objInMain.OrderBillID, objInMain.HBillID)
                objRs.MoveNext()
            Loop

            ' Marks the plan committed and links it to the new receipt in one statement.
            ' PreCommitDate uses the database server clock (GetDate()), while the receipt's
            ' MakingDate above uses the local clock (Now).
            strSql = "Update WMSInPreMain Set PreCommitFlag=1,PreCommitDate=GetDate()," & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "'," & "InMainID= " & objInMain.InMainID & " Where InPreMainID=" & lPreInMain & vbCrLf

            strLog = strSql
            ' The return value is not checked, and the method returns True once the receipt header
            ' has been saved.
            G_objService.DB_ExecUpdateSQL(strSql)
            ' Keeps the in-memory copy linked too, so SubCheckDelete on this object refuses
            ' deletion without a reload.
            lInMainID = objInMain.InMainID
            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Builds a pipe-separated summary from the in-memory fields. For example, ID 12 with no order
    ''' bill or house bill starts as "(Delete WMSInPreMain) -- IDs:12,-1,-1|".
    ''' </summary>
    Private Sub SubMakeLogDelete()
        ' Six segments are joined in order: IDs, codes, making date and person, warehouse and
        ' customer, quantities, and department.
        Dim strNewStatus As String, strLogs As String
        strLogs = ""

        strNewStatus = "(Delete WMSInPreMain) -- IDs:" & Trim$(CStr(lInPreMainID)) & "," & Trim$(CStr(lOrderBillID)) & "," & Trim$(CStr(lHBillID)) & "|"
        strLogs = strLogs & strNewStatus
        ' Trim$ and Trim both remove surrounding spaces. An empty code leaves two commas side by
        ' side, for example " InPreMainCode=A01,,|".
        strNewStatus = " InPreMainCode=" & Trim$(strInPreMainCode) & "," & Trim(strTransportCode) & "," & Trim(strCustomerCode) & "|"
        strLogs = strLogs & strNewStatus
        ' The date is concatenated with VB's default Date-to-string conversion, not the SQL format
        ' used elsewhere.
        strNewStatus = " MakingDate=" & dtMakingDate & "," & Trim$(strMakingPersonNo) & "|"
        strLogs = strLogs & strNewStatus
        strNewStatus = " Object=" & Trim$(strWareHouseNo) & "," & Trim$(strInPreCustomerNo) & "|"
        strLogs = strLogs & strNewStatus
        ' Trim on the Decimal package count turns it into text.
        strNewStatus = " PCS=" & cInPreMainQty & "," & Trim(cInPreMainPkgQty) & "|"
        strLogs = strLogs & strNewStatus
        strNewStatus = " DepNo=" & Trim$(strDepartmentNo) & "|"
        strLogs = strLogs & strNewStatus

        ' lOrderBillID and lInPreMainID are passed as the two ID arguments, in the same order
        ' MakeInPreCommit uses for its log.
        G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, "删除WMSInPreMain " & strLogs, lOrderBillID, lInPreMainID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub


    ''' <summary>
    ''' Starts a new plan from an outbound plan. The object must already be in Newed status; after
    ''' New() the status is 0, so the caller has to set ObjStatus first.
    ''' </summary>
    Public Function MakeFromOutPreMain(ByVal lOutPreMain As Integer, ByVal InPreMainType As Integer, ByVal strCustomerNo As String, Optional ByVal strWHNo As String = "") As Boolean
        Dim objPreItem As WMSOutPreItem, objOutPreMain As WMSOutPreMain
        objOutPreMain = New WMSOutPreMain
        objPreItem = New WMSOutPreItem
        objOutPreMain.SetService(G_objService)
        objPreItem.SetService(G_objService)
        ' The status check comes before the load, so when it fails, no load of the outbound plan
        ' is attempted.
        If lObjStatus <> SysObjStatusConstants.Newed Then
            strErrorMsg = "部件当前状态必须为新增状态"
            Exit Function
        ElseIf objOutPreMain.LoadFromDB(lOutPreMain) = False Then
            ' The outbound object's message replaces this object's message.
            strErrorMsg = objOutPreMain.ErrorMessage
            Exit Function
        End If

        ' Inside this method, InPreMainType names the parameter, not the property of the same
        ' name. Fields are written directly, so ChangeObjStatus is not triggered.
        lInPreMainType = InPreMainType
        ' The making date uses the local clock, and the making person comes from
        ' LG_GetParaStr(101), the same call the commit paths use.
        dtMakingDate = Now
        strMakingPersonNo = G_objService.LG_GetParaStr(101)
        strDepartmentNo = G_objService.LG_GetParaStr(100)
        ' A warehouse number passed in wins; otherwise it comes from LG_GetParaStr(110).
        If strWHNo.Length > 0 Then
            strWareHouseNo = strWHNo
        Else
            strWareHouseNo = G_objService.LG_GetParaStr(110)
        End If
        ' The customer number is taken from the argument as given. Nothing here rejects an empty
        ' value, although the commit methods later require one.
        strInPreCustomerNo = strCustomerNo
        ' Returns True once these fields are set. Nothing is written to the database, and no
        ' numbers are generated here.
        MakeFromOutPreMain = True

    End Function

    ''' <summary>
    ''' Updates the database row only. Reload with LoadFromDB to see the new totals in memory.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' Works only by key: this object's loaded fields are ignored, and no error message is set
        ' on any path.
        Dim objPreMain As WMSInPreMain, strSql As String
        objPreMain = New WMSInPreMain
        objPreMain.SetService(G_objService)
        ' The plan is loaded into a separate object only to confirm the row exists. This object's
        ' own fields are not refreshed by the update.
        If objPreMain.LoadFromDB(lKeyID) = True Then
            strSql = ""
            ' Recomputes the header totals from the item lines using correlated subqueries in
            ' T-SQL. For example, items with quantities 3 and 7 give InPreMainQty 10. ISNULL only
            ' covers NULL item values. When the plan has no items, each SUM runs over zero rows
            ' and returns NULL, so the totals are written as NULL.
            strSql = "Update WMSInPreMain Set InPreMainQty=(Select SUM(ISNULL(InPreItemQty, 0)) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSql = strSql & "InPreMainVol=(Select SUM(ISNULL(InPreItemTolVol, 0)) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSql = strSql & "InPreMainWT=(Select SUM(ISNULL(InPreItemTolWT, 0)) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID),"
            strSql = strSql & "InPreMainPkgQty=(Select SUM(ISNULL(InPrePackageQty, 0)) From WMSInPreItem Where WMSInPreItem.InPreMainID=WMSInPreMain.InPreMainID) Where WMSInPreMain.InPreMainID=" & lKeyID
            ' The update result is not checked, and the Sub has no return value to report it.
            G_objService.DB_ExecUpdateSQL(strSql)
            If objPreMain.OrderBillID > 0 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges goods lines of one plan that share all twelve key columns into a single line and logs
    ''' each merge. It returns True only if at least one merge statement succeeded.
    ''' </summary>
    Public Function MakeCombineItem(ByVal lKeyID As Integer) As Boolean
        Dim bRet As Boolean, strSql As String
        Dim objRs As ADODB.Recordset
        Dim objInPreItem As WMSInPreItem
        Dim strPreItemCompKey As String

        ' bRet is the function result. It turns True on the first successful merge and stays True.
        bRet = False
        ' The link fields are read straight from the table, so this check does not depend on what
        ' this object has loaded.
        strSql = "Select InMainID,OrderBillID From WMSInPreMain where WMSInPreMain.InPreMainID=" & lKeyID
        objRs = G_objService.DB_ExecSelectSQL(strSql)
        If objRs.EOF = False Then
            ' InMainID greater than 0 counts as already turned into an actual receipt, the same
            ' test MakeToInMain uses. Merging is refused then, so the actual receipt's lines and
            ' the plan's lines stay in step.
            If G_objService.SB_MyVal(objRs.Fields("InMainID").Value) > 0 Then
                MakeCombineItem = False
                strErrorMsg = "此入库计划已实际入库，不可合并货物信息!"
                Exit Function
            End If
        Else
            ' A missing plan ends the method here, before any item is read.
            MakeCombineItem = False
            strErrorMsg = "此入库计划不存在!"
            Exit Function
        End If

        ' objInPreItem only holds the last kept row's values. Only its properties are set and read
        ' here, and SetService is not called on it. For the first row it compares against the
        ' values a new WMSInPreItem starts with.
        objInPreItem = New WMSInPreItem
        ' The ORDER BY column list must stay the same as the comparison in the loop. Without this
        ' ordering, equal rows would not be adjacent and would not be merged.
        strSql = "Select * from WMSInPreItem Where InPreMainID=" & lKeyID & " Order By InPreItemCargoNo,InPreItemStyleNo,InPreItemCodeNo,InPreItemMatch1No,InPreItemMatch2No,InPreItemMatch3No,InPreItemMatch4No,InPreItemMatch5No,InPreItemMatch6No,InPreItemMatch7No,InPreItemMatch1Type,InPreItemMatch2Type"
        objRs = G_objService.DB_ExecSelectSQL(strSql)
        Do While Not objRs.EOF
            ' Rows arrive sorted by the same twelve key columns that are compared here, so
            ' duplicates sit next to each other. Each row is matched only against the last kept
            ' row held in objInPreItem, not against every earlier row.
            If G_objService.SB_MyTrim(objRs.Fields("InPreItemCargoNo").Value) = objInPreItem.InPreItemCargoNo And G_objService.SB_MyTrim(objRs.Fields("InPreItemStyleNo").Value) = objInPreItem.InPreItemStyleNo And G_objService.SB_MyTrim(objRs.Fields("InPreItemCodeNo").Value) = objInPreItem.InPreItemCodeNo And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch1No").Value) = objInPreItem.InPreItemMatch1No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch2No").Value) = objInPreItem.InPreItemMatch2No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch3No").Value) = objInPreItem.InPreItemMatch3No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch4No").Value) = objInPreItem.InPreItemMatch4No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch5No").Value) = objInPreItem.InPreItemMatch5No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch6No").Value) = objInPreItem.InPreItemMatch6No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch7No").Value) = objInPreItem.InPreItemMatch7No And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch1Type").Value) = objInPreItem.InPreItemMatch1Type And G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch2Type").Value) = objInPreItem.InPreItemMatch2Type Then
                ' Adds the duplicate row's quantity, package count, gross weight, volume, net
                ' weight and amount onto the kept row. For example, a kept row with quantity 10
                ' and a duplicate with quantity 5 leaves one row with quantity 15. The values go
                ' into the SQL as numbers read from the recordset.
                strSql = "Update WMSInPreItem Set InPreItemQty=InPreItemQty+" & G_objService.SB_MyVal(objRs.Fields("InPreItemQty").Value) & ",InPrePackageQty=InPrePackageQty+" & G_objService.SB_MyVal(objRs.Fields("InPrePackageQty").Value) & ",InPreItemTolWt=InPreItemTolWt+" & G_objService.SB_MyVal(objRs.Fields("InPreItemTolWt").Value) & ",InPreItemTolVol=InPreItemTolVol+" & G_objService.SB_MyVal(objRs.Fields("InPreItemTolVol").Value) & ",InPreItemNetWt=InPreItemNetWt+" & G_objService.SB_MyVal(objRs.Fields("InPreItemNetWt").Value) & ",InPreItemAmount=InPreItemAmount+" & G_objService.SB_MyVal(objRs.Fields("InPreItemAmount").Value) & " Where InPreItemID=" & objInPreItem.InPreItemID & vbCrLf
                ' The add and the delete are joined by vbCrLf and sent in one DB_ExecUpdateSQL
                ' call. If that call returns False, nothing is logged and bRet is left unchanged
                ' for this row.
                strSql = strSql & "Delete From WMSInPreItem Where InPreItemID=" & G_objService.SB_MyTrim(objRs.Fields("InPreItemID").Value) & vbCrLf
                ' The kept row in objInPreItem is not changed after a merge, so a third matching
                ' row also folds into the same kept InPreItemID. For example, rows with quantities
                ' 10, 5 and 2 end as one row with 17.
                If G_objService.DB_ExecUpdateSQL(strSql) = True Then
                    bRet = True
                    ' The log names the kept row's cargo, style and code numbers and the quantity
                    ' of the row that was folded in, not the new total.
                    strPreItemCompKey = "入库计划货物信息(InPreItem)合并！" & "品名：" & objInPreItem.InPreItemCargoNo & " 型号：" & objInPreItem.InPreItemStyleNo & " 批号：" & objInPreItem.InPreItemCodeNo & " 数量：" & G_objService.SB_MyTrim(objRs.Fields("InPreItemQty").Value) & " "
                    ' The log takes OrderBillID from the item row, not from the plan header.
                    G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, strPreItemCompKey, G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value), lKeyID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                End If
            Else
                ' A row that does not match becomes the new kept row, and later duplicates of it
                ' fold into it. The kept row's values are copied from the recordset into
                ' objInPreItem.
                objInPreItem.InPreItemID = G_objService.SB_MyVal(objRs.Fields("InPreItemID").Value)
                ' Only the ID and the twelve key values are copied, because merges add the
                ' quantities directly to the kept row in the table.
                objInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(objRs.Fields("InPreItemCargoNo").Value)
                objInPreItem.InPreItemStyleNo = G_objService.SB_MyTrim(objRs.Fields("InPreItemStyleNo").Value)
                objInPreItem.InPreItemCodeNo = G_objService.SB_MyTrim(objRs.Fields("InPreItemCodeNo").Value)
                objInPreItem.InPreItemMatch1No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch1No").Value)
                objInPreItem.InPreItemMatch2No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch2No").Value)
                objInPreItem.InPreItemMatch3No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch3No").Value)
                objInPreItem.InPreItemMatch4No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch4No").Value)
                objInPreItem.InPreItemMatch5No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch5No").Value)
                objInPreItem.InPreItemMatch6No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch6No").Value)
                objInPreItem.InPreItemMatch7No = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch7No").Value)
                objInPreItem.InPreItemMatch1Type = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch1Type").Value)
                objInPreItem.InPreItemMatch2Type = G_objService.SB_MyTrim(objRs.Fields("InPreItemMatch2Type").Value)
            End If
            objRs.MoveNext()
        Loop
        ' bRet becomes True only after a successful merge, so a plan with no duplicates, or with
        ' no lines at all, ends here with this message.
        If bRet = False Then strErrorMsg = "没有可合并的货物信息!"
        MakeCombineItem = bRet
    End Function


    ''' <summary>
    ''' Reads lInMainID from the loaded record, not from lKey, so LoadFromDB must run first.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        ' Any positive link blocks deletion, while the -1 set by ClearData and a stored 0 both
        ' pass.
        If lInMainID > 0 Then
            strErrorMsg = "此入库计划已经生成实际入库,不能删除!"
            Return False
        End If
        Return (True)
    End Function

End Class
