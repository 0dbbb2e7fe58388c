' Holds one PriCustomer row in memory and moves it between the database and callers. It keeps a
' status of New, Loaded or Changed, and that status decides whether SaveToDB inserts, updates or
' does nothing. Every database step goes through G_objService, which SetService must set to a
' connected service before any load, save, delete or generation call. Property setters mark a
' loaded object Changed, and setting CustomerNo also refreshes the contact fields from MTObject.
' From a stored row the class can generate an order bill or an H bill and copy its container and
' fee rows onto it, and MakeFromPrice can fill its fee rows from a matching sea price and fee
' group.
Option Explicit On
Imports CalvoBex

''' <summary>
''' One object can be loaded, copied, saved and deleted in turn, because ClearData returns it to a
''' blank New state each time.
''' </summary>
Public Class PriceCustomer
    Inherits SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, Loaded skips, and any other value fails. Data
    ''' setters only ever move Loaded to Changed, through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The error handlers append ErrorToString() to whatever text is already here. The messages
    ''' assigned just before a GoTo replace it, and IsInPrice empties it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' A value of -1 means no stored row. Only ClearData, a successful LoadFromDB and the insert
    ''' branch of SaveToDB assign it, because the public property is read-only.
    ''' </summary>
    Private lPriCustomerID As Integer
    ''' <summary>
    ''' ClearData sets this to 1, and IsInPrice runs a sea price lookup only when it is 0.
    ''' </summary>
    Private lPriCustomerType As Integer
    ''' <summary>
    ''' Starts at -1. A value above 0 makes MakingOrderBill refuse when system value 41 is 0.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Starts at -1. A value above 0 makes MakingHBill refuse to create a second H bill.
    ''' </summary>
    Private lHBillID As Integer
    Private strPriceCustomerCode As String
    Private strCustomerNo As String
    Private strCarrierNo As String
    Private strLoadingPortNo As String
    Private strDeliveryPort As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private dtValidDate As Date
    Private strPriceContent As String
    Private strPriceNote As String
    Private strDepartmentNo As String
    Private strClassNo As String
    Private lQuantityCount As Integer
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private cFeeWeightCount As Decimal
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lWholePartType As Integer
    Private strPriSalesNo As String
    Private strPriOpNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strAddress As String
    Private strCustomerName As String
    Private lClassType As Integer
    Private strVoyage As String
    Private dtShippingDate As Date
    Private cProfitShareRate As Decimal
    Private strInvoHead As String
    Private cPreFee As Decimal
    Private strVoyageNote As String
    ''' <summary>
    ''' When an H bill is made, this value goes to both the customer FixFlag and the shipper
    ''' AsignType.
    ''' </summary>
    Private lFixFlag As Integer
    Private strFixAgentNo As String
    Private strPackage As String
    ''' <summary>
    ''' Of the generated bills, only the truck bill in MakingToBillTruck uses these four location
    ''' fields.
    ''' </summary>
    Private strLocalStackNo As String
    Private strLocalAddress As String
    Private strDestStackNo As String
    Private strDestAddress As String
    Private strCargoName As String
    Private lTransMode As Integer
    Private lTruckBillID As Integer
    Private lSaleBaseID As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    Private strCheckNote As String
    Private lCheckFlag As Integer
    ''' <summary>
    ''' Leaves the object in the blank New state of ClearData with PriCustomerID -1, so the first
    ''' SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Initialize_Renamed()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Accepts the service only when its connection is open. On False any earlier G_objService
    ''' stays in place. Every load, save, delete and bill-making method reads G_objService, so call
    ''' this first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' This setter does not go through ChangeObjStatus, so a caller can force any state.
            ' For example, setting New makes the next SaveToDB insert a new row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read this after LoadFromDB, SaveToDB, Delete or MakeFromPrice returns False. The bill makers
    ''' write to it only through the LoadFromDB they call.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Read-only: callers change the key only by loading, inserting or clearing.
    ''' </summary>
    Public ReadOnly Property PriCustomerID() As Integer
        Get
            Return lPriCustomerID
        End Get
    End Property
    Public Property PriCustomerType() As Integer
        Get
            Return lPriCustomerType
        End Get
        Set(ByVal Value As Integer)
            ' As in every data setter below, an equal value changes nothing. A different value is
            ' stored, and ChangeObjStatus then marks a loaded object Changed while a new object
            ' stays New.
            If lPriCustomerType <> Value Then
                lPriCustomerType = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceCustomerCode() As String
        Get
            Return strPriceCustomerCode
        End Get
        Set(ByVal Value As String)
            If strPriceCustomerCode <> Value Then
                strPriceCustomerCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()

                ' Runs after the status change and, when MTObject has a match, overwrites
                ' Contactor, Tel, Fax and ClassType. Set CustomerNo before those fields, or their
                ' values are lost.
                Call SetCustomer()
            End If
        End Set
    End Property
    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryPort() As String
        Get
            Return strDeliveryPort
        End Get
        Set(ByVal Value As String)
            If strDeliveryPort <> Value Then
                strDeliveryPort = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidDate() As Date
        Get
            Return dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceContent() As String
        Get
            Return strPriceContent
        End Get
        Set(ByVal Value As String)
            If strPriceContent <> Value Then
                strPriceContent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceNote() As String
        Get
            Return strPriceNote
        End Get
        Set(ByVal Value As String)
            If strPriceNote <> Value Then
                strPriceNote = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal Value As Integer)
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeightCount <> Value Then
                cWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeWeightCount() As Decimal
        Get
            Return cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriSalesNo() As String
        Get
            Return strPriSalesNo
        End Get
        Set(ByVal Value As String)
            If strPriSalesNo <> Value Then
                strPriSalesNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriOpNo() As String
        Get
            Return strPriOpNo
        End Get
        Set(ByVal Value As String)
            If strPriOpNo <> Value Then
                strPriOpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassType() As Integer
        Get
            Return lClassType
        End Get
        Set(ByVal Value As Integer)
            If lClassType <> Value Then
                lClassType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProfitShareRate() As Decimal
        Get
            Return cProfitShareRate
        End Get
        Set(ByVal Value As Decimal)
            If cProfitShareRate <> Value Then
                cProfitShareRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoHead() As String
        Get
            Return strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreFee() As Decimal
        Get
            Return cPreFee
        End Get
        Set(ByVal Value As Decimal)
            If cPreFee <> Value Then
                cPreFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyageNote() As String
        Get
            Return strVoyageNote
        End Get
        Set(ByVal Value As String)
            If strVoyageNote <> Value Then
                strVoyageNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixFlag() As Integer
        Get
            Return lFixFlag
        End Get
        Set(ByVal Value As Integer)
            If lFixFlag <> Value Then
                lFixFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixAgentNo() As String
        Get
            Return strFixAgentNo
        End Get
        Set(ByVal Value As String)
            If strFixAgentNo <> Value Then
                strFixAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocalStackNo() As String
        Get
            Return strLocalStackNo
        End Get
        Set(ByVal Value As String)
            If strLocalStackNo <> Value Then
                strLocalStackNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocalAddress() As String
        Get
            Return strLocalAddress
        End Get
        Set(ByVal Value As String)
            If strLocalAddress <> Value Then
                strLocalAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestStackNo() As String
        Get
            Return strDestStackNo
        End Get
        Set(ByVal Value As String)
            If strDestStackNo <> Value Then
                strDestStackNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestAddress() As String
        Get
            Return strDestAddress
        End Get
        Set(ByVal Value As String)
            If strDestAddress <> Value Then
                strDestAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransMode() As Integer
        Get
            Return lTransMode
        End Get
        Set(ByVal Value As Integer)
            If lTransMode <> Value Then
                lTransMode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SaleBaseID() As Integer
        Get
            Return lSaleBaseID
        End Get
        Set(ByVal Value As Integer)
            If lSaleBaseID <> Value Then
                lSaleBaseID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckNote() As String
        Get
            Return strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Without an argument the current PriCustomerID is used. A negative key returns False at once
    ''' and leaves the fields and error text alone. Any later failure clears all fields, so a failed
    ''' load also discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lPriCustomerID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False

        ' Checked before reading, so a closed connection gives a message instead of a query error.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The ID is stored only after the row was read, because LoadDataFromDB fills every
                ' field except this one.
                lPriCustomerID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success. From here a following SaveToDB does nothing until a setter
        ' changes a value.
        lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded
        Exit Function
L1:
        ' ClearData also resets the status to New and the ID to -1, so after a failure the object
        ' looks blank.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy. The fields stay, and status New makes the next
    ''' SaveToDB insert a fresh row and replace PriCustomerID with the new ID. SetFlowNo keeps the
    ''' existing PriceCustomerCode because it is not blank.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriCustomerID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When this exact row is already Loaded, the database is not read again and only the
        ' status flips.
        If lKey = lPriCustomerID And lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObj_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObj_New

            ' After a fresh load the copy drops its bill links, so the link checks in
            ' MakingOrderBill and MakingHBill see none.
            lOrderBillID = -1
            lHBillID = -1
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Chooses insert or update from lObjStatus. On failure the status is left as it was, so the
    ''' same call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObj_New
                    ' A blank PriceCustomerCode gets a generated number before the SQL is built,
                    ' so that number is stored by the same insert.
                    Call SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' Only a returned ID above 0 counts as success. A return of 0 or below takes
                    ' the error path, and lPriCustomerID keeps that returned value.
                    lPriCustomerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriCustomerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObj_Changed
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or save, so no SQL runs and the result is
                ' still True.
                Case SysConst.SysObjStatusConstants.SysObj_Loaded
                    SaveToDB = True
                ' Any other status, such as SysObj_Error, is refused with a message.
                Case Else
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
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by key, defaulting to the current PriCustomerID. On success it clears this object
    ''' even when the key named a different row. Only the PriCustomer row is deleted here; fee and
    ''' container rows keyed by PriCustomerID are not touched by this method.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lPriCustomerID
        ' A negative key, such as the -1 of a blank object, fails with a message before any SQL
        ' runs.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so the statement receives a plain number.
            strSQL = "Delete PriCustomer Where PriCustomerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObj_New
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

        ' Runs only after a successful delete and leaves the status New and the ID -1.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads the row straight into the private fields, so no setter runs. As a result the status
    ''' does not change, and SetCustomer does not overwrite the stored contact fields. The SB_MyVal,
    ''' SB_MyTrim and DB_MyDate helpers convert each raw column value to the field's type.
    ''' PriCustomerID is left for the caller to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From PriCustomer Where PriCustomerID = " & lKey, False)
        With rs
            ' No matching row returns False with no error text and the fields unchanged;
            ' LoadFromDB then clears them.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If
            LoadDataFromDB = True

            lPriCustomerType = G_objService.SB_MyVal(.Fields("PriCustomerType").Value)
            lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
            lHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
            strPriceCustomerCode = G_objService.SB_MyTrim(.Fields("PriceCustomerCode").Value)
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strCarrierNo = G_objService.SB_MyTrim(.Fields("CarrierNo").Value)
            strLoadingPortNo = G_objService.SB_MyTrim(.Fields("LoadingPortNo").Value)
            strDeliveryPort = G_objService.SB_MyTrim(.Fields("DeliveryPort").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            dtValidDate = G_objService.DB_MyDate(.Fields("ValidDate").Value)
            strPriceContent = G_objService.SB_MyTrim(.Fields("PriceContent").Value)
            strPriceNote = G_objService.SB_MyTrim(.Fields("PriceNote").Value)
            strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
            strClassNo = G_objService.SB_MyTrim(.Fields("ClassNo").Value)
            lQuantityCount = G_objService.SB_MyVal(.Fields("QuantityCount").Value)
            cWeightCount = G_objService.SB_MyVal(.Fields("WeightCount").Value)
            cVolumnCount = G_objService.SB_MyVal(.Fields("VolumnCount").Value)
            cFeeWeightCount = G_objService.SB_MyVal(.Fields("FeeWeightCount").Value)
            lAirSeaType = G_objService.SB_MyVal(.Fields("AirSeaType").Value)
            lImExType = G_objService.SB_MyVal(.Fields("ImExType").Value)
            lWholePartType = G_objService.SB_MyVal(.Fields("WholePartType").Value)
            strPriSalesNo = G_objService.SB_MyTrim(.Fields("PriSalesNo").Value)
            strPriOpNo = G_objService.SB_MyTrim(.Fields("PriOpNo").Value)
            strContactor = G_objService.SB_MyTrim(.Fields("Contactor").Value)
            strTel = G_objService.SB_MyTrim(.Fields("Tel").Value)
            strFax = G_objService.SB_MyTrim(.Fields("Fax").Value)
            strAddress = G_objService.SB_MyTrim(.Fields("Address").Value)
            strCustomerName = G_objService.SB_MyTrim(.Fields("CustomerName").Value)
            lClassType = G_objService.SB_MyVal(.Fields("ClassType").Value)
            strVoyage = G_objService.SB_MyTrim(.Fields("Voyage").Value)
            dtShippingDate = G_objService.DB_MyDate(.Fields("ShippingDate").Value)
            cProfitShareRate = G_objService.SB_MyVal(.Fields("ProfitShareRate").Value)
            strInvoHead = G_objService.SB_MyTrim(.Fields("InvoHead").Value)
            cPreFee = G_objService.SB_MyVal(.Fields("PreFee").Value)
            strVoyageNote = G_objService.SB_MyTrim(.Fields("VoyageNote").Value)
            lFixFlag = G_objService.SB_MyVal(.Fields("FixFlag").Value)
            strFixAgentNo = G_objService.SB_MyTrim(.Fields("FixAgentNo").Value)
            strPackage = G_objService.SB_MyTrim(.Fields("Package").Value)
            strLocalStackNo = G_objService.SB_MyTrim(.Fields("LocalStackNo").Value)
            strLocalAddress = G_objService.SB_MyTrim(.Fields("LocalAddress").Value)
            strDestStackNo = G_objService.SB_MyTrim(.Fields("DestStackNo").Value)
            strDestAddress = G_objService.SB_MyTrim(.Fields("DestAddress").Value)
            strCargoName = G_objService.SB_MyTrim(.Fields("CargoName").Value)
            lTransMode = G_objService.SB_MyVal(.Fields("TransMode").Value)
            lTruckBillID = G_objService.SB_MyVal(.Fields("TruckBillID").Value)
            lSaleBaseID = G_objService.SB_MyVal(.Fields("SaleBaseID").Value)
            strCheckPersonNo = G_objService.SB_MyTrim(.Fields("CheckPersonNo").Value)
            dtCheckDate = G_objService.DB_MyDate(.Fields("CheckDate").Value)
            strCheckNote = G_objService.SB_MyTrim(.Fields("CheckNote").Value)
            lCheckFlag = G_objService.SB_MyVal(.Fields("CheckFlag").Value)

        End With
        rs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The error can come before or after the query returns, so the recordset is closed only if
        ' it exists and is open.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Writes every column back, not only the changed ones, keyed on lPriCustomerID. Strings pass
    ''' through SB_FormatSQLString inside quotes, dates go in as quoted yyyy-MM-dd HH:mm:ss text,
    ''' and numbers as plain text. For example, the ClearData date becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update PriCustomer Set "
        strSQL = strSQL & "PriCustomerType=" & lPriCustomerType & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "PriceCustomerCode='" & G_objService.SB_FormatSQLString(strPriceCustomerCode) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPort='" & G_objService.SB_FormatSQLString(strDeliveryPort) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PriceContent='" & G_objService.SB_FormatSQLString(strPriceContent) & "',"
        strSQL = strSQL & "PriceNote='" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "QuantityCount=" & lQuantityCount & ","
        strSQL = strSQL & "WeightCount=" & cWeightCount & ","
        strSQL = strSQL & "VolumnCount=" & cVolumnCount & ","
        strSQL = strSQL & "FeeWeightCount=" & cFeeWeightCount & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "WholePartType=" & lWholePartType & ","
        strSQL = strSQL & "PriSalesNo='" & G_objService.SB_FormatSQLString(strPriSalesNo) & "',"
        strSQL = strSQL & "PriOpNo='" & G_objService.SB_FormatSQLString(strPriOpNo) & "',"
        strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "ClassType=" & lClassType & ","
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProfitShareRate=" & cProfitShareRate & ","
        strSQL = strSQL & "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "PreFee=" & cPreFee & ","
        strSQL = strSQL & "VoyageNote='" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "FixFlag=" & lFixFlag & ","
        strSQL = strSQL & "FixAgentNo='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "LocalStackNo='" & G_objService.SB_FormatSQLString(strLocalStackNo) & "',"
        strSQL = strSQL & "LocalAddress='" & G_objService.SB_FormatSQLString(strLocalAddress) & "',"
        strSQL = strSQL & "DestStackNo='" & G_objService.SB_FormatSQLString(strDestStackNo) & "',"
        strSQL = strSQL & "DestAddress='" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "TransMode=" & lTransMode & ","
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        strSQL = strSQL & "SaleBaseID=" & lSaleBaseID & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        ' The last pair has no trailing comma, so the WHERE clause follows a complete SET list.
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ""
        strSQL = strSQL & " Where PriCustomerID=" & lPriCustomerID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Each column in the name list must line up with the value at the same position in the values
    ''' list. A new field has to be added to both lists, and also to GetUpdateSQL, LoadDataFromDB
    ''' and ClearData. PriCustomerID is not listed; SaveToDB takes it from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into PriCustomer ("
        strSQL = strSQL & "PriCustomerType,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "PriceCustomerCode,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPort,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ValidDate,"
        strSQL = strSQL & "PriceContent,"
        strSQL = strSQL & "PriceNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "QuantityCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "FeeWeightCount,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "PriSalesNo,"
        strSQL = strSQL & "PriOpNo,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "ClassType,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ProfitShareRate,"
        strSQL = strSQL & "InvoHead,"
        strSQL = strSQL & "PreFee,"
        strSQL = strSQL & "VoyageNote,"
        strSQL = strSQL & "FixFlag,"
        strSQL = strSQL & "FixAgentNo,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "LocalStackNo,"
        strSQL = strSQL & "LocalAddress,"
        strSQL = strSQL & "DestStackNo,"
        strSQL = strSQL & "DestAddress,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "TransMode,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "SaleBaseID,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckNote,"
        strSQL = strSQL & "CheckFlag"
        ' The values follow in the same order as the names above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriCustomerType & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPort) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lQuantityCount & ","
        strSQL = strSQL & cWeightCount & ","
        strSQL = strSQL & cVolumnCount & ","
        strSQL = strSQL & cFeeWeightCount & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & lClassType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cProfitShareRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & cPreFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & lFixFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocalStackNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocalAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestStackNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & lTransMode & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lSaleBaseID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & lCheckFlag & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the bookkeeping as well as the data: the status becomes New and PriCustomerID -1, so
    ''' the next save inserts. Link IDs default to -1, PriCustomerType and ProfitShareRate to 1,
    ''' dates to 1900-01-01, other numbers to 0 and strings to empty.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysConst.SysObjStatusConstants.SysObj_New
        lPriCustomerID = -1
        ' With type 1, IsInPrice runs no price query for a blank object.
        lPriCustomerType = 1
        lOrderBillID = -1
        lHBillID = -1
        strPriceCustomerCode = ""
        strCustomerNo = ""
        strCarrierNo = ""
        strLoadingPortNo = ""
        strDeliveryPort = ""
        strMakingPersonNo = ""
        ' The SQL builders save this default as a real date value rather than leaving the column
        ' empty.
        dtMakingDate = CDate("1900-01-01")
        dtValidDate = CDate("1900-01-01")
        strPriceContent = ""
        strPriceNote = ""
        strDepartmentNo = ""
        strClassNo = ""
        lQuantityCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        cFeeWeightCount = 0
        lAirSeaType = 0
        lImExType = 0
        lWholePartType = 0
        strPriSalesNo = ""
        strPriOpNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCustomerName = ""
        lClassType = 0
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        cProfitShareRate = 1
        strInvoHead = ""
        cPreFee = 0
        strVoyageNote = ""
        lFixFlag = 0
        strFixAgentNo = ""
        strPackage = ""
        strLocalStackNo = ""
        strLocalAddress = ""
        strDestStackNo = ""
        strDestAddress = ""
        strCargoName = ""
        lTransMode = 0
        lTruckBillID = -1
        lSaleBaseID = -1
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")
        strCheckNote = ""
        lCheckFlag = 0
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Loaded moves to Changed. New stays New, so edits to an unsaved object still lead to an
    ''' insert. Error stays Error, so SaveToDB keeps refusing.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObj_New
            Case SysConst.SysObjStatusConstants.SysObj_Changed
            Case SysConst.SysObjStatusConstants.SysObj_Loaded
                lObjStatus = SysConst.SysObjStatusConstants.SysObj_Changed
            Case SysConst.SysObjStatusConstants.SysObj_Error
        End Select
    End Sub
    ''' <summary>
    ''' Both public bill makers pass -1, so they act on the current PriCustomerID and load it when
    ''' the object is not already Loaded.
    ''' </summary>
    Public Function MakeToOrderBill() As Boolean
        MakeToOrderBill = MakingOrderBill(-1)
    End Function
    ''' <summary>
    ''' Returns False when the row cannot be loaded or already has an H bill.
    ''' </summary>
    Public Function MakeToHBill() As Boolean
        MakeToHBill = MakingHBill(-1)
    End Function
    ''' <summary>
    ''' Copies this row's voyage, customer, port, quantity and note fields into a new SvcCBPartBill
    ''' and saves it. It then links the bill back and copies the container and fee rows onto it. It
    ''' returns False with nothing created when the row cannot be loaded or is already linked.
    ''' </summary>
    Private Function MakingHBill(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bSave As Boolean
        Dim cHBill As New SvcCBPartBill

        If lKey < 0 Then
            lKey = lPriCustomerID
        End If
        If lKey < 0 Then
            Exit Function
        End If


        ' Set Master HBill Part
        cHBill.SetService(G_objService)

        '1. Load
        Dim bLoad As Boolean
        bLoad = False
        ' A Changed object is not reused here. LoadFromDB runs instead, and the unsaved edits are
        ' replaced by the stored row.
        If lKey = lPriCustomerID And lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded Then
            bLoad = True
        ElseIf LoadFromDB(lKey) Then
            bLoad = True
        End If

        If Not bLoad Then Exit Function

        ' An existing H bill link above 0 blocks a second H bill.
        If lHBillID > 0 Then
            MakingHBill = False
            Exit Function
        End If

        ' Stays False unless the bill saves.
        MakingHBill = False
        cHBill.Obj_Vslvoyage.AirSeaType = lAirSeaType
        cHBill.Obj_Vslvoyage.ImExType = lImExType
        cHBill.Obj_Vslvoyage.WholePartType = lWholePartType
        cHBill.Obj_Vslvoyage.CarrierNo = strCarrierNo
        cHBill.Obj_Vslvoyage.ShippingDate = dtShippingDate
        cHBill.Obj_Vslvoyage.Voyage = strVoyage
        cHBill.Obj_HBill.MakingPersonNo = strPriOpNo
        ' The bill's making date is the current day, not this row's MakingDate.
        cHBill.Obj_HBill.MakingDate = Today
        cHBill.Obj_HBill.BLSalesNo = strPriSalesNo
        ' Notes are cut to their first 255 characters; for example, a 300-character PriceNote
        ' keeps characters 1 to 255.
        cHBill.Obj_HBill.HBillNote = Left(strPriceNote, 255)
        cHBill.Obj_HBill.HBLNote = Left(strPriceContent, 255)
        cHBill.Obj_Customer.CustomerNo = strCustomerNo
        cHBill.Obj_Customer.Contactor = strContactor
        cHBill.Obj_Customer.Tel = strTel
        cHBill.Obj_Customer.Fax = strFax
        cHBill.Obj_Customer.Address = strAddress
        cHBill.Obj_Customer.ClassType = lClassType
        cHBill.Obj_Customer.DebitCount = cPreFee
        cHBill.Obj_Customer.InvoHead = strInvoHead
        cHBill.Obj_Customer.FixAgentNo = strFixAgentNo
        cHBill.Obj_Customer.FixFlag = lFixFlag
        cHBill.Obj_HBill.ClassNo = strClassNo
        cHBill.Obj_Shipper.AsignType = lFixFlag
        cHBill.Obj_Port.LoadingPortNo = strLoadingPortNo
        cHBill.Obj_Port.DeliveryPortNo = strDeliveryPort
        cHBill.Obj_Quantity.QuantityCount = lQuantityCount
        cHBill.Obj_Quantity.WeightCount = cWeightCount
        cHBill.Obj_Quantity.VolumnCount = cVolumnCount
        cHBill.Obj_Quantity.FeeWeightCount = cFeeWeightCount
        cHBill.Obj_Quantity.Package = strPackage
        If cHBill.SaveToDB Then
            ' The new H bill ID is read back from the saved bill object.
            lHBillID = cHBill.Obj_HBill.HBillID
            Dim strSQL As String
            ' The field was set directly and only this column is written, so the object stays
            ' Loaded and matches the stored row.
            strSQL = "Update PriCustomer Set HBillID=" & lHBillID & " Where PriCustomerID=" & lPriCustomerID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Containers are copied first, then fees, both with bOBL False, so each copy is
            ' attached to the new H bill only.
            Call MakingToBillCon(False, lHBillID)

            Call MakingToBillFee(False, lHBillID)

            bSave = True
        Else
            ' If the bill fails to save, nothing is linked or copied and the result stays False.
            Exit Function
        End If

        MakingHBill = bSave
    End Function
    ''' <summary>
    ''' Builds a SvcCBWholeBill order bill from this row and saves it. It then stores the new bill's
    ''' ID here and copies the containers, the fees and, when enabled, a truck bill. System values
    ''' 40 to 43 switch parts of this on and off, as described at each test.
    ''' </summary>
    Private Function MakingOrderBill(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bSave As Boolean
        Dim bLoad As Boolean
        Dim cOBL As New AWSvcMain.SvcCBWholeBill
        If lKey < 0 Then
            lKey = lPriCustomerID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        '1. Load
        bLoad = False
        If lKey = lPriCustomerID And lObjStatus = SysConst.SysObjStatusConstants.SysObj_Loaded Then
            bLoad = True
        ElseIf LoadFromDB(lKey) Then
            bLoad = True
        End If

        If Not bLoad Then Exit Function

        ' When system value 41 is 0, a row already linked to an order bill cannot make another.
        ' Any other value lets it make a new bill and relink.
        If Val(G_objService.DB_GetSystemValue(41)) = 0 Then
            If lOrderBillID > 0 Then
                MakingOrderBill = False
                Exit Function
            End If
        End If

        MakingOrderBill = False
        cOBL.SetService(G_objService)
        ' When system value 40 is above 0, the order bill takes PriceCustomerCode as its code;
        ' otherwise the bill object's own code is kept.
        If Val(G_objService.DB_GetSystemValue(40)) > 0 Then
            cOBL.Obj_OrderBill.OrderBillCode = strPriceCustomerCode
        End If
        cOBL.Obj_OrderBill.AirSeaType = lAirSeaType
        cOBL.Obj_OrderBill.ImExType = lImExType
        cOBL.Obj_OrderBill.WholePartType = lWholePartType
        cOBL.Obj_OrderBill.SalesNo = strPriSalesNo
        cOBL.Obj_OrderBill.OPNo = strPriOpNo
        ' The making person comes from service parameter 101, not from this row.
        cOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        cOBL.Obj_OrderBill.DepartmentNo = strDepartmentNo
        cOBL.Obj_OrderBill.TransModeType = lTransMode
        cOBL.Obj_OrderBill.CarrierNo = strCarrierNo
        cOBL.Obj_OrderBill.MakingDate = Today
        cOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Val(G_objService.DB_GetSystemValue(42)) > 0 Then
            ' When system value 42 is above 0, the order bill records this row's key in
            ' OrderOperateID.
            cOBL.Obj_OrderBill.OrderOperateID = lKey
        End If
        cOBL.Obj_Customer.CustomerNo = strCustomerNo
        cOBL.Obj_Customer.Contactor = strContactor
        cOBL.Obj_Customer.Tel = strTel
        cOBL.Obj_Customer.Fax = strFax
        cOBL.Obj_Customer.Address = strAddress
        cOBL.Obj_Port.LoadingPortNo = strLoadingPortNo
        cOBL.Obj_Port.DeliveryPortNo = strDeliveryPort
        cOBL.Obj_Quantity.QuantityCount = lQuantityCount
        cOBL.Obj_Quantity.WeightCount = cWeightCount
        cOBL.Obj_Quantity.VolumnCount = cVolumnCount
        cOBL.Obj_Quantity.FeeWeightCount = cFeeWeightCount
        cOBL.Obj_CargoName.CargoName = strCargoName
        If cOBL.SaveToDB() Then
            ' Set through the property, not the field. A Loaded object therefore turns Changed,
            ' and the SaveToDB on the next line writes the new OrderBillID with a full update.
            OrderBillID = cOBL.Obj_OrderBill.OrderBillID
            Call SaveToDB()
            ' Containers and fees are attached with bOBL True, and the fee copies also carry the
            ' current lHBillID.
            Call MakingToBillCon(True, lOrderBillID)

            Call MakingToBillFee(True, lOrderBillID)
            ' A truck bill is made only when system value 43 is above 0.
            If Val(G_objService.DB_GetSystemValue(43)) > 0 Then
                Call MakingToBillTruck(True, lOrderBillID)
            End If
            bSave = True
        Else
            Exit Function
        End If

        MakingOrderBill = bSave
    End Function
    ''' <summary>
    ''' Copies every PriCustomerFee row of this row into a new SvcOrderFee record on the target
    ''' bill. The IDs are gathered into a comma list, and the recordset is closed before any fee is
    ''' loaded. That way no query stays open while the copies load and save.
    ''' </summary>
    Private Sub MakingToBillFee(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim strIDs As String
        Dim i As Integer
        Dim cCusFee As AWSvcMain.PriceCustomerFee
        Dim cOrderFee As AWSvcMain.SvcOrderFee
        Dim rs As ADODB.Recordset


        strIDs = ""
        ' Source rows are found by this row's lPriCustomerID; lKey names the target bill.
        rs = G_objService.DB_ExecSelectSQL("Select PriCustomerFeeID From PriCustomerFee Where PriCustomerID=" & lPriCustomerID, False)
        Do While Not rs.EOF
            strIDs = strIDs & rs.Fields("PriCustomerFeeID").Value & ","
            rs.MoveNext()
        Loop
        rs.Close()
        If Len(strIDs) > 0 Then
            ' Drops the trailing comma; for example, rows 12 and 15 give '12,15,', which becomes
            ' '12,15'.
            strIDs = Left(strIDs, Len(strIDs) - 1)
        End If

        cCusFee = New PriceCustomerFee
        cOrderFee = New SvcOrderFee

        cCusFee.SetService(G_objService)
        cOrderFee.SetService(G_objService)

        ' Items are 1-based positions in the comma list, and an ID that fails to load is skipped
        ' without a message.
        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            If cCusFee.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then

                ' One SvcOrderFee object is reused, so its status is forced to New on each pass.
                ' That makes SaveToDB insert a new row instead of updating the previous copy.
                cOrderFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_New
                cOrderFee.AccountID = -1
                '1. 赋值
                If bOBL Then 'OBL
                    ' For an order bill the fee keeps two links: the order bill from lKey and the
                    ' H bill from this row's lHBillID. For an H bill the order link is -1.
                    cOrderFee.HBillID = lHBillID
                    cOrderFee.OrderBillID = lKey
                Else
                    cOrderFee.HBillID = lKey
                    cOrderFee.OrderBillID = -1
                End If
                cOrderFee.FeeObjectNo = cCusFee.FeeObjectNo
                cOrderFee.FeeTypeNo = cCusFee.FeeTypeNo
                cOrderFee.Unit = cCusFee.Unit
                cOrderFee.UnitPrice = cCusFee.UnitPrice
                cOrderFee.FeeAmount = cCusFee.FeeAmount
                cOrderFee.CreditDebitType = cCusFee.CreditDebitType
                cOrderFee.CurrencyType = cCusFee.CurrencyType
                cOrderFee.AccountType = cCusFee.AccountType
                cOrderFee.FeeNote = cCusFee.FeeNote
                cOrderFee.FeePayType = cCusFee.FeePayType
                cOrderFee.PrintAmount = cCusFee.PrintAmount
                cOrderFee.MakingDate = cCusFee.MakingDate
                cOrderFee.MakingPersonNo = cCusFee.MakingPersonNo
                cOrderFee.ClassNo = cCusFee.ClassNo
                cOrderFee.DepartmentNo = cCusFee.DepartmentNo
                ' Every copied fee gets DistributeType 0, whatever the source row holds.
                cOrderFee.DistributeType = 0
                '2. Save To DB
                cOrderFee.SaveToDB()

            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates one truck bill for order bill lKey from the local and destination stack and address
    ''' fields.
    ''' </summary>
    Private Sub MakingToBillTruck(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim cTruck As New AWSvcMain.SvcTruckBill
        cTruck.SetService(G_objService)
        cTruck.OrderBillID = lKey
        cTruck.GetCompanyNo = strLocalStackNo
        cTruck.LoadingAddress = strLocalAddress
        cTruck.SendingAddress = strDestAddress
        cTruck.RetCompanyNo = strDestStackNo
        cTruck.SaveToDB(0, lKey)
    End Sub
    ''' <summary>
    ''' Copies the container type and count of each PriCustomerCon row into a SvcOrderContainer on
    ''' the target bill. It uses the same collect-then-load pattern as MakingToBillFee.
    ''' </summary>
    Private Sub MakingToBillCon(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim strIDs As String
        Dim i As Integer
        Dim cCusCon As AWSvcMain.PriceCustomerCon
        Dim cOrderCon As AWSvcMain.SvcOrderContainer
        Dim rs As ADODB.Recordset


        strIDs = ""
        ' Source containers are found by this row's lPriCustomerID, not by lKey.
        rs = G_objService.DB_ExecSelectSQL("Select PriCustomerConID From PriCustomerCon Where PriCustomerID=" & lPriCustomerID, False)
        Do While Not rs.EOF
            strIDs = strIDs & rs.Fields("PriCustomerConID").Value & ","
            rs.MoveNext()
        Loop
        rs.Close()
        If Len(strIDs) > 0 Then
            strIDs = Left(strIDs, Len(strIDs) - 1)
        End If

        cCusCon = New PriceCustomerCon
        cOrderCon = New SvcOrderContainer

        cCusCon.SetService(G_objService)
        cOrderCon.SetService(G_objService)

        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            If cCusCon.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then

                ' The single reused object is set to New on each pass so that each copy inserts.
                cOrderCon.ObjStatus = SysConst.SysObjStatusConstants.SysObj_New

                cOrderCon.ContainerCount = cCusCon.ContainerCount
                cOrderCon.ContainerTypeNo = cCusCon.ContainerTypeNo

                '1. 赋值
                If bOBL Then 'OBL
                    ' This path uses the field lOrderBillID, which MakingOrderBill has just set to
                    ' the same value it passes as lKey.
                    cOrderCon.OrderBillID = lOrderBillID

                Else
                    cOrderCon.HBillID = lKey
                End If
                '2. Save To DB
                cOrderCon.SaveToDB()

            End If
        Next
    End Sub
    ''' <summary>
    ''' Looks up a sea price for this row's ports. If one is found, it adds freight fee rows for
    ''' each matching container type, then the other fees of the price's fee group. It returns True
    ''' whenever a price was found, even if no fee row results, and False otherwise, with any error
    ''' text IsInPrice set.
    ''' </summary>
    Public Function MakeFromPrice() As Boolean
        Dim bResult As Boolean
        Dim lPriSeaIndex As Integer
        Dim strGroupNo As String = ""

        bResult = False

        ' IsInPrice returns the index and also fills strGroupNo through its ByRef parameter.
        lPriSeaIndex = IsInPrice(strGroupNo)
        If lPriSeaIndex >= 0 Then

            Call MakeFromSeaFreightFee(lPriSeaIndex)

            Call MakeFromOtherFee(strGroupNo)
            bResult = True
        End If

        MakeFromPrice = bResult
    End Function
    ''' <summary>
    ''' Matches this row's container types against the container lines of price lPriSeaIndex by code
    ''' and adds fees for each match. Both sides are first flattened into comma lists whose
    ''' positions stay parallel, so the codes must not contain commas.
    ''' </summary>
    Private Function MakeFromSeaFreightFee(ByVal lPriSeaIndex As Integer) As Boolean
        Dim strCusConType As String
        Dim strCusCountType As String
        Dim strPriConType As String
        Dim strPriCountFT As String
        Dim strPriCountKB As String
        Dim rsPri As New ADODB.Recordset
        Dim rs As ADODB.Recordset
        Dim i As Integer
        Dim j As Integer
        Dim bFound As Boolean


        strCusConType = ""
        strCusCountType = ""
        strPriConType = ""
        strPriCountFT = ""
        strPriCountKB = ""

        ' Customer container types and counts become two parallel lists, for example 'T1,T2' and
        ' '2,1'.
        rs = G_objService.DB_ExecSelectSQL("Select * From PriCustomerCon Where PriCustomerID=" & lPriCustomerID, False)
        Do While Not rs.EOF
            strCusConType = strCusConType & G_objService.SB_MyTrim(rs.Fields("ContainerTypeNo").Value) & ","
            strCusCountType = strCusCountType & G_objService.SB_MyVal(rs.Fields("ContainerCount").Value) & ","

            rs.MoveNext()
        Loop
        If strCusConType <> "" Then
            strCusConType = Left(strCusConType, Len(strCusConType) - 1)
        End If
        If strCusCountType <> "" Then
            strCusCountType = Left(strCusCountType, Len(strCusCountType) - 1)
        End If

        rs.Close()
        ' Price lines are read with a static read-only recordset into three parallel lists:
        ' container type, freight amount and KB amount.
        Call G_objService.DB_GetRecordSet(rsPri, "Select * From PriSeaContainer Where PriceSeaIndex=" & lPriSeaIndex, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        Do While Not rsPri.EOF
            strPriConType = strPriConType & G_objService.SB_MyTrim(rsPri.Fields("ContainerTypeNo").Value) & ","
            strPriCountFT = strPriCountFT & G_objService.SB_MyVal(rsPri.Fields("FrtFeeAmount").Value) & ","
            strPriCountKB = strPriCountKB & G_objService.SB_MyVal(rsPri.Fields("KBFeeAmount").Value) & ","
            rsPri.MoveNext()
        Loop
        If strPriConType <> "" Then
            strPriConType = Left(strPriConType, Len(strPriConType) - 1)
        End If
        If strPriCountFT <> "" Then
            strPriCountFT = Left(strPriCountFT, Len(strPriCountFT) - 1)
        End If
        If strPriCountKB <> "" Then
            strPriCountKB = Left(strPriCountKB, Len(strPriCountKB) - 1)
        End If

        rsPri.Close()
        ' For each customer type, the first price line with the same code wins. For example, take
        ' customer types 'T1,T2' with counts '2,1' and price types 'T2,T1' with freight '900,500'
        ' and KB '0,30'. T1 matches j=2 and adds fees at 500 and 30 for 2 units; T2 matches j=1 at
        ' 900 and 0 for 1 unit. A type with no price line adds nothing.
        For i = 1 To G_objService.SB_SeperateGetCount(strCusConType, ",")
            bFound = False

            For j = 1 To G_objService.SB_SeperateGetCount(strPriConType, ",")

                If G_objService.SB_SeperateGetItem(strCusConType, i, ",") = G_objService.SB_SeperateGetItem(strPriConType, j, ",") Then
                    ' Arguments: the freight and KB prices at price position j, then the count and
                    ' type at customer position i.
                    Call MakeFromAddOneFee(Val(G_objService.SB_SeperateGetItem(strPriCountFT, j, ",")), Val(G_objService.SB_SeperateGetItem(strPriCountKB, j, ",")), Val(G_objService.SB_SeperateGetItem(strCusCountType, i, ",")), G_objService.SB_SeperateGetItem(strCusConType, i, ","))
                    Exit For
                End If
            Next
        Next
    End Function
    Private Sub MakeFromAirFreightFee()

    End Sub

    ''' <summary>
    ''' Inserts one freight fee row whose amount is unit price times count. When the KB price is
    ''' above 0, it also inserts a second row with its own fee type and CreditDebitType 0. For
    ''' example, freight 500, KB 30 and count 2 give amounts 1000 and 60.
    ''' </summary>
    Private Sub MakeFromAddOneFee(ByVal cUnitPriceFT As Decimal, ByVal cUnitPriceKB As Decimal, ByVal cUnit As Decimal, ByVal strContainerTypeNo As String)
        Dim cFee As New PriceCustomerFee
        cFee.SetService(G_objService)
        cFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_New
        cFee.PriCustomerID = lPriCustomerID
        cFee.FeeObjectNo = strCustomerNo
        ' The freight row's fee type comes from system value 6005; the KB row uses 6006.
        cFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        cFee.Unit = cUnit
        cFee.UnitPrice = cUnitPriceFT
        cFee.FeeAmount = cFee.UnitPrice * cFee.Unit
        cFee.CreditDebitType = 1
        cFee.CurrencyType = 1
        cFee.AccountType = 0
        ' The note is the container name from MT_GetFieldContent, then ' X ' and the count, for
        ' example the name followed by ' X 2'.
        cFee.FeeNote = G_objService.MT_GetFieldContent(0, strContainerTypeNo) & " X " & cFee.Unit
        cFee.FeePayType = 0
        cFee.PrintAmount = cFee.FeeAmount
        cFee.MakingDate = Today
        ' The making and latest person come from service parameter 101, and the department from
        ' parameter 100.
        cFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        cFee.LatestDate = Today
        cFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        cFee.DepartmentNo = G_objService.LG_GetParaStr(100)
        cFee.SaveToDB()

        If cUnitPriceKB > 0 Then
            ' The same object was just saved, so its status is forced back to New before the
            ' second SaveToDB.
            cFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_New
            cFee.PriCustomerID = lPriCustomerID
            cFee.FeeObjectNo = strCustomerNo
            cFee.FeeTypeNo = G_objService.DB_GetSystemValue(6006)
            cFee.Unit = cUnit
            cFee.UnitPrice = cUnitPriceKB
            cFee.FeeAmount = cFee.UnitPrice * cFee.Unit
            cFee.CreditDebitType = 0
            cFee.CurrencyType = 1
            cFee.AccountType = 0
            cFee.FeeNote = ""
            cFee.FeePayType = 0
            cFee.PrintAmount = cFee.FeeAmount
            cFee.MakingDate = Today
            cFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            cFee.LatestDate = Today
            cFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            cFee.DepartmentNo = G_objService.LG_GetParaStr(100)
            cFee.SaveToDB()
        End If
    End Sub
    ''' <summary>
    ''' Adds one PriCustomerFee row for each TsInputFee in the given fee group. The type, price and
    ''' settings come from the input fee, and the unit comes from this row's quantities through
    ''' MakeFromGetCount. An empty ID list ends the method before any object is created.
    ''' </summary>
    Private Sub MakeFromOtherFee(ByVal strFeeGroupNo As String)
        Dim strIDs As String
        Dim i As Integer
        Dim cInputFee As TsInputFee
        Dim cCusFee As PriceCustomerFee
        Dim rs As ADODB.Recordset


        strIDs = ""
        ' The group code is escaped with SB_FormatSQLString before it goes into the quoted filter.
        rs = G_objService.DB_ExecSelectSQL("Select InputFeeID From TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "'", False)
        Do While Not rs.EOF
            strIDs = strIDs & rs.Fields("InputFeeID").Value & ","
            rs.MoveNext()
        Loop
        rs.Close()
        If Len(strIDs) > 0 Then
            strIDs = Left(strIDs, Len(strIDs) - 1)
        Else
            Exit Sub
        End If

        cInputFee = New TsInputFee
        cCusFee = New PriceCustomerFee

        cInputFee.SetService(G_objService)
        cCusFee.SetService(G_objService)

        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            If cInputFee.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then
                '1. 赋值
                cCusFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_New
                cCusFee.PriCustomerID = lPriCustomerID
                cCusFee.FeeObjectNo = strCustomerNo
                cCusFee.FeeTypeNo = cInputFee.FeeTypeNo
                ' For example, unit type 0 with WeightCount 350.5 and UnitPrice 2 gives Unit 350.5
                ' and FeeAmount 701.
                cCusFee.Unit = MakeFromGetCount(cInputFee.UnitType)
                cCusFee.UnitPrice = cInputFee.UnitPrice
                cCusFee.FeeAmount = cCusFee.UnitPrice * cCusFee.Unit

                cCusFee.CreditDebitType = cInputFee.CreditDebitType
                cCusFee.CurrencyType = cInputFee.CurrencyType
                cCusFee.AccountType = cInputFee.AccountType
                cCusFee.FeeNote = cInputFee.Note
                cCusFee.FeePayType = cInputFee.FeePayType
                ' The printed amount always equals the computed amount.
                cCusFee.PrintAmount = cCusFee.FeeAmount
                cCusFee.MakingDate = Today
                cCusFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                cCusFee.LatestDate = Today
                cCusFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                cCusFee.DepartmentNo = G_objService.LG_GetParaStr(100)
                '2. Save To DB
                cCusFee.SaveToDB()

            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps an input fee's unit type to a quantity from this row: 0 is weight, 1 is volume, 4 is
    ''' fee weight, and 2 and 3 are a flat 1. Any other type gives 0, which makes the fee amount 0.
    ''' </summary>
    Private Function MakeFromGetCount(ByVal lUnitType As Integer) As Decimal
        Dim cUnit As Decimal
        cUnit = 0
        Select Case lUnitType
            Case 0
                cUnit = cWeightCount
            Case 1
                cUnit = cVolumnCount
            Case 2
                cUnit = 1
            Case 3 '票
                cUnit = 1
            Case 4
                cUnit = cFeeWeightCount
        End Select
        MakeFromGetCount = cUnit
    End Function
    ''' <summary>
    ''' Returns the PriceSeaIndex of a sea price, or -1 if none matches. A match needs a port row
    ''' with this row's loading and delivery ports and a carrier equal to the company number from
    ''' system value 10005. The fee group code comes back through strFeeGroupCode, which is emptied
    ''' first. strErrorMsg is cleared too, so an earlier error does not carry over.
    ''' </summary>
    Private Function IsInPrice(ByRef strFeeGroupCode As String) As Integer
        Dim rs As ADODB.Recordset
        Dim strCompanyNo As String
        Dim strSQL As String
        Dim lIndex As Integer

        strCompanyNo = G_objService.DB_GetSystemValue(10005)
        strErrorMsg = ""
        lIndex = -1
        strFeeGroupCode = ""

        ' Without a company number no query runs, and the error text says so.
        If strCompanyNo <> "" Then

            ' Only type 0 runs a query. Type 1, type 2 and any other value leave the result at -1
            ' with no error text.
            Select Case lPriCustomerType
                Case 1
                    strSQL = ""
                Case 0

                    strSQL = "Select PriSea.PriceSeaIndex,FeeGroupCode From PriSea,PriSeaPort Where PriSea.PriceSeaIndex=PriSeaPort.PriceSeaIndex" & _
                    " And (LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "') And (DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPort) & "') And CarrierNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "'"

                    rs = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not rs.EOF Then
                        ' If several price rows match, the first row the query returns is used.
                        lIndex = rs.Fields("PriceSeaIndex").Value
                        strFeeGroupCode = G_objService.SB_MyTrim(rs.Fields("FeeGroupCode").Value)
                    Else
                        strErrorMsg = "未找到本公司海运此港口的对外报价!"
                    End If
                    rs.Close()
                Case 2


            End Select

        Else
            strErrorMsg = "请在系统设置里设定当前公司的编号!"
        End If

        IsInPrice = lIndex
    End Function

    ''' <summary>
    ''' Fills PriceCustomerCode from FL_GenerateFlowNo with argument 15, but only when the code is
    ''' blank. If the generator returns an empty string, the code stays blank.
    ''' </summary>
    Private Sub SetFlowNo()
        If strPriceCustomerCode = "" Then
            Dim strFlowNo As String
            strFlowNo = G_objService.FL_GenerateFlowNo(15, "")
            If strFlowNo <> "" Then
                strPriceCustomerCode = strFlowNo
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the looked-up contact fields and ClassType straight into the fields, so
    ''' ChangeObjStatus does not run again. An empty CustomerNo or a missing MTObject row leaves the
    ''' old values. There is no error handler, so a failure here surfaces from the CustomerNo
    ''' setter.
    ''' </summary>
    Private Sub SetCustomer()
        If strCustomerNo <> "" Then
            Dim rs As ADODB.Recordset
            rs = G_objService.DB_ExecSelectSQL("Select LinkMan1,Tel1,Fax1,ClassType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'", False)
            If Not rs.EOF Then
                strContactor = G_objService.SB_MyTrim(rs.Fields("LinkMan1").Value)
                strTel = G_objService.SB_MyTrim(rs.Fields("Tel1").Value)
                strFax = G_objService.SB_MyTrim(rs.Fields("Fax1").Value)
                ' The value is read as trimmed text and converted implicitly to the Integer field.
                lClassType = G_objService.SB_MyTrim(rs.Fields("ClassType").Value)
            End If
            rs.Close()
        End If
    End Sub
End Class
