' Holds one row of the WMSOutMain outbound-order table in memory and moves it to and from the
' database through G_objService, which SetService must set before any load, delete or SQL build.
' Each column has a private field and a property. When a setter really changes a value,
' ChangeObjStatus turns a loaded object into a modified one, while LoadFromDB, ClearData and
' Delete set the status directly. LoadFromDB reads a row through LoadDataFromDB, GetInsertSQL and
' GetUpdateSQL turn the fields back into statement text, and Delete removes an order with its
' items and detaches linked rows before logging it from the fields still loaded. Other members
' rebuild header totals from the items, copy an order into a new inbound pre-order, and price
' stored stock against tiered storage-fee rules. Error text is collected in strErrorMsg and read
' through ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' Business object for one WMSOutMain row. lObjStatus tracks New, Load and Modify, and every
''' database call goes through G_objService, which SetService sets.
''' </summary>
Partial Public Class WMSOutMain
    Inherits SysBaseCargo
    ''' <summary>
    ''' Starts as New. LoadFromDB sets Load after a successful read, and ChangeObjStatus turns Load
    ''' into Modify on the first real change. ClearData, a failed load and a successful Delete all
    ''' put it back to New. A loaded order whose OutMainType goes from 3 to 5 therefore reads Modify
    ''' until it is reloaded or cleared.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.Status_New
    ''' <summary>
    ''' Collects the text behind ErrorMessage. The error handlers append to it with &amp;=, while
    ''' validation paths overwrite it, and ClearData does not reset it. After several failures it
    ''' can therefore hold the text of more than one call.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Row key, where -1 means the object holds no row. ClearData sets -1, after which LoadFromDB
    ''' with no argument returns False and GetUpdateSQL targets OutMainID=-1. GetInsertSQL leaves
    ''' this column out, so a new row's id is not taken from this field.
    ''' </summary>
    Private lOutMainID As Integer
    ''' <summary>
    ''' Each field below holds the WMSOutMain column whose name follows the type prefix: l for
    ''' Integer, str for String, dt for Date and c for Decimal. LoadDataFromDB, GetUpdateSQL,
    ''' GetInsertSQL and ClearData each list every one of them, so a new column needs a matching
    ''' line in all four places.
    ''' </summary>
    Private lOutMainType As Integer
    Private strOutMainCode As String
    Private dtOutMainDate As Date
    Private strOutMainTime As String
    Private cOutMainQuantity As Decimal
    Private lOutMainStatus As Integer
    Private strOutMainNote As String
    Private strOutPersonNo As String
    ''' <summary>
    ''' DeparmentNo and DepartmentNo, further down, are two separate columns with separate fields
    ''' and properties. Each is loaded, cleared and saved on its own, so a change to one never
    ''' reaches the other.
    ''' </summary>
    Private strDeparmentNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    Private strCommitPersonNo As String
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String
    Private strBuyerNo As String
    Private strOutCustomerNo As String
    Private strWareHouseNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' SubSetFlowNo fills this from the service's flow-number generator, but only while it is
    ''' empty. It fills strOutBarCode the same way, using a different generator code.
    ''' </summary>
    Private strOutMainFlowNo As String
    Private cOutMainPkgQty As Decimal
    Private cOutMainWT As Decimal
    Private cOutMainVol As Decimal
    Private strSendAddr As String
    Private strOutContractCode As String
    Private strVenderNo As String
    Private strVenderContactor As String
    Private strVenderTel As String
    Private strVenderFax As String
    Private strVenderEmail As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    ''' <summary>
    ''' ClearData sets this to -1. Delete runs the order-bill check only when the loaded copy's
    ''' value is above 0. The delete log writes the value both inside its text and as a separate
    ''' argument.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strOutMainDriveName As String
    Private strOutMainDriveTel As String
    Private strOutMainCarNum As String
    Private lOutMainCarType As Integer
    Private strBuyAgentNo As String
    Private strBuyAgentContactor As String
    Private strBuyAgentTel As String
    Private strBuyAgentFax As String
    Private strBuyAgentEmail As String
    Private strBuyerName As String
    Private strVenderContactorName As String
    Private strBuyAgentName As String
    Private strBuyAgentContactorName As String
    Private strTruckCompanyName As String
    Private strCustomerCode As String
    Private strTransportCode As String
    ''' <summary>
    ''' Loaded and saved like the other columns, but its property setter skips ChangeObjStatus.
    ''' Changing only this value leaves a loaded object in Load status, so a caller that relies on
    ''' Modify to trigger a save will not see the change.
    ''' </summary>
    Private lOutOrderBillID As Integer
    Private strOutMainOrder As String
    Private strOutBarCode As String
    Private strInvoiceCode As String
    Private lWMSInnerType As Integer
    Private cOutMainFeeWT As Decimal
    Private lOutMainPalletCount As Integer
    Private strOutFeeGrpNo As String
    Private lOutFeePayType As Integer

    ''' <summary>
    ''' The new object is cleared at once, so it starts with id -1, status New, empty strings and
    ''' 1900-01-01 dates. G_objService is not set here, so SetService has to be called before any
    ''' method that touches the database.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the service only when it is connected. Otherwise it returns False and the current
    ''' service stays.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            ' Every database method of this object uses this one service, so replacing it
            ' redirects all later loads, deletes, totals and SQL formatting. The helper objects
            ' that Delete, MakeToInPreMain and SubCacuAvgPri create are handed this same service.
            G_objService = objSvc
            Return True
        Else
            ' A disconnected service is refused. A caller that ignores the False keeps working
            ' with whatever service was set before, which on a fresh object is none.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller set any status directly. Setting Load makes the next real change produce
    ''' Modify. Setting New or Modify makes later setters leave the status as it is.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Sets the status directly, without going through ChangeObjStatus.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Read this after a method returns False. Because the error handlers append, the text can also
    ''' carry messages from earlier failures on the same object.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Setting the id does not mark the object as modified.
    ''' </summary>
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            lOutMainID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every property from here on follows one pattern: the setter compares the new value with the
    ''' field, and only when they differ does it store the value and call ChangeObjStatus. Setting
    ''' OutMainType from 3 to 3 on a loaded object leaves the status at Load; setting it to 4 moves
    ''' it to Modify.
    ''' </summary>
    Public Property OutMainType() As Integer
        Get
            OutMainType = lOutMainType
        End Get
        Set(ByVal Value As Integer)
            If lOutMainType <> Value Then
                lOutMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainCode() As String
        Get
            Return strOutMainCode
        End Get
        Set(ByVal Value As String)
            ' Setters mark a change only when the value really differs. For strings, VB treats
            ' Nothing and "" as equal, so swapping one for the other is not a change.
            If strOutMainCode <> Value Then
                strOutMainCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date comparison includes the time of day. The same calendar day with a different time counts
    ''' as a change and marks a loaded object modified.
    ''' </summary>
    Public Property OutMainDate() As Date
        Get
            Return dtOutMainDate
        End Get
        Set(ByVal Value As Date)
            If dtOutMainDate <> Value Then
                dtOutMainDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' OutMainTime is a separate text column and is not derived from OutMainDate. Changing one
    ''' never touches the other.
    ''' </summary>
    Public Property OutMainTime() As String
        Get
            Return strOutMainTime
        End Get
        Set(ByVal Value As String)
            If strOutMainTime <> Value Then
                strOutMainTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckTotal recomputes this column and the package, weight and volume totals in the database
    ''' from the items, but it does not update these fields, so the new totals appear only after a
    ''' reload. Decimal equality ignores trailing zeros, so setting 1.00 over 1.0 is not a change.
    ''' </summary>
    Public Property OutMainQuantity() As Decimal
        Get
            Return cOutMainQuantity
        End Get
        Set(ByVal Value As Decimal)
            If cOutMainQuantity <> Value Then
                cOutMainQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeToInPreMain copies this into InPreMainStatus of the inbound pre-order it builds. Delete
    ''' does not change this value; the status Delete sets belongs to the linked WMSOutPreMain row.
    ''' </summary>
    Public Property OutMainStatus() As Integer
        Get
            Return lOutMainStatus
        End Get
        Set(ByVal Value As Integer)
            If lOutMainStatus <> Value Then
                lOutMainStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainNote() As String
        Get
            Return strOutMainNote
        End Get
        Set(ByVal Value As String)
            If strOutMainNote <> Value Then
                strOutMainNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPersonNo() As String
        Get
            Return strOutPersonNo
        End Get
        Set(ByVal Value As String)
            If strOutPersonNo <> Value Then
                strOutPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeparmentNo() As String
        Get
            Return strDeparmentNo
        End Get
        Set(ByVal Value As String)
            If strDeparmentNo <> Value Then
                strDeparmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The commit and confirm flags, dates and person numbers are independent fields. Setting a
    ''' flag fills neither the date nor the person number.
    ''' </summary>
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' After ClearData this is 1900-01-01, and GetUpdateSQL and GetInsertSQL write that value as a
    ''' literal just as they would a real date.
    ''' </summary>
    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyerNo() As String
        Get
            Return strBuyerNo
        End Get
        Set(ByVal Value As String)
            If strBuyerNo <> Value Then
                strBuyerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeToInPreMain copies this into InPreCustomerNo of the new pre-order. The delete log also
    ''' prints it next to the warehouse.
    ''' </summary>
    Public Property OutCustomerNo() As String
        Get
            Return strOutCustomerNo
        End Get
        Set(ByVal Value As String)
            If strOutCustomerNo <> Value Then
                strOutCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeToInPreMain copies this unchanged into the new pre-order, and the delete log writes it.
    ''' </summary>
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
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
            Return strMakingPersonNo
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
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this back to an empty string lets SubSetFlowNo generate a fresh number on its next
    ''' call.
    ''' </summary>
    Public Property OutMainFlowNo() As String
        Get
            Return strOutMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strOutMainFlowNo <> Value Then
                strOutMainFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckTotalSQL overwrites this column in the database with the sum of OutPackageQty over the
    ''' items. MakeToInPreMain copies the in-memory value into InPreMainPkgQty.
    ''' </summary>
    Public Property OutMainPkgQty() As Decimal
        Get
            Return cOutMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutMainPkgQty <> Value Then
                cOutMainPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainWT() As Decimal
        Get
            Return cOutMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cOutMainWT <> Value Then
                cOutMainWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainVol() As Decimal
        Get
            Return cOutMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cOutMainVol <> Value Then
                cOutMainVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendAddr() As String
        Get
            Return strSendAddr
        End Get
        Set(ByVal Value As String)
            If strSendAddr <> Value Then
                strSendAddr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutContractCode() As String
        Get
            Return strOutContractCode
        End Get
        Set(ByVal Value As String)
            If strOutContractCode <> Value Then
                strOutContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderNo() As String
        Get
            Return strVenderNo
        End Get
        Set(ByVal Value As String)
            If strVenderNo <> Value Then
                strVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderContactor() As String
        Get
            Return strVenderContactor
        End Get
        Set(ByVal Value As String)
            If strVenderContactor <> Value Then
                strVenderContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderTel() As String
        Get
            Return strVenderTel
        End Get
        Set(ByVal Value As String)
            If strVenderTel <> Value Then
                strVenderTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderFax() As String
        Get
            Return strVenderFax
        End Get
        Set(ByVal Value As String)
            If strVenderFax <> Value Then
                strVenderFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderEmail() As String
        Get
            Return strVenderEmail
        End Get
        Set(ByVal Value As String)
            If strVenderEmail <> Value Then
                strVenderEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerContactor() As String
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerTel() As String
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerFax() As String
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerEmail() As String
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to -1, like the order bill id. The delete log prints it right after the
    ''' order bill id.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainDriveName() As String
        Get
            Return strOutMainDriveName
        End Get
        Set(ByVal Value As String)
            If strOutMainDriveName <> Value Then
                strOutMainDriveName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainDriveTel() As String
        Get
            Return strOutMainDriveTel
        End Get
        Set(ByVal Value As String)
            If strOutMainDriveTel <> Value Then
                strOutMainDriveTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainCarNum() As String
        Get
            Return strOutMainCarNum
        End Get
        Set(ByVal Value As String)
            If strOutMainCarNum <> Value Then
                strOutMainCarNum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainCarType() As Integer
        Get
            Return lOutMainCarType
        End Get
        Set(ByVal Value As Integer)
            If lOutMainCarType <> Value Then
                lOutMainCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentNo() As String
        Get
            Return strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            If strBuyAgentNo <> Value Then
                strBuyAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentContactor() As String
        Get
            Return strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactor <> Value Then
                strBuyAgentContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentTel() As String
        Get
            Return strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If strBuyAgentTel <> Value Then
                strBuyAgentTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentFax() As String
        Get
            Return strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If strBuyAgentFax <> Value Then
                strBuyAgentFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentEmail() As String
        Get
            Return strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If strBuyAgentEmail <> Value Then
                strBuyAgentEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyerName() As String
        Get
            Return strBuyerName
        End Get
        Set(ByVal Value As String)
            If strBuyerName <> Value Then
                strBuyerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderContactorName() As String
        Get
            Return strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If strVenderContactorName <> Value Then
                strVenderContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentName() As String
        Get
            Return strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentName <> Value Then
                strBuyAgentName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentContactorName() As String
        Get
            Return strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactorName <> Value Then
                strBuyAgentContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyName() As String
        Get
            Return strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyName <> Value Then
                strTruckCompanyName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CustomerCode and TransportCode, just below, are both printed in the delete log.
    ''' MakeToInPreMain also copies TransportCode into the new pre-order.
    ''' </summary>
    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransportCode() As String
        Get
            Return strTransportCode
        End Get
        Set(ByVal Value As String)
            If strTransportCode <> Value Then
                strTransportCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with OutMainID, setting this does not mark the object as modified.
    ''' </summary>
    Public Property OutOrderBillID() As Integer
        Get
            Return lOutOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOutOrderBillID = Value
        End Set
    End Property

    Public Property OutMainOrder() As String
        Get
            Return strOutMainOrder
        End Get
        Set(ByVal Value As String)
            If strOutMainOrder <> Value Then
                strOutMainOrder = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SubSetFlowNo generates this when it is empty, using a different generator code from the one
    ''' for the flow number.
    ''' </summary>
    Public Property OutBarCode() As String
        Get
            Return strOutBarCode
        End Get
        Set(ByVal Value As String)
            If strOutBarCode <> Value Then
                strOutBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeToInPreMain copies this to WMSInnerType of the new pre-order.
    ''' </summary>
    Public Property WMSInnerType() As Integer
        Get
            Return lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If lWMSInnerType <> Value Then
                lWMSInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainFeeWT() As Decimal
        Get
            Return cOutMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            If cOutMainFeeWT <> Value Then
                cOutMainFeeWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckTotalSQL rewrites this column only while the pallet system parameter is above 0.
    ''' Otherwise the stored count keeps whatever value was last saved.
    ''' </summary>
    Public Property OutMainPalletCount() As Integer
        Get
            Return lOutMainPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lOutMainPalletCount <> Value Then
                lOutMainPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every text field, this passes through SB_FormatSQLString and is placed between single
    ''' quotes in both SQL builders.
    ''' </summary>
    Public Property OutFeeGrpNo() As String
        Get
            Return strOutFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strOutFeeGrpNo <> Value Then
                strOutFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutFeePayType() As Integer
        Get
            Return lOutFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lOutFeePayType <> Value Then
                lOutFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads order lKey, or the current id when lKey is negative. On success the id is set and the
    ''' status becomes Load. On any failure the object is cleared to a new, empty order.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean
        ' Any runtime error from here on ends at EH and is handled like a failed load. This
        ' includes calling the service when SetService was never called.
        On Error GoTo EH
        ' Calling LoadFromDB with no argument reloads the current row. With id 57 loaded, lKey
        ' becomes 57.
        If lKey < 0 Then lKey = lOutMainID
        ' The key is still negative, as on a new object with id -1, so this returns False with no
        ' message.
        If lKey < 0 Then Return False
        bResult = False
        ' A disconnected service skips the read and ends at EH with the connection message.
        If G_objService.DB_IsConnect() Then
            ' The id is copied only after the read succeeds. A missing row sends control to EH,
            ' where ClearData sets the id to -1.
            If LoadDataFromDB(lKey) Then
                lOutMainID = lKey
                bResult = True
            Else
                GoTo EH
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH
        End If
        ' Reached only on success, so Load is set after both the fields and the id hold the row.
        ' From now on, any setter that changes a value marks the object Modify.
        lObjStatus = SysObjStatusConstants.Status_Load
        Return bResult
EH:
        ' ClearData also resets the id to -1 and the status to New, so a failed load keeps nothing
        ' of the previous order.
        ClearData(False)
        ' The message is appended, so text from earlier failures on this object stays in
        ' ErrorMessage.
        strErrorMsg &= ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Deletes outbound order lKey with its items and detaches the linked pre-order, fee and sales
    ''' rows. It then rechecks the order bill, recalculates average prices when the system parameter
    ''' is on, and writes the delete log. A non-empty strDeleteNote is logged as a second entry.
    ''' </summary>
    Public Function Delete(ByVal lKey As Integer, Optional ByVal strDeleteNote As String = "") As Boolean
        Dim bResult As Boolean
        Dim strSQL, strNodeDesInfo As String
        Dim strSvcOrderFee As String
        Dim strWMSOpOutSale As String
        Dim lOutPreMainID As Integer

        strNodeDesInfo = ""
        On Error GoTo EH
        ' A negative key falls back to the loaded id. A key of 0 gets past this point, but
        ' SubCheckDelete rejects it.
        If lKey < 0 Then lKey = lOutMainID
        ' A negative key has already fallen back to lOutMainID, so this only stops a call on an
        ' object that holds no row and has id -1.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bResult = False
        ' Every database step below needs the connection. Without it the function ends at EH with
        ' the connection message, and nothing is deleted.
        If G_objService.DB_IsConnect() Then

            ' A separate copy is loaded so that OrderBillID is still at hand for the bill check
            ' after the row is gone. A failed load stops the delete before anything changes.
            Dim objWMSOutMain As New WMSOutMain
            objWMSOutMain.SetService(G_objService)
            If Not objWMSOutMain.LoadFromDB(lKey) Then
                strErrorMsg = "装载数据错误!" & objWMSOutMain.ErrorMessage
                Return False
            End If

            ' These checks run before any row changes. SubCheckDelete loads this object when
            ' needed, and SubDeleteSubItems removes the items one by one. Items deleted before a
            ' failing one stay deleted, and the function returns False with the helper's message.
            If Not SubCheckDelete(lKey) Then Exit Function
            If Not SubDeleteSubItems(lKey) Then Exit Function

            ' The value stays -1 when no pre-order points at this order, and the price
            ' recalculation and the log then receive -1.
            lOutPreMainID = -1
            ' The pre-order id must be read before the next update, which sets OutMainID to -1 and
            ' breaks the link. The id is needed afterwards for the price recalculation and the
            ' log.
            Dim oRecMain As Recordset = G_objService.DB_ExecSelectSQL("Select OutPreMainID From WMSOutPreMain Where OutMainID=" & lKey, False)
            ' If more than one pre-order carries this OutMainID, only the first row's id is kept,
            ' while the update below unlinks all of them.
            If Not oRecMain.EOF Then
                lOutPreMainID = G_objService.SB_MyVal(oRecMain.Fields("OutPreMainID").Value)
            End If
            ' The linked pre-order gets status 1 and is unlinked before the header row is deleted.
            G_objService.DB_ExecUpdateSQL("Update WMSOutPreMain set OutPreMainStatus=1,OutMainID=-1 where OutMainID='" & lKey & "'", False)

            strSQL = "Delete From WMSOutMain Where OutMainID= " & lKey
            ' Only this delete decides the result. The detaching updates, the bill check, the
            ' price recalculation and the log below do not change it.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Fee and sales rows are kept but detached by setting OutMainID to -1. Both
                ' statements go to the database in one batch.
                strSvcOrderFee = "Update SvcOrderFee Set OutMainID=-1 Where OutMainID=" & lKey & vbCrLf
                strSQL = strSvcOrderFee
                strWMSOpOutSale = "Update WMSOpOutSale Set OutMainID=-1 Where OutMainID=" & lKey & vbCrLf
                strSQL = strSQL & strWMSOpOutSale
                ' The result of this batch is ignored, because the header has already been deleted
                ' at this point.
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' The status goes to New straight away, even though the fields still hold the
                ' deleted order for the log that follows.
                Me.lObjStatus = SysObjStatusConstants.Status_New
                bResult = True
                ' The bill check reads OrderBillID from the separate copy loaded at the start, not
                ' from this object. An order whose bill id is 0 or -1 skips the check.
                If objWMSOutMain.OrderBillID > 0 Then
                    Dim objFunMain As New WMSFunMain
                    objFunMain.SetService(G_objService)
                    objFunMain.MakeCheckOBLOut(0, objWMSOutMain.OrderBillID)
                End If
                ' The parameter value passes through SB_MyVal, and only a value above 0 switches
                ' the recalculation on. When it is off, the averages for the pre-order's cargo
                ' numbers are left alone.
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysParameterConst._21041_CacuAvgPriFlag)) > 0 Then
                    SubCacuAvgPri(lOutPreMainID)
                End If
                ' The log reads this object's loaded fields, so it has to run before ClearData
                ' below.
                SubMakeLogDelete(lOutPreMainID, strDeleteNote)
            Else
                strErrorMsg = "删除数据错误!"
                GoTo EH
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH
        End If
        ' After a delete the object is emptied, with id -1 and status New.
        ClearData(False)
        Return bResult
' Reached when the connection is missing, the header delete fails or a runtime error occurs. The
' fields are not cleared here, so after a failed delete the object can still hold the order
' SubCheckDelete loaded. Items already removed and the pre-order unlink stay as they are.
EH:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the items of order lKey through WMSOutItem.Delete, reusing one object for every row.
    ''' It stops at the first failure, copies that message and writes a debug entry.
    ''' </summary>
    Private Function SubDeleteSubItems(ByVal lKey As Integer) As Boolean
        ' One WMSOutItem is created and given the shared service once, then reused for every item
        ' row.
        Dim objItem As New WMSOutItem
        objItem.SetService(G_objService)
        Dim oRec As Recordset = G_objService.DB_ExecSelectSQL("Select OutItemID from WMSOutItem Where OutMainID=" & lKey, False)
        ' An order with no items skips the loop and returns True, so Delete goes on to the header.
        While Not oRec.EOF
            If Not objItem.Delete(oRec.Fields("OutItemID").Value) Then
                strErrorMsg = objItem.ErrorMessage
                ' The debug entry repeats the item id and the item's message, so the failing row
                ' can still be identified after the call returns.
                G_objService.Sys_WriteDebug("Delete_WMSOutMain_DeleteSubItems", "OutItemID=" & oRec.Fields("OutItemID").Value & "  " & objItem.ErrorMessage)
                Return False
            End If
            oRec.MoveNext()
        End While
        Return True
    End Function

    ''' <summary>
    ''' Reads one WMSOutMain row into the fields and returns False when there is no row. It does not
    ''' set lOutMainID or the status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        On Error GoTo EH
        ' SELECT * returns every column. Each name read with Fields below must exist in that
        ' result; otherwise ADO raises an error and EH returns False.
        strSQL = "Select * From WMSOutMain Where OutMainID = " & lKey
        Dim oRec As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' With no row, the recordset is closed and False is returned with the fields untouched.
        ' LoadFromDB then clears them.
        If oRec.EOF Then
            LoadDataFromDB = False
            oRec.Close()
            Exit Function
        End If
        ' The return value is set before the reads. A failure on any column therefore goes to EH,
        ' which returns False even though some fields may already hold values from the new row.
        LoadDataFromDB = True
        ' Numbers pass through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate, so
        ' each field is converted to its own type whatever the column returns. The integer and
        ' decimal fields share SB_MyVal.
        lOutMainType = G_objService.SB_MyVal(oRec.Fields("OutMainType").Value)
        strOutMainCode = G_objService.SB_MyTrim(oRec.Fields("OutMainCode").Value)
        dtOutMainDate = G_objService.DB_MyDate(oRec.Fields("OutMainDate").Value)
        strOutMainTime = G_objService.SB_MyTrim(oRec.Fields("OutMainTime").Value)
        cOutMainQuantity = G_objService.SB_MyVal(oRec.Fields("OutMainQuantity").Value)
        lOutMainStatus = G_objService.SB_MyVal(oRec.Fields("OutMainStatus").Value)
        strOutMainNote = G_objService.SB_MyTrim(oRec.Fields("OutMainNote").Value)
        strOutPersonNo = G_objService.SB_MyTrim(oRec.Fields("OutPersonNo").Value)
        strDeparmentNo = G_objService.SB_MyTrim(oRec.Fields("DeparmentNo").Value)
        lCommitFlag = G_objService.SB_MyVal(oRec.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(oRec.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(oRec.Fields("CommitPersonNo").Value)
        lConfirmFlag = G_objService.SB_MyVal(oRec.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(oRec.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(oRec.Fields("ConfirmPersonNo").Value)
        strBuyerNo = G_objService.SB_MyTrim(oRec.Fields("BuyerNo").Value)
        strOutCustomerNo = G_objService.SB_MyTrim(oRec.Fields("OutCustomerNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(oRec.Fields("WareHouseNo").Value)
        dtMakingDate = G_objService.DB_MyDate(oRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(oRec.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(oRec.Fields("DepartmentNo").Value)
        strOutMainFlowNo = G_objService.SB_MyTrim(oRec.Fields("OutMainFlowNo").Value)
        cOutMainPkgQty = G_objService.SB_MyVal(oRec.Fields("OutMainPkgQty").Value)
        cOutMainWT = G_objService.SB_MyVal(oRec.Fields("OutMainWT").Value)
        cOutMainVol = G_objService.SB_MyVal(oRec.Fields("OutMainVol").Value)
        strSendAddr = G_objService.SB_MyTrim(oRec.Fields("SendAddr").Value)
        strOutContractCode = G_objService.SB_MyTrim(oRec.Fields("OutContractCode").Value)
        strVenderNo = G_objService.SB_MyTrim(oRec.Fields("VenderNo").Value)
        strVenderContactor = G_objService.SB_MyTrim(oRec.Fields("VenderContactor").Value)
        strVenderTel = G_objService.SB_MyTrim(oRec.Fields("VenderTel").Value)
        strVenderFax = G_objService.SB_MyTrim(oRec.Fields("VenderFax").Value)
        strVenderEmail = G_objService.SB_MyTrim(oRec.Fields("VenderEmail").Value)
        strCustomerContactor = G_objService.SB_MyTrim(oRec.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(oRec.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(oRec.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(oRec.Fields("CustomerEmail").Value)
        lOrderBillID = G_objService.SB_MyVal(oRec.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(oRec.Fields("HBillID").Value)
        strOutMainDriveName = G_objService.SB_MyTrim(oRec.Fields("OutMainDriveName").Value)
        strOutMainDriveTel = G_objService.SB_MyTrim(oRec.Fields("OutMainDriveTel").Value)
        strOutMainCarNum = G_objService.SB_MyTrim(oRec.Fields("OutMainCarNum").Value)
        lOutMainCarType = G_objService.SB_MyVal(oRec.Fields("OutMainCarType").Value)
        strBuyAgentNo = G_objService.SB_MyTrim(oRec.Fields("BuyAgentNo").Value)
        strBuyAgentContactor = G_objService.SB_MyTrim(oRec.Fields("BuyAgentContactor").Value)
        strBuyAgentTel = G_objService.SB_MyTrim(oRec.Fields("BuyAgentTel").Value)
        strBuyAgentFax = G_objService.SB_MyTrim(oRec.Fields("BuyAgentFax").Value)
        strBuyAgentEmail = G_objService.SB_MyTrim(oRec.Fields("BuyAgentEmail").Value)
        strBuyerName = G_objService.SB_MyTrim(oRec.Fields("BuyerName").Value)
        strVenderContactorName = G_objService.SB_MyTrim(oRec.Fields("VenderContactorName").Value)
        strBuyAgentName = G_objService.SB_MyTrim(oRec.Fields("BuyAgentName").Value)
        strBuyAgentContactorName = G_objService.SB_MyTrim(oRec.Fields("BuyAgentContactorName").Value)
        strTruckCompanyName = G_objService.SB_MyTrim(oRec.Fields("TruckCompanyName").Value)
        strCustomerCode = G_objService.SB_MyTrim(oRec.Fields("CustomerCode").Value)
        strTransportCode = G_objService.SB_MyTrim(oRec.Fields("TransportCode").Value)
        ' Read here like every other column, although its setter never marks a change.
        lOutOrderBillID = G_objService.SB_MyVal(oRec.Fields("OutOrderBillID").Value)
        strOutMainOrder = G_objService.SB_MyTrim(oRec.Fields("OutMainOrder").Value)
        strOutBarCode = G_objService.SB_MyTrim(oRec.Fields("OutBarCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(oRec.Fields("InvoiceCode").Value)
        lWMSInnerType = G_objService.SB_MyVal(oRec.Fields("WMSInnerType").Value)
        cOutMainFeeWT = G_objService.SB_MyVal(oRec.Fields("OutMainFeeWT").Value)
        lOutMainPalletCount = G_objService.SB_MyVal(oRec.Fields("OutMainPalletCount").Value)
        strOutFeeGrpNo = G_objService.SB_MyTrim(oRec.Fields("OutFeeGrpNo").Value)
        lOutFeePayType = G_objService.SB_MyVal(oRec.Fields("OutFeePayType").Value)
        oRec.Close()
        Exit Function
EH:
        strErrorMsg &= ErrorToString()
        ' oRec is Nothing when the error happened before the SELECT returned. The close is
        ' therefore attempted only on a recordset that exists and is open.
        If Not oRec Is Nothing AndAlso oRec.State = ADODB.ObjectStateEnum.adStateOpen Then oRec.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds the UPDATE for row lOutMainID from every field. Dates are written as yyyy-MM-dd
    ''' HH:mm:ss literals.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        ' The statement lists every column, so an update rewrites all stored values with the
        ' in-memory ones, including fields the caller never touched.
        strSQL = "Update WMSOutMain Set "
        ' Numbers are placed unquoted. With lOutMainType 2 the text begins Update WMSOutMain Set
        ' OutMainType=2, and the next column follows the comma.
        strSQL = strSQL & "OutMainType=" & lOutMainType & ","
        ' Each text value passes through SB_FormatSQLString before it is wrapped in single quotes.
        ' The numeric and date columns do not use it.
        strSQL = strSQL & "OutMainCode='" & G_objService.SB_FormatSQLString(strOutMainCode) & "',"
        ' Dates use a fixed pattern, so the cleared value 1900-01-01 is written as '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "OutMainDate='" & Format(dtOutMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutMainTime='" & G_objService.SB_FormatSQLString(strOutMainTime) & "',"
        strSQL = strSQL & "OutMainQuantity=" & cOutMainQuantity & ","
        strSQL = strSQL & "OutMainStatus=" & lOutMainStatus & ","
        strSQL = strSQL & "OutMainNote='" & G_objService.SB_FormatSQLString(strOutMainNote) & "',"
        strSQL = strSQL & "OutPersonNo='" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"
        strSQL = strSQL & "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "BuyerNo='" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"
        strSQL = strSQL & "OutCustomerNo='" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OutMainFlowNo='" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        strSQL = strSQL & "OutMainPkgQty=" & cOutMainPkgQty & ","
        strSQL = strSQL & "OutMainWT=" & cOutMainWT & ","
        strSQL = strSQL & "OutMainVol=" & cOutMainVol & ","
        strSQL = strSQL & "SendAddr='" & G_objService.SB_FormatSQLString(strSendAddr) & "',"
        strSQL = strSQL & "OutContractCode='" & G_objService.SB_FormatSQLString(strOutContractCode) & "',"
        strSQL = strSQL & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OutMainDriveName='" & G_objService.SB_FormatSQLString(strOutMainDriveName) & "',"
        strSQL = strSQL & "OutMainDriveTel='" & G_objService.SB_FormatSQLString(strOutMainDriveTel) & "',"
        strSQL = strSQL & "OutMainCarNum='" & G_objService.SB_FormatSQLString(strOutMainCarNum) & "',"
        strSQL = strSQL & "OutMainCarType=" & lOutMainCarType & ","
        strSQL = strSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "BuyerName='" & G_objService.SB_FormatSQLString(strBuyerName) & "',"
        strSQL = strSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "OutOrderBillID=" & lOutOrderBillID & ","
        strSQL = strSQL & "OutMainOrder='" & G_objService.SB_FormatSQLString(strOutMainOrder) & "',"
        strSQL = strSQL & "OutBarCode='" & G_objService.SB_FormatSQLString(strOutBarCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "WMSInnerType=" & lWMSInnerType & ","
        strSQL = strSQL & "OutMainFeeWT=" & cOutMainFeeWT & ","
        strSQL = strSQL & "OutMainPalletCount=" & lOutMainPalletCount & ","
        strSQL = strSQL & "OutFeeGrpNo='" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"
        ' The last column has no trailing comma, so a column added after it needs a comma here.
        strSQL = strSQL & "OutFeePayType=" & lOutFeePayType & ""
        ' The WHERE uses the current lOutMainID, which is -1 on a cleared object.
        strSQL = strSQL & " Where OutMainID=" & lOutMainID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for a new row, with OutMainID left out of the column list. The column list
    ''' and the value list must stay in the same order. A new field has to go into both halves here,
    ''' and into GetUpdateSQL and LoadDataFromDB as well.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column names below and the values after Values( pair up by position alone.
        strSQL = "Insert Into WMSOutMain ("
        strSQL = strSQL & "OutMainType,"
        strSQL = strSQL & "OutMainCode,"
        strSQL = strSQL & "OutMainDate,"
        strSQL = strSQL & "OutMainTime,"
        strSQL = strSQL & "OutMainQuantity,"
        strSQL = strSQL & "OutMainStatus,"
        strSQL = strSQL & "OutMainNote,"
        strSQL = strSQL & "OutPersonNo,"
        strSQL = strSQL & "DeparmentNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "BuyerNo,"
        strSQL = strSQL & "OutCustomerNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OutMainFlowNo,"
        strSQL = strSQL & "OutMainPkgQty,"
        strSQL = strSQL & "OutMainWT,"
        strSQL = strSQL & "OutMainVol,"
        strSQL = strSQL & "SendAddr,"
        strSQL = strSQL & "OutContractCode,"
        strSQL = strSQL & "VenderNo,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutMainDriveName,"
        strSQL = strSQL & "OutMainDriveTel,"
        strSQL = strSQL & "OutMainCarNum,"
        strSQL = strSQL & "OutMainCarType,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "BuyerName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "OutOrderBillID,"
        strSQL = strSQL & "OutMainOrder,"
        strSQL = strSQL & "OutBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "OutMainFeeWT,"
        strSQL = strSQL & "OutMainPalletCount,"
        strSQL = strSQL & "OutFeeGrpNo,"
        strSQL = strSQL & "OutFeePayType"
        ' From here on, each value sits at the same position as its column above. The first value
        ' is OutMainType, the third OutMainDate and the fourth OutMainTime.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOutMainType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtOutMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainTime) & "',"
        strSQL = strSQL & cOutMainQuantity & ","
        strSQL = strSQL & lOutMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
        strSQL = strSQL & cOutMainPkgQty & ","
        strSQL = strSQL & cOutMainWT & ","
        strSQL = strSQL & cOutMainVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainDriveName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainDriveTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainCarNum) & "',"
        strSQL = strSQL & lOutMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & lOutOrderBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & lWMSInnerType & ","
        strSQL = strSQL & cOutMainFeeWT & ","
        strSQL = strSQL & lOutMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"
        ' The last value has no trailing comma, matching OutFeePayType as the last column name.
        strSQL = strSQL & lOutFeePayType & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to the empty state: ids -1, numbers 0, strings empty, dates 1900-01-01
    ''' and status New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' ClearData touches neither strErrorMsg nor G_objService, so earlier messages and the
        ' service survive a reset.
        lObjStatus = SysObjStatusConstants.Status_New
        ' With -1 here, LoadFromDB with no argument returns False, and Delete(-1) stops with its
        ' input message.
        lOutMainID = -1
        lOutMainType = 0
        strOutMainCode = ""
        ' The string is converted to a Date at midnight on 1900-01-01.
        dtOutMainDate = "1900-01-01"
        strOutMainTime = ""
        cOutMainQuantity = 0
        lOutMainStatus = 0
        strOutMainNote = ""
        strOutPersonNo = ""
        strDeparmentNo = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
        strBuyerNo = ""
        strOutCustomerNo = ""
        strWareHouseNo = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strDepartmentNo = ""
        strOutMainFlowNo = ""
        cOutMainPkgQty = 0
        cOutMainWT = 0
        cOutMainVol = 0
        strSendAddr = ""
        strOutContractCode = ""
        strVenderNo = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        ' The order bill, house bill and out-order bill ids reset to -1, while the other integers
        ' reset to 0. Delete's bill check skips -1 because it is not above 0.
        lOrderBillID = -1
        lHBillID = -1
        strOutMainDriveName = ""
        strOutMainDriveTel = ""
        strOutMainCarNum = ""
        lOutMainCarType = 0
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strBuyerName = ""
        strVenderContactorName = ""
        strBuyAgentName = ""
        strBuyAgentContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        lOutOrderBillID = -1
        strOutMainOrder = ""
        strOutBarCode = ""
        strInvoiceCode = ""
        lWMSInnerType = 0
        cOutMainFeeWT = 0
        lOutMainPalletCount = 0
        strOutFeeGrpNo = ""
        lOutFeePayType = 0
    End Sub

    Private Sub SetDefaultNew()
        ' The constructor uses this reset, so a new object and a cleared one start from the same
        ' values.
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only a loaded object becomes Modify on a change. A new object stays New, and a modified one
    ''' stays Modify.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Any status other than Load, including Modify, falls through unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_Load
                lObjStatus = SysObjStatusConstants.Status_Modify
            Case SysObjStatusConstants.Status_New
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing for ids of 0 or less.
    ''' </summary>
    Public Sub CheckTotal(ByVal lMyOutMainID As Integer)
        ' An id of 0 or less is ignored, and no message is set.
        If lMyOutMainID > 0 Then
            Dim strSQL As String
            strSQL = CheckTotalSQL(lMyOutMainID)
            ' The update result is ignored, and this object's fields are not refreshed.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the header quantity, package, volume and weight totals from the items of
    ''' lMyOutMainID. ISNULL(SUM(...), 0) gives an order with no items 0 rather than NULL.
    ''' </summary>
    Public Function CheckTotalSQL(ByVal lMyOutMainID As Integer) As String
        Dim strSQL As String
        ' Each total is a separate subquery over the same items. Two items with OutItemQty 3 and 5
        ' give OutMainQuantity 8; with no items, each total becomes 0.
        strSQL = "Update WMSOutMain Set OutMainQuantity=(Select ISNULL(SUM(OutItemQty), 0) From WMSOutItem Where WMSOutItem.OutMainID=" & lMyOutMainID & "),"
        strSQL = strSQL & "OutMainPkgQty=(Select ISNULL(SUM(OutPackageQty), 0) From WMSOutItem Where WMSOutItem.OutMainID=" & lMyOutMainID & "),"
        strSQL = strSQL & "OutMainVol=(Select ISNULL(SUM(OutItemTolVol), 0) From WMSOutItem Where WMSOutItem.OutMainID=" & lMyOutMainID & "),"
        strSQL = strSQL & "OutMainWT=(Select ISNULL(SUM(OutItemTolWT), 0) From WMSOutItem Where WMSOutItem.OutMainID=" & lMyOutMainID & ")"
        ' Pallets are counted only when the pallet system parameter is above 0. The count is of
        ' distinct PalletID values over the items' pallet details, so three items on two pallets
        ' give 2. Items without a matching WMSPalletDtl row are not counted.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysParameterConst._21069_PalletUseFlag)) > 0 Then
            strSQL = strSQL & ",OutMainPalletCount=(Select count(Distinct WMSPalletDtl.PalletID) from WMSOutItem,WMSPalletDtl Where WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutItem.OutMainID=" & lMyOutMainID & ")"
        End If

        ' Only the order given by lMyOutMainID is updated; the id is not taken from this object.
        strSQL = strSQL & " Where WMSOutMain.OutMainID=" & lMyOutMainID
        Return strSQL
    End Function


    ''' <summary>
    ''' Fills the flow number and the bar code only when they are empty, so existing numbers are
    ''' kept.
    ''' </summary>
    Private Sub SubSetFlowNo()
        ' Each field uses its own generator code. ClearData leaves both fields empty, so a new
        ' object gets both generated.
        If strOutMainFlowNo.Length = 0 Then strOutMainFlowNo = G_objService.FL_GenerateFlowNo(1001, "")
        If strOutBarCode.Length = 0 Then strOutBarCode = G_objService.FL_GenerateFlowNo(1013, "")
    End Sub

    ''' <summary>
    ''' Rejects keys of 0 or less. The object is reloaded unless it already holds this key in Load
    ''' status. A modified object is therefore read back from the database, so the log shows stored
    ''' values rather than unsaved edits.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        ' A key of 0 or less is rejected here, before any load or row change.
        If lKey <= 0 Then
            strErrorMsg = "lOutMainID错误!"
            Return False
        End If
        ' With status Load, id 57 and key 57, the reload is skipped. With status Modify and id 57,
        ' or with any other key, the order is reloaded. A failed reload has already cleared this
        ' object through LoadFromDB.
        If Not (lObjStatus = SysObjStatusConstants.Status_Load And lKey = lOutMainID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lOutMainID装载数据错误!"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies an outbound order into a new inbound pre-order and returns its id. It returns -1 when
    ''' the order cannot be loaded or the pre-order header is not saved. lCvtType 0 copies from the
    ''' outbound pre-items; any other value copies from the actual outbound items joined to their
    ''' inbound items.
    ''' </summary>
    Public Function MakeToInPreMain(ByVal lOutMainID As Integer, Optional ByVal lCvtType As Integer = 0) As Integer
        ' objOutPreMain is a fresh copy of the source outbound order and objOutPreItemMain the new
        ' inbound pre-order header. objInPreItem is the inbound pre-item written for each row, and
        ' objOutPreItem the source outbound pre-item used when lCvtType is 0.
        Dim objOutPreMain As WMSOutMain
        Dim objOutPreItemMain As WMSInPreMain
        Dim objInPreItem As WMSInPreItem
        Dim objOutPreItem As New WMSOutPreItem

        objOutPreMain = New WMSOutMain
        objOutPreItemMain = New WMSInPreMain
        objInPreItem = New WMSInPreItem

        ' All four helpers share this object's service, so this method needs SetService first,
        ' like every other database method.
        objOutPreMain.SetService(G_objService)
        objOutPreItemMain.SetService(G_objService)
        objInPreItem.SetService(G_objService)
        objOutPreItem.SetService(G_objService)


        ' The parameter lOutMainID hides the field of the same name, so the order passed in is
        ' converted, not the one loaded in this object.
        If objOutPreMain.LoadFromDB(lOutMainID) Then
            objOutPreItemMain.OrderBillID = objOutPreMain.OrderBillID
            objOutPreItemMain.InPreMainCode = objOutPreMain.OutMainCode
            ' The new header's pre-order, making and order-in dates are all set to the current
            ' time rather than copied from the outbound dates.
            objOutPreItemMain.InPreMainDate = Now
            ' The making person and, further down, the department come from the service's
            ' parameter store, not from the source order.
            objOutPreItemMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOutPreItemMain.MakingDate = Now
            objOutPreItemMain.OrderInDate = Now

            objOutPreItemMain.VenderContactor = objOutPreMain.VenderContactor
            objOutPreItemMain.VenderTel = objOutPreMain.VenderTel
            objOutPreItemMain.VenderFax = objOutPreMain.VenderFax
            objOutPreItemMain.VenderEmail = objOutPreMain.VenderEmail
            objOutPreItemMain.CustomerContactor = objOutPreMain.CustomerContactor
            objOutPreItemMain.CustomerTel = objOutPreMain.CustomerTel
            objOutPreItemMain.CustomerFax = objOutPreMain.CustomerFax
            objOutPreItemMain.CustomerEmail = objOutPreMain.CustomerEmail

            objOutPreItemMain.WareHouseNo = objOutPreMain.WareHouseNo

            ' Type, status, note, customer, contract, package count, transport, truck company and
            ' inner type are copied field for field from the outbound header.
            objOutPreItemMain.InPreMainType = objOutPreMain.OutMainType
            objOutPreItemMain.InPreMainStatus = objOutPreMain.OutMainStatus
            objOutPreItemMain.InPreMainNote = objOutPreMain.OutMainNote
            objOutPreItemMain.InPreCustomerNo = objOutPreMain.OutCustomerNo
            objOutPreItemMain.InPreContractCode = objOutPreMain.OutContractCode
            objOutPreItemMain.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOutPreItemMain.InPreMainPkgQty = objOutPreMain.OutMainPkgQty
            objOutPreItemMain.TransportCode = objOutPreMain.TransportCode
            objOutPreItemMain.TruckCompanyName = objOutPreMain.TruckCompanyName
            objOutPreItemMain.WMSInnerType = objOutPreMain.WMSInnerType

            ' Items are copied only after the header is saved, because each item needs
            ' InPreMainID. A failed save returns -1 with no items written.
            If objOutPreItemMain.SaveToDB Then
                If lCvtType = 0 Then
                    Dim sql As String
                    Dim rs As ADODB.Recordset
                    ' The source rows are the outbound pre-items whose OutMainID is this order.
                    sql = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutMainID=" & lOutMainID
                    rs = G_objService.DB_ExecSelectSQL(sql, False)
                    While Not rs.EOF
                        ' A pre-item that fails to load is skipped, and the loop moves on to the
                        ' next row.
                        If objOutPreItem.LoadFromDB(rs.Fields("OutPreItemID").Value) Then

                            ' One item object is reused for every row and is cleared before each
                            ' one.
                            objInPreItem.ClearData(False)
                            objInPreItem.InPreItemQty = objOutPreItem.OutPreItemQty
                            objInPreItem.InPreMainID = objOutPreItemMain.InPreMainID

                            objInPreItem.InPreItemColor = objOutPreItem.OutPreItemColor
                            objInPreItem.InPreItemCode = objOutPreItem.OutPreItemCode
                            objInPreItem.InPreItemHSCode = objOutPreItem.OutPreItemHSCode
                            objInPreItem.InPreItemCargoNo = objOutPreItem.OutPreItemCargoNo
                            objInPreItem.InPreItemStyleNo = objOutPreItem.OutPreItemStyleNo
                            objInPreItem.InPreItemCodeNo = objOutPreItem.OutPreItemCodeNo
                            objInPreItem.InPreItemMatch1No = objOutPreItem.OutPreItemMatch1No
                            objInPreItem.InPreItemMatch2No = objOutPreItem.OutPreItemMatch2No
                            objInPreItem.InPreItemMatch3No = objOutPreItem.OutPreItemMatch3No
                            objInPreItem.InPreItemMatch4No = objOutPreItem.OutPreItemMatch4No
                            objInPreItem.InPreItemMatch5No = objOutPreItem.OutPreItemMatch5No
                            objInPreItem.InPreItemMatch6No = objOutPreItem.OutPreItemMatch6No
                            objInPreItem.InPreItemMatch7No = objOutPreItem.OutPreItemMatch7No

                            objInPreItem.InPreItemCargoName = objOutPreItem.OutPreItemCargoName
                            objInPreItem.InPrePCSPerPallet = objOutPreItem.OutPreQtyPerPackage
                            objInPreItem.InPreItemLength = objOutPreItem.OutPreItemLength
                            objInPreItem.InPreItemHeight = objOutPreItem.OutPreItemHeight
                            objInPreItem.InPreItemWidth = objOutPreItem.OutPreItemWidth
                            objInPreItem.InPreItemVolumn = objOutPreItem.OutPreItemVolumn
                            objInPreItem.InPreItemWeight = objOutPreItem.OutPreItemWeight
                            objInPreItem.InPreQtyPerPackage = objOutPreItem.OutPreQtyPerPackage

                            objInPreItem.InPreItemPri = objOutPreItem.OutPreItemPri

                            objInPreItem.InPreItemAmount = objInPreItem.InPreItemPri * objInPreItem.InPrePackageQty
                            objInPreItem.InPreItemTolVol = objInPreItem.InPreItemVolumn * objInPreItem.InPrePackageQty
                            objInPreItem.InPreItemTolWt = objInPreItem.InPreItemWeight * objInPreItem.InPrePackageQty

                            ' InPreItemOut1ID keeps the id of the source outbound pre-item.
                            objInPreItem.InPreItemOut1ID = objOutPreItem.OutPreItemID
                            ' As in the other branch, the save result is not checked.
                            objInPreItem.SaveToDB()
                        End If
                        rs.MoveNext()
                    End While

                Else
                    Dim sql As String
                    Dim rs As ADODB.Recordset
                    ' WMSInItem.PackageName is aliased as PkgName because SELECT * over both
                    ' tables can return a PackageName column from each. The alias pins the inbound
                    ' item's value.
                    sql = "SELECT *,WMSInItem.PackageName as PkgName FROM WMSOutItem,WMSInItem WHERE  WMSOutItem.InItemID=WMSInItem.InItemID And WMSOutItem.OutMainID=" & lOutMainID
                    rs = G_objService.DB_ExecSelectSQL(sql, False)
                    While Not rs.EOF
                        ' Cleared before every row so that no value from the previous item carries
                        ' into the next. InPreMainID is set again right after.
                        objInPreItem.ClearData(False)
                        objInPreItem.InPreMainID = objOutPreItemMain.InPreMainID

                        ' Quantities and the price come from the outbound item, as do the cargo,
                        ' style, code and match numbers. Colour, codes, model, dimensions,
                        ' per-package figures and status come from the inbound item.
                        objInPreItem.InPreItemQty = G_objService.SB_MyVal(rs.Fields("OutItemQty").Value)
                        objInPreItem.InPrePackageQty = G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                        objInPreItem.InPreItemColor = G_objService.SB_MyTrim(rs.Fields("InItemColor").Value)
                        objInPreItem.InPreItemCode = G_objService.SB_MyTrim(rs.Fields("InItemCode").Value)
                        objInPreItem.InPreItemHSCode = G_objService.SB_MyTrim(rs.Fields("InItemHSCode").Value)
                        objInPreItem.InPreItemCargoModel = G_objService.SB_MyTrim(rs.Fields("InItemCargoModel").Value)
                        objInPreItem.PackageNo = G_objService.SB_MyTrim(rs.Fields("PackageNo").Value)
                        objInPreItem.PackageName = G_objService.SB_MyTrim(rs.Fields("PkgName").Value)
                        objInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(rs.Fields("OutItemCargoNo").Value)
                        objInPreItem.InPreItemStyleNo = G_objService.SB_MyTrim(rs.Fields("OutItemStyleNo").Value)
                        objInPreItem.InPreItemCodeNo = G_objService.SB_MyTrim(rs.Fields("OutItemCodeNo").Value)
                        objInPreItem.InPreItemMatch1No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch1No").Value)
                        objInPreItem.InPreItemMatch2No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch2No").Value)
                        objInPreItem.InPreItemMatch3No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch3No").Value)
                        objInPreItem.InPreItemMatch4No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch4No").Value)
                        objInPreItem.InPreItemMatch5No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch5No").Value)
                        objInPreItem.InPreItemMatch6No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch6No").Value)
                        objInPreItem.InPreItemMatch7No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch7No").Value)

                        objInPreItem.InPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("InItemCargoName").Value)
                        objInPreItem.InPrePCSPerPallet = G_objService.SB_MyVal(rs.Fields("InItemPCSPerPallet").Value)
                        objInPreItem.InPreItemLength = G_objService.SB_MyVal(rs.Fields("InItemLength").Value)
                        objInPreItem.InPreItemHeight = G_objService.SB_MyVal(rs.Fields("InItemHeight").Value)
                        objInPreItem.InPreItemWidth = G_objService.SB_MyVal(rs.Fields("InItemWidth").Value)
                        objInPreItem.InPreItemVolumn = G_objService.SB_MyVal(rs.Fields("InItemVolumn").Value)
                        objInPreItem.InPreItemWeight = G_objService.SB_MyVal(rs.Fields("InItemWeight").Value)
                        objInPreItem.InPreQtyPerPackage = G_objService.SB_MyVal(rs.Fields("InQtyPerPackage").Value)

                        objInPreItem.InPreItemPri = G_objService.SB_MyVal(rs.Fields("OutItemPri").Value)

                        ' Amount, volume and weight are each the per-package value ×
                        ' OutPackageQty. For example, price 2.5 with 4 packages gives 10.
                        objInPreItem.InPreItemAmount = G_objService.SB_MyVal(rs.Fields("OutItemPri").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                        objInPreItem.InPreItemTolVol = G_objService.SB_MyVal(rs.Fields("InItemVolumn").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                        objInPreItem.InPreItemTolWt = G_objService.SB_MyVal(rs.Fields("InItemWeight").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)

                        objInPreItem.ProductionDate = G_objService.DB_MyDate(rs.Fields("ProductionDate").Value)

                        objInPreItem.InPreItemStatus = G_objService.SB_MyVal(rs.Fields("InItemStatus").Value)

                        ' InPreItemOut1ID keeps the id of the source outbound item.
                        objInPreItem.InPreItemOut1ID = G_objService.SB_MyVal(rs.Fields("OutItemID").Value)
                        ' The item save result is not checked, so one item does not stop the copy
                        ' or change the return value.
                        objInPreItem.SaveToDB()


                        rs.MoveNext()
                    End While


                End If
                ' The id is read from the saved pre-order header, so it is returned even when no
                ' item row was copied.
                Return objOutPreItemMain.InPreMainID
            End If

        End If
        ' Reached when the source order cannot be loaded or the header save fails.
        Return -1

    End Function

    ''' <summary>
    ''' Writes the delete log entry from this object's fields. When strDeleteNote is not empty, a
    ''' second entry records the reason. The fields must still hold the deleted order.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal lOutPreMainID As Integer, ByVal strDeleteNote As String)
        Dim strCurValue As String
        ' Builds one line of text with fields separated by |. Integer ids go through Trim, which
        ' turns them into strings, and dates go through CStr.
        strCurValue = "删除实际出库(Delete WMSOutMain)! -- ID=" & Trim(lOutMainID) & ",OrderBillID" & Trim(lOrderBillID) & "," & Trim(lHBillID) & "| 出库类型=" & lOutMainType & "|"
        strCurValue = strCurValue & " 出库流水号=" & Trim(strOutMainCode) & "," & Trim(Me.strTransportCode) & ",客户订单号=" & Trim(Me.strCustomerCode) & "| 出库日期=" & CStr(dtOutMainDate) & "|"
        strCurValue = strCurValue & " 制单日期=" & CStr(dtMakingDate) & "," & Trim(strMakingPersonNo) & "|"
        strCurValue = strCurValue & " 仓库=" & Trim(strWareHouseNo) & ",客户=" & Trim(strOutCustomerNo) & "|"
        strCurValue = strCurValue & " 件数=" & cOutMainQuantity & "|"
        strCurValue = strCurValue & " 分公司=" & Trim(strDepartmentNo) & "|"
        ' The log call gets the order bill id, the pre-order id and this order's id in their own
        ' argument slots, with -1 and empty strings in the rest.
        G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_WMS_OutMain, strCurValue, lOrderBillID, -1, -1, lOutPreMainID, Me.lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
        If strDeleteNote.Length > 0 Then
            strCurValue = "删除实际出库，原因" & strDeleteNote
            G_MakeLogWMS(G_objService, modSysLog.SysLogType.Log_WMS_OutMain, strCurValue, lOrderBillID, -1, -1, lOutPreMainID, Me.lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
        End If
    End Sub
    ''' <summary>
    ''' Fills oFeeRule with the tiers of InputFeeType 202 for one fee group. The table is cleared
    ''' first and must already have the FeeTypeNo, StkFromDayCount, StkToDayCount, UnitPrice and
    ''' InputFeeID columns. A group with no tiers leaves it empty, and every fee then comes out 0.
    ''' </summary>
    Private Sub SubMakeStkFeeLoadRule(ByVal strFeeGrpNo As String, ByVal oFeeRule As DataTable)
        Dim strSql As String
        Dim oRowFeeR As DataRow
        Dim oRec As Recordset
        ' Clearing first lets one table be reused across fee groups without tiers from an earlier
        ' group mixing in.
        oFeeRule.Rows.Clear()


        ' The ordering by StkFromDayCount is required. SubMakeStkFeeMakePri walks the rows in
        ' table order and carries the start day from one tier into the next.
        strSql = "Select InputFeeID,InputFeeType,FeeTypeNo,UnitPrice,StkFromDayCount,StkToDayCount From TsInputFee Where InputFeeType=202 And FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGrpNo) & "' Order By StkFromDayCount"
        ' Only tiers with InputFeeType 202 for the given group are read. The group text passes
        ' through SB_FormatSQLString.
        oRec = G_objService.DB_ExecSelectSQL(strSql, False)
        oRowFeeR = oFeeRule.NewRow
        While Not oRec.EOF
            oRowFeeR("FeeTypeNo") = G_objService.SB_MyTrim(oRec.Fields("FeeTypeNo").Value)
            oRowFeeR("StkFromDayCount") = G_objService.SB_MyVal(oRec.Fields("StkFromDayCount").Value)
            oRowFeeR("StkToDayCount") = G_objService.SB_MyVal(oRec.Fields("StkToDayCount").Value)
            oRowFeeR("UnitPrice") = G_objService.SB_MyVal(oRec.Fields("UnitPrice").Value)
            oRowFeeR("InputFeeID") = G_objService.SB_MyVal(oRec.Fields("InputFeeID").Value)
            oFeeRule.Rows.Add(oRowFeeR)
            oRec.MoveNext()
            ' A fresh row is taken after each Add because a DataRow already in the table cannot be
            ' added again. The last, unused row is simply dropped.
            oRowFeeR = oFeeRule.NewRow
        End While
    End Sub

    ''' <summary>
    ''' Works out the storage fee for one stock row in rs against the tier table from
    ''' SubMakeStkFeeLoadRule. The unit price, total and a per-tier note go into oMakeItem. rs must
    ''' carry InMainDate, FeeBeginDate, FeeDbtCutDate, OutMainDate and OutQty.
    ''' </summary>
    Private Sub SubMakeStkFeeMakePri(ByVal oMakeItem As AWSvcMain.FunFeeItem, ByVal oFeeRule As DataTable, ByVal rs As Recordset)

        Dim dtInMainDate As Date
        Dim dtOutMainDate As Date
        Dim dtFeeBeginDate As Date
        Dim dtFeeDbtCutDate As Date

        Dim OutQTY As Decimal = 0
        Dim OutFeeBeginDay As Integer
        Dim OutFeeDbtNowDay As Integer
        Dim OutFeeBeginDay2 As Integer

        Dim FeeDbtDays As Integer
        Dim UnitPrice As Decimal
        Dim TotalPrice As Decimal
        Dim strFeeNot As String

        Dim i As Integer
        Dim iCntFee As Integer = 0


        '入库日期
        dtInMainDate = G_objService.DB_MyDate(rs.Fields("InMainDate").Value)
        '计费起始日
        dtFeeBeginDate = G_objService.DB_MyDate(rs.Fields("FeeBeginDate").Value)
        '截至计费日字段
        dtFeeDbtCutDate = G_objService.DB_MyDate(rs.Fields("FeeDbtCutDate").Value)

        ' The fee start is the later of FeeBeginDate and FeeDbtCutDate, so charging resumes from
        ' the cut date when that is later.
        If dtFeeBeginDate < dtFeeDbtCutDate Then
            dtFeeBeginDate = dtFeeDbtCutDate
        End If

        ' A start date before 1910 is taken as unset, and the inbound date is used instead.
        If dtFeeBeginDate < "1910-01-01" Then
            dtFeeBeginDate = dtInMainDate
        End If

        ' OutQty is the quantity charged per day. A quantity of 0 gives a total of 0 whatever the
        ' tiers are.
        dtOutMainDate = G_objService.DB_MyDate(rs.Fields("OutMainDate").Value)
        OutQTY = G_objService.SB_MyVal(rs.Fields("OutQty").Value)

        ' Day numbers count the inbound date as day 1. A fee start 10 days after inbound is day
        ' 11, and leaving 29 days after inbound is day 30. Tier bounds are compared against these
        ' numbers, not against the fee start.
        OutFeeBeginDay = DateDiff(DateInterval.Day, dtInMainDate, dtFeeBeginDate) + 1
        OutFeeDbtNowDay = DateDiff(DateInterval.Day, dtInMainDate, dtOutMainDate) + 1

        strFeeNot = ""

        TotalPrice = 0
        UnitPrice = 0
        OutFeeBeginDay2 = 0

        FeeDbtDays = 0
        OutFeeBeginDay2 = 0
        iCntFee = 0
        ' Example: the fee starts on the inbound date (day 1), the stock leaves 44 days later (day
        ' 45), OutQty is 2, and the tiers are 1-30 at 0.5 and 31-60 at 0.8. The first tier charges
        ' 30 days, 0.5×2×30 = 30, and moves the start day to 31. The second tier then holds both
        ' days and charges 15 days, 0.8×2×15 = 24, for a total of 54 over two tiers.
        For i = 0 To oFeeRule.Rows.Count - 1 Step 1
            ' A tier is visited when the fee start day or the out day falls inside
            ' StkFromDayCount..StkToDayCount. The rows are walked in the ascending order the
            ' loader gives them. The charge carries into the next tier only because the start day
            ' is moved past each finished tier, so the tiers must be contiguous for every day to
            ' be charged.
            If (OutFeeBeginDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeBeginDay <= oFeeRule.Rows(i)("StkToDayCount")) Or (OutFeeDbtNowDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeDbtNowDay <= oFeeRule.Rows(i)("StkToDayCount")) Then
                ' The start and out days are in the same tier, so the rest of the stay is charged
                ' at this tier's rate.
                If OutFeeBeginDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeBeginDay <= oFeeRule.Rows(i)("StkToDayCount") And (OutFeeDbtNowDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeDbtNowDay <= oFeeRule.Rows(i)("StkToDayCount")) Then


                    ' Days run from the last charged position to the out date, both ends counted.
                    ' With the fee start on the inbound date and OutFeeBeginDay2 = 30, that is the
                    ' 31st day to day 45, or 15 days. With nothing charged yet, OutFeeBeginDay2 is
                    ' 0 and the count starts at the fee start date.
                    FeeDbtDays = DateDiff(DateInterval.Day, DateAdd(DateInterval.Day, OutFeeBeginDay2, dtFeeBeginDate), dtOutMainDate) + 1
                    UnitPrice = G_objService.SB_MyVal(oFeeRule.Rows(i)("UnitPrice"))

                    ' The charge for a tier is rate × quantity × days.
                    TotalPrice = TotalPrice + (UnitPrice * OutQTY * FeeDbtDays)
                    ' Each charged tier adds one note line with its date range, its day count and
                    ' the rate × quantity × days product.
                    strFeeNot = strFeeNot & Format(DateAdd(DateInterval.Day, OutFeeBeginDay2, dtFeeBeginDate), "yyyy-MM-dd") & " 到 " & Format(dtOutMainDate, "yyyy-MM-dd") & "共" & FeeDbtDays & "天"
                    strFeeNot = strFeeNot & "(单价*数量*天:" & UnitPrice & "X" & OutQTY & "X" & FeeDbtDays & "=" & (UnitPrice * OutQTY * FeeDbtDays) & ")" & vbCrLf
                    ' iCntFee counts the charged tiers, and the code below uses it to decide
                    ' whether UnitPrice can show a single rate.
                    iCntFee = iCntFee + 1
                End If

                ' A tier that holds only the out day passes the outer test but charges nothing in
                ' either block. It is charged only once the start day has been moved into it.
                If OutFeeBeginDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeBeginDay <= oFeeRule.Rows(i)("StkToDayCount") Then
                    ' When the start and out days both fall in this tier, the block above has
                    ' already charged it. This test stops it from being charged a second time.
                    If Not (OutFeeBeginDay >= oFeeRule.Rows(i)("StkFromDayCount") And OutFeeDbtNowDay <= oFeeRule.Rows(i)("StkToDayCount")) Then
                        ' Days from the start day to the end of this tier, both counted. With tier
                        ' 1 to 30 and start day 11: 30 - 11 + 1 = 20 days.
                        FeeDbtDays = oFeeRule.Rows(i)("StkToDayCount") - OutFeeBeginDay + 1
                        UnitPrice = G_objService.SB_MyVal(oFeeRule.Rows(i)("UnitPrice"))
                        TotalPrice = TotalPrice + (G_objService.SB_MyVal(oFeeRule.Rows(i)("UnitPrice")) * OutQTY * FeeDbtDays)
                        ' The note's end date is the tier's last day counted from the inbound
                        ' date, so a tier ending at day 30 gives the inbound date plus 29.
                        strFeeNot = strFeeNot & Format(DateAdd(DateInterval.Day, OutFeeBeginDay2, dtFeeBeginDate), "yyyy-MM-dd") & " 到 " & Format(DateAdd(DateInterval.Day, oFeeRule.Rows(i)("StkToDayCount") - 1, dtInMainDate), "yyyy-MM-dd") & "共" & FeeDbtDays & "天"
                        strFeeNot = strFeeNot & "(单价*数量*天:" & G_objService.SB_MyVal(oFeeRule.Rows(i)("UnitPrice")) & "X" & OutQTY & "X" & FeeDbtDays & "=" & (UnitPrice * OutQTY * FeeDbtDays) & ")" & vbCrLf
                        ' OutFeeBeginDay moves to the first day of the next tier so that the next
                        ' row matches on its start day. OutFeeBeginDay2 keeps the last charged
                        ' tier day, for the note dates and for the closing same-tier charge.
                        OutFeeBeginDay2 = oFeeRule.Rows(i)("StkToDayCount")
                        OutFeeBeginDay = oFeeRule.Rows(i)("StkToDayCount") + 1
                        iCntFee = iCntFee + 1
                    End If
                End If


            Else

            End If
        Next i

        ' When more than one tier was charged, no single rate fits. UnitPrice becomes 1 and Unit
        ' carries the whole total. With one tier, UnitPrice keeps that tier's rate. With no tier
        ' matched, both stay 0 and the note is empty.
        If iCntFee > 1 Then
            oMakeItem.UnitPrice = 1
            oMakeItem.Unit = TotalPrice

        Else
            oMakeItem.UnitPrice = UnitPrice
            oMakeItem.Unit = TotalPrice
        End If

        ' The note is all tier lines joined together, each ending in vbCrLf. It is empty when no
        ' tier matched.
        oMakeItem.FeeNote = strFeeNot

    End Sub

    ''' <summary>
    ''' Recalculates the average price for each cargo number on pre-order lMyOutPreMainID.
    ''' </summary>
    Private Sub SubCacuAvgPri(ByVal lMyOutPreMainID As Integer)
        ' MTMaterial does the recalculation; this method only picks the cargo numbers.
        Dim objMT As New MTMaterial
        Dim oRec As Recordset
        Dim strSql As String

        objMT.SetService(G_objService)

        ' Distinct keeps each cargo number from being recalculated more than once.
        strSql = "Select Distinct OutPreItemCargoNo from WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID
        oRec = G_objService.DB_ExecSelectSQL(strSql, False)
        ' When the query returns no rows, nothing is recalculated.
        While Not oRec.EOF
            ' Each cargo number is trimmed and passed with 0 as the first argument.
            objMT.MakeCacuAvtPri(0, G_objService.SB_MyTrim(oRec.Fields("OutPreItemCargoNo").Value))
            oRec.MoveNext()
        End While
    End Sub
End Class
