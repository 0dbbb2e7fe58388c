' Keeps one row of the SvcTruckBill table in memory as typed fields and moves it to and from the
' database through the shared G_objService connection, tracking whether the in-memory copy is new,
' unchanged or edited. LoadFromDB reads a row into the fields and marks the object Old. Every
' tracked property setter turns Old into Updated. SaveToDB then inserts a Copy object or updates
' an Updated one by building SQL text, and Delete removes the row and unlinks SvcOrderBill,
' SvcOrderContainer and SvcHBill rows that pointed at it. An insert through SaveToDB first fills a
' flow number, container codes from the linked order and contact details from a customer's
' template truck bill, then ties the new id back to the order. SetService must run before any
' database method, because each of them reads G_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
''' <summary>
''' A freshly constructed instance is in Copy status with every id at -1, so its first successful
''' SaveToDB inserts a row. After LoadFromDB it is Old, and only a changed tracked field moves it to
''' Updated. The private fields mirror the SvcTruckBill columns one to one, and each is read,
''' written and cleared in several places below.
''' </summary>
Public Class SvcTruckBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: Copy inserts, Updated updates, and Old sends nothing but still
    ''' returns True. Any other value fails. ClearData sets Copy, a successful load or save sets
    ''' Old, and ChangeObjStatus moves Old to Updated.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Explicit failure messages replace this text, while the L1 and L0 handlers append the current
    ''' runtime error text to it. Nothing in this class clears it, so a runtime error raised without
    ''' an explicit message adds to whatever an earlier call left.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the stored row, with -1 meaning none yet. LoadDataFromDB never sets it;
    ''' LoadFromDB does after a successful read, and an insert replaces it with the id returned by
    ''' DB_GetInsertID.
    ''' </summary>
    Private lTruckBillID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strTruckBillCode As String
    Private strTruckCompanyNo As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    ''' <summary>
    ''' Filled from service parameter 100 only while empty, once in SetService and again just before
    ''' an insert in SaveToDB.
    ''' </summary>
    Private strDepartmentNo As String
    Private strClassNo As String
    Private strArrangePersonNo As String
    Private dtArrangeDate As Date
    Private strOverPersonNo As String
    Private dtOverDate As Date
    Private lStatusTruckFlag As Integer
    Private strGetCompanyNo As String
    Private strGettingAddress As String
    Private strGetContactor As String
    Private strGetTel As String
    Private strGetFax As String
    Private strLoadCompanyNo As String
    Private strLoadingAddress As String
    Private strLoadContactor As String
    Private strLoadTel As String
    Private strLoadFax As String
    Private strSendCompanyNo As String
    Private strSendingAddress As String
    Private strSendContactor As String
    Private strSendTel As String
    Private strSendFax As String
    Private strRetCompanyNo As String
    Private strReturnAddress As String
    Private strRetContactor As String
    Private strRetTel As String
    Private strRetFax As String
    Private strTruckNote As String
    Private dtProcessFrmDate As Date
    Private dtProcessToDate As Date
    Private strProcessNote As String
    Private strTruckFeeNote As String
    Private strTkContainerChar As String
    Private strTkContainerCode As String
    Private strTkSealCode As String
    Private dtGetBegDate As Date
    Private dtLoadBegDate As Date
    Private dtSendBegDate As Date
    Private dtRetBegDate As Date
    Private strTruckCode As String
    Private lTruckCarType As Integer
    Private cDistantCount As Decimal
    Private cOilCount As Decimal
    Private cTrkQtyCount As Decimal
    Private cCarQtyCount As Decimal
    Private cBadQtyCount As Decimal
    Private strTruckDriverName As String
    Private strLoadingProvinceNo As String
    Private strLoadingCityNo As String
    Private strLoadingAreaNo As String
    Private strLoadingDestination As String
    Private strDeliveryProvinceNo As String
    Private strDeliveryCityNo As String
    Private strDeliveryAreaNo As String
    Private strDeliveryDestination As String
    Private cTrkWeightCount As Decimal
    Private cTrkVolumnCount As Decimal
    ''' <summary>
    ''' The five Out ids, like TransBillID and ConBillID, clear to -1 in ClearData, while the
    ''' Integer type and flag fields clear to 0. A zero in one of these ids therefore came from the
    ''' database or from a caller, not from clearing.
    ''' </summary>
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer
    Private lTruckBillType As Integer
    Private strTruckLoadNo As String
    Private strTruckDestNo As String
    Private lTransferResult As Integer
    Private strTrkResultPerSon As String
    Private dtTrkResultDate As Date
    Private cFeeWeightCount As Decimal
    Private strTrkResultNote As String
    Private lTransportType As Integer
    Private strTruckCompanyContactNo As String
    Private strTruckCompanyTel As String
    Private strTruckCompanyFax As String
    Private strTruckCompanyEmail As String
    Private lTrkAirSeaType As Integer
    Private lTrkRoadType As Integer
    Private lTruckWholeType As Integer
    Private lTransBillID As Integer
    Private lConBillID As Integer

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object starts in Copy status with ids at -1
    ''' and dates at 1900-01-01, ready to be inserted. No connection is set here, so call SetService
    ''' next.
    ''' </summary>
    Public Sub New()

        Call SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Returns False and leaves G_objService unchanged when the passed service reports no
    ''' connection. On success it also fills an empty DepartmentNo from parameter 100. A department
    ''' set before this call is kept, and the default is written straight to the field, so the
    ''' status does not change.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
            If strDepartmentNo = "" Then
                strDepartmentNo = G_objService.LG_GetParaStr(100)
            End If
        Else
            SetService = False
        End If

    End Function


    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus, so a caller can force the path of the next SaveToDB.
    ''' For example, setting Updated on a loaded object makes SaveToDB rewrite every column even
    ''' though no property changed.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
    ''' Unlike the other setters, this one neither compares nor calls ChangeObjStatus, so changing
    ''' the id alone leaves the status as it was. An Old object pointed at another id saves nothing
    ''' until a tracked field changes. An Updated one writes its fields over the row with the new
    ''' id.
    ''' </summary>
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            lTruckBillID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each tracked setter assigns only when the value differs and then calls ChangeObjStatus, so
    ''' writing the same value back keeps an Old object Old. OrderBillID also drives SetDefault,
    ''' LoadPriCustomerTruckBill and the link updates in SaveToDB on insert, and any of these that
    ''' tests the order id skips its work when the id is 0 or below.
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

    ''' <summary>
    ''' A value above 0 adds the direct SvcHBill link update in SaveToDB after an insert. The
    ''' cleared value -1 skips that statement, but the joined update through the order can still
    ''' link an SvcHBill row.
    ''' </summary>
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

    ''' <summary>
    ''' An empty code is replaced by a generated flow number in SetFlowNo when SaveToDB inserts. A
    ''' code set here, or one kept by CopyFromDB, is inserted as it is.
    ''' </summary>
    Public Property TruckBillCode() As String
        Get
            TruckBillCode = strTruckBillCode
        End Get
        Set(ByVal Value As String)
            If strTruckBillCode <> Value Then
                strTruckBillCode = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On insert through SaveToDB, this value and the other contact, address and company fields are
    ''' replaced by the template bill's values whenever LoadPriCustomerTruckBill finds one, even if
    ''' the caller set them here.
    ''' </summary>
    Public Property TruckCompanyNo() As String
        Get
            TruckCompanyNo = strTruckCompanyNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyNo <> Value Then
                strTruckCompanyNo = Value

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

    ''' <summary>
    ''' Dates use 1900-01-01 as the cleared value and reach SQL as quoted 'yyyy-MM-dd HH:mm:ss'
    ''' text, so a cleared MakingDate is stored as 1900-01-01 00:00:00.
    ''' </summary>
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

    ''' <summary>
    ''' An empty value is not final for a new bill, because SaveToDB refills it from parameter 100
    ''' before inserting. An update, by contrast, writes it as empty.
    ''' </summary>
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

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrangePersonNo() As String
        Get
            ArrangePersonNo = strArrangePersonNo
        End Get
        Set(ByVal Value As String)
            If strArrangePersonNo <> Value Then
                strArrangePersonNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrangeDate() As Date
        Get
            ArrangeDate = dtArrangeDate
        End Get
        Set(ByVal Value As Date)
            If dtArrangeDate <> Value Then
                dtArrangeDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Goes into the delete log line from GetLogString, together with the ids, code and dates.
    ''' </summary>
    Public Property StatusTruckFlag() As Integer
        Get
            StatusTruckFlag = lStatusTruckFlag
        End Get
        Set(ByVal Value As Integer)
            If lStatusTruckFlag <> Value Then
                lStatusTruckFlag = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' One of the fields LoadPriCustomerTruckBill overwrites on insert; numeric fields other than
    ''' TruckCarType, DistantCount and OilCount are never taken from the template.
    ''' </summary>
    Public Property GetCompanyNo() As String
        Get
            GetCompanyNo = strGetCompanyNo
        End Get
        Set(ByVal Value As String)
            If strGetCompanyNo <> Value Then
                strGetCompanyNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GettingAddress() As String
        Get
            GettingAddress = strGettingAddress
        End Get
        Set(ByVal Value As String)
            If strGettingAddress <> Value Then
                strGettingAddress = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GetContactor() As String
        Get
            GetContactor = strGetContactor
        End Get
        Set(ByVal Value As String)
            If strGetContactor <> Value Then
                strGetContactor = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GetTel() As String
        Get
            GetTel = strGetTel
        End Get
        Set(ByVal Value As String)
            If strGetTel <> Value Then
                strGetTel = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GetFax() As String
        Get
            GetFax = strGetFax
        End Get
        Set(ByVal Value As String)
            If strGetFax <> Value Then
                strGetFax = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadCompanyNo() As String
        Get
            LoadCompanyNo = strLoadCompanyNo
        End Get
        Set(ByVal Value As String)
            If strLoadCompanyNo <> Value Then
                strLoadCompanyNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingAddress() As String
        Get
            LoadingAddress = strLoadingAddress
        End Get
        Set(ByVal Value As String)
            If strLoadingAddress <> Value Then
                strLoadingAddress = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadContactor() As String
        Get
            LoadContactor = strLoadContactor
        End Get
        Set(ByVal Value As String)
            If strLoadContactor <> Value Then
                strLoadContactor = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadTel() As String
        Get
            LoadTel = strLoadTel
        End Get
        Set(ByVal Value As String)
            If strLoadTel <> Value Then
                strLoadTel = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadFax() As String
        Get
            LoadFax = strLoadFax
        End Get
        Set(ByVal Value As String)
            If strLoadFax <> Value Then
                strLoadFax = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendCompanyNo() As String
        Get
            SendCompanyNo = strSendCompanyNo
        End Get
        Set(ByVal Value As String)
            If strSendCompanyNo <> Value Then
                strSendCompanyNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendingAddress() As String
        Get
            SendingAddress = strSendingAddress
        End Get
        Set(ByVal Value As String)
            If strSendingAddress <> Value Then
                strSendingAddress = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendContactor() As String
        Get
            SendContactor = strSendContactor
        End Get
        Set(ByVal Value As String)
            If strSendContactor <> Value Then
                strSendContactor = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendTel() As String
        Get
            SendTel = strSendTel
        End Get
        Set(ByVal Value As String)
            If strSendTel <> Value Then
                strSendTel = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendFax() As String
        Get
            SendFax = strSendFax
        End Get
        Set(ByVal Value As String)
            If strSendFax <> Value Then
                strSendFax = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RetCompanyNo() As String
        Get
            RetCompanyNo = strRetCompanyNo
        End Get
        Set(ByVal Value As String)
            If strRetCompanyNo <> Value Then
                strRetCompanyNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnAddress() As String
        Get
            ReturnAddress = strReturnAddress
        End Get
        Set(ByVal Value As String)
            If strReturnAddress <> Value Then
                strReturnAddress = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RetContactor() As String
        Get
            RetContactor = strRetContactor
        End Get
        Set(ByVal Value As String)
            If strRetContactor <> Value Then
                strRetContactor = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RetTel() As String
        Get
            RetTel = strRetTel
        End Get
        Set(ByVal Value As String)
            If strRetTel <> Value Then
                strRetTel = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RetFax() As String
        Get
            RetFax = strRetFax
        End Get
        Set(ByVal Value As String)
            If strRetFax <> Value Then
                strRetFax = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckNote() As String
        Get
            TruckNote = strTruckNote
        End Get
        Set(ByVal Value As String)
            If strTruckNote <> Value Then
                strTruckNote = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProcessFrmDate() As Date
        Get
            ProcessFrmDate = dtProcessFrmDate
        End Get
        Set(ByVal Value As Date)
            If dtProcessFrmDate <> Value Then
                dtProcessFrmDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProcessToDate() As Date
        Get
            ProcessToDate = dtProcessToDate
        End Get
        Set(ByVal Value As Date)
            If dtProcessToDate <> Value Then
                dtProcessToDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProcessNote() As String
        Get
            ProcessNote = strProcessNote
        End Get
        Set(ByVal Value As String)
            If strProcessNote <> Value Then
                strProcessNote = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckFeeNote() As String
        Get
            TruckFeeNote = strTruckFeeNote
        End Get
        Set(ByVal Value As String)
            If strTruckFeeNote <> Value Then
                strTruckFeeNote = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' For a new bill tied to an order, SetDefault fills this from the order's AllContainerChar
    ''' only while it is still empty, so a value set here before saving wins over the order's value.
    ''' </summary>
    Public Property TkContainerChar() As String
        Get
            TkContainerChar = strTkContainerChar
        End Get
        Set(ByVal Value As String)
            If strTkContainerChar <> Value Then
                strTkContainerChar = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TkContainerCode() As String
        Get
            TkContainerCode = strTkContainerCode
        End Get
        Set(ByVal Value As String)
            If strTkContainerCode <> Value Then
                strTkContainerCode = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled on insert from AllSealCode under the same empty-only rule as the other two container
    ''' fields.
    ''' </summary>
    Public Property TkSealCode() As String
        Get
            TkSealCode = strTkSealCode
        End Get
        Set(ByVal Value As String)
            If strTkSealCode <> Value Then
                strTkSealCode = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GetBegDate() As Date
        Get
            GetBegDate = dtGetBegDate
        End Get
        Set(ByVal Value As Date)
            If dtGetBegDate <> Value Then
                dtGetBegDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadBegDate() As Date
        Get
            LoadBegDate = dtLoadBegDate
        End Get
        Set(ByVal Value As Date)
            If dtLoadBegDate <> Value Then
                dtLoadBegDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendBegDate() As Date
        Get
            SendBegDate = dtSendBegDate
        End Get
        Set(ByVal Value As Date)
            If dtSendBegDate <> Value Then
                dtSendBegDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RetBegDate() As Date
        Get
            RetBegDate = dtRetBegDate
        End Get
        Set(ByVal Value As Date)
            If dtRetBegDate <> Value Then
                dtRetBegDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Value As String)
            If strTruckCode <> Value Then
                strTruckCode = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCarType() As Integer
        Get
            TruckCarType = lTruckCarType
        End Get
        Set(ByVal Value As Integer)
            If lTruckCarType <> Value Then
                lTruckCarType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal counts are appended to the SQL unquoted through ToString. This one, OilCount and
    ''' TruckCarType are the only non-string values copied from a template bill.
    ''' </summary>
    Public Property DistantCount() As Decimal
        Get
            DistantCount = cDistantCount
        End Get
        Set(ByVal Value As Decimal)
            If cDistantCount <> Value Then
                cDistantCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OilCount() As Decimal
        Get
            OilCount = cOilCount
        End Get
        Set(ByVal Value As Decimal)
            If cOilCount <> Value Then
                cOilCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkQtyCount() As Decimal
        Get
            TrkQtyCount = cTrkQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkQtyCount <> Value Then
                cTrkQtyCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarQtyCount() As Decimal
        Get
            CarQtyCount = cCarQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cCarQtyCount <> Value Then
                cCarQtyCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadQtyCount() As Decimal
        Get
            BadQtyCount = cBadQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cBadQtyCount <> Value Then
                cBadQtyCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckDriverName() As String
        Get
            TruckDriverName = strTruckDriverName
        End Get
        Set(ByVal Value As String)
            If strTruckDriverName <> Value Then
                strTruckDriverName = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingProvinceNo() As String
        Get
            LoadingProvinceNo = strLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If strLoadingProvinceNo <> Value Then
                strLoadingProvinceNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingCityNo() As String
        Get
            LoadingCityNo = strLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If strLoadingCityNo <> Value Then
                strLoadingCityNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingAreaNo() As String
        Get
            LoadingAreaNo = strLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If strLoadingAreaNo <> Value Then
                strLoadingAreaNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingDestination() As String
        Get
            LoadingDestination = strLoadingDestination
        End Get
        Set(ByVal Value As String)
            If strLoadingDestination <> Value Then
                strLoadingDestination = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryProvinceNo() As String
        Get
            DeliveryProvinceNo = strDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryProvinceNo <> Value Then
                strDeliveryProvinceNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryCityNo() As String
        Get
            DeliveryCityNo = strDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryCityNo <> Value Then
                strDeliveryCityNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryAreaNo() As String
        Get
            DeliveryAreaNo = strDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryAreaNo <> Value Then
                strDeliveryAreaNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryDestination() As String
        Get
            DeliveryDestination = strDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If strDeliveryDestination <> Value Then
                strDeliveryDestination = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkWeightCount() As Decimal
        Get
            TrkWeightCount = cTrkWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkWeightCount <> Value Then
                cTrkWeightCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkVolumnCount() As Decimal
        Get
            TrkVolumnCount = cTrkVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkVolumnCount <> Value Then
                cTrkVolumnCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckBillType() As Integer
        Get
            TruckBillType = lTruckBillType
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillType <> Value Then
                lTruckBillType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckLoadNo() As String
        Get
            TruckLoadNo = strTruckLoadNo
        End Get
        Set(ByVal Value As String)
            If strTruckLoadNo <> Value Then
                strTruckLoadNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckDestNo() As String
        Get
            TruckDestNo = strTruckDestNo
        End Get
        Set(ByVal Value As String)
            If strTruckDestNo <> Value Then
                strTruckDestNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransferResult() As Integer
        Get
            TransferResult = lTransferResult
        End Get
        Set(ByVal Value As Integer)
            If lTransferResult <> Value Then
                lTransferResult = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkResultPerSon() As String
        Get
            TrkResultPerSon = strTrkResultPerSon
        End Get
        Set(ByVal Value As String)
            If strTrkResultPerSon <> Value Then
                strTrkResultPerSon = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkResultDate() As Date
        Get
            TrkResultDate = dtTrkResultDate
        End Get
        Set(ByVal Value As Date)
            If dtTrkResultDate <> Value Then
                dtTrkResultDate = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeWeightCount() As Decimal
        Get
            FeeWeightCount = cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkResultNote() As String
        Get
            TrkResultNote = strTrkResultNote
        End Get
        Set(ByVal Value As String)
            If strTrkResultNote <> Value Then
                strTrkResultNote = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransportType() As Integer
        Get
            TransportType = lTransportType
        End Get
        Set(ByVal Value As Integer)
            If lTransportType <> Value Then
                lTransportType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyContactNo() As String
        Get
            TruckCompanyContactNo = strTruckCompanyContactNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyContactNo <> Value Then
                strTruckCompanyContactNo = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyTel() As String
        Get
            TruckCompanyTel = strTruckCompanyTel
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyTel <> Value Then
                strTruckCompanyTel = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyFax() As String
        Get
            TruckCompanyFax = strTruckCompanyFax
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyFax <> Value Then
                strTruckCompanyFax = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyEmail() As String
        Get
            TruckCompanyEmail = strTruckCompanyEmail
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyEmail <> Value Then
                strTruckCompanyEmail = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkAirSeaType() As Integer
        Get
            TrkAirSeaType = lTrkAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lTrkAirSeaType <> Value Then
                lTrkAirSeaType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkRoadType() As Integer
        Get
            TrkRoadType = lTrkRoadType
        End Get
        Set(ByVal Value As Integer)
            If lTrkRoadType <> Value Then
                lTrkRoadType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckWholeType() As Integer
        Get
            TruckWholeType = lTruckWholeType
        End Get
        Set(ByVal Value As Integer)
            If lTruckWholeType <> Value Then
                lTruckWholeType = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransBillID() As Integer
        Get
            TransBillID = lTransBillID
        End Get
        Set(ByVal Value As Integer)
            If lTransBillID <> Value Then
                lTransBillID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last column in both generated statements, so a field added after it needs comma changes in
    ''' GetUpdateSQL and in both lists of GetInsertSQL.
    ''' </summary>
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current TruckBillID when lKey is omitted or negative, and
    ''' marks the object Old. With no usable key it returns False at once and leaves the fields,
    ''' status and message untouched. Every other failure (no connection, no row, or a runtime
    ''' error) goes to L1, which clears every field and appends to the message, so a failed load
    ''' does not leave a partly filled object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean

        ' Example: a loaded object with id 57 that calls LoadFromDB() reloads row 57 and discards
        ' unsaved edits. A new object with id -1 returns False.
        If lKey < 0 Then
            lKey = lTruckBillID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        bResult = False

        ' The connection is checked again on each call; SetService only checked it when the
        ' service was stored.
        If G_objService.DB_IsConnect Then
            ' lTruckBillID is set only after LoadDataFromDB succeeds, because that helper fills
            ' every field except the key.
            If LoadDataFromDB(lKey) Then
                lTruckBillID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set directly rather than through ChangeObjStatus, because the fields now
        ' match the stored row.
        lObjStatus = SysObjStatusConstants.Old

        ' bResult is True whenever this line is reached, since every failure above jumps to L1.
        LoadFromDB = bResult

        Exit Function

L1:
        ' Clearing also resets the status to Copy and the id to -1, so a later SaveToDB on this
        ' object inserts a new row instead of touching the row that failed to load.
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    'Copy对象
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Prepares the object to be saved as a new row. The key falls back to the current id as in
        ' LoadFromDB, and each success path ends with id -1 and status Copy, so the next SaveToDB
        ' inserts. The loaded TruckBillCode is kept, so SetFlowNo generates no new code unless the
        ' caller clears it. OrderBillID stays too, so the insert's link updates touch only order
        ' rows whose TruckBillID is still 0 or below.
        If lKey < 0 Then
            lKey = lTruckBillID
        End If

        ' A negative key returns False without touching the fields or the message.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTruckBillID And lObjStatus = SysObjStatusConstants.Old Then
            lTruckBillID = -1
            'Copy 对象不可以采用对象本身.所以要先装载到别的对象上再CopyFromDB.
            lObjStatus = SysObjStatusConstants.Copy
            ' Nothing is reloaded here. Status Old means the fields still match the stored row.
            ' The id becomes -1 as after a reload below, and SaveToDB inserts and sets the
            ' new one.
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' LoadFromDB has already replaced every field with the other row. A failed load has
            ' already cleared them, and that case returns False below.
            lTruckBillID = -1
            lObjStatus = SysObjStatusConstants.Copy
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True on success. Old is a no-op that
    ''' still returns True. A failure appends to the message and returns False without changing the
    ''' status, so a failed insert stays Copy, although lTruckBillID then holds whatever
    ''' DB_GetInsertID returned.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        '数据库未联接则退出
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case Is = SysObjStatusConstants.Copy

                    ' The order of preparation matters. Department and flow number come first,
                    ' then the SetDefault container codes, then LoadPriCustomerTruckBill, whose
                    ' template values overwrite contact and address fields set earlier or by the
                    ' caller. All of this must finish before GetInsertSQL reads the fields.
                    If strDepartmentNo = "" Then
                        strDepartmentNo = G_objService.LG_GetParaStr(100)
                    End If
                    Call SetFlowNo()
                    Call SetDefault()

                    Call LoadPriCustomerTruckBill(lOrderBillID)

                    strSQL = GetInsertSQL()
                    ' The new id comes back from the service. A value of 0 or below is treated as
                    ' failure and jumps to L1 with the insert-error message.
                    lTruckBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTruckBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.Old
                        '新增成功,但还没设置订单运输单号

                        SaveToDB = True
                        strSQL = ""
                        ' Link updates are built only for a bill tied to an order and only when
                        ' system value 236 is above 0. VB And does not short-circuit, so that
                        ' system value is read even without an order. Each statement's
                        ' TruckBillID<=0 guard leaves rows already tied to another truck bill
                        ' alone. Example: new id 57, order 12 and HBill 8 set TruckBillID=57 on
                        ' order 12 and on SvcHBill 8 if they are unlinked.
                        If lOrderBillID > 0 And Val(G_objService.DB_GetSystemValue(236)) > 0.0 Then
                            strSQL = "Update SvcOrderBill Set TruckBillID=" + lTruckBillID.ToString + " Where TruckBillID<=0 And (OrderBillID=" + lOrderBillID.ToString + ")" + vbNewLine
                            If lHBillID > 0 Then
                                strSQL = strSQL + "Update SvcHBill Set TruckBillID=" + lTruckBillID.ToString + " Where TruckBillID<=0 And (HBillID=" + lHBillID.ToString + ")" + vbNewLine
                            End If

                            ' This statement reaches the SvcHBill row through the order's own
                            ' HBillID, so it can link that row even when this object's HBillID is
                            ' -1.
                            strSQL = strSQL + "Update SvcHBill Set TruckBillID=" & lTruckBillID & " From SvcOrderBill,SvcHBill Where SvcOrderBill.HBillID=SvcHBill.HBillID And SvcOrderBill.HBillID>0 And SvcHBill.TruckBillID<=0 And (SvcOrderBill.OrderBillID=" & lOrderBillID & ")"

                            G_objService.DB_ExecSelectSQL(strSQL, False)
                        End If

                        ' Runs for every successful insert with the arguments 6, 0 and the new id,
                        ' whether or not link statements were built.
                        ExecProcedure(G_objService, 6, 0, lTruckBillID, 0, "", "")
                        If strSQL <> "" Then
                            Call G_objService.DB_ExecUpdateSQL(strSQL, False)
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' An update rewrites every column from the current fields, keyed by lTruckBillID.
                ' ExecProcedure then runs with 6, 1 and the id, the same call that
                ' CaculateContainer makes.
                Case Is = SysObjStatusConstants.Updated
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Old
                        SaveToDB = True
                        ExecProcedure(G_objService, 6, 1, lTruckBillID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so no SQL is sent and no
                ' procedure runs.
                Case Is = SysObjStatusConstants.Old
                    SaveToDB = True
                ' Deleted and any unlisted status end here and fail with the state-error message.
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
        ' Appends the current runtime error text to any message set before the jump.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function



    ''' <summary>
    ''' Follows the same status rules as SaveToDB but writes only this table. It applies no
    ''' department default, no flow number, no container or template defaults, no order or SvcHBill
    ''' link updates and no ExecProcedure call. A caller inserting through this path must set
    ''' TruckBillCode and DepartmentNo itself if they are wanted.
    ''' </summary>
    Public Function SaveToDBTMS() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        '数据库未联接则退出
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case Is = SysObjStatusConstants.Copy
                    strSQL = GetInsertSQL()
                    ' As in SaveToDB, an id of 0 or below after the insert counts as failure, and
                    ' the status stays Copy.
                    lTruckBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTruckBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.Old
                        SaveToDBTMS = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case Is = SysObjStatusConstants.Updated
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Old
                        SaveToDBTMS = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case Is = SysObjStatusConstants.Old
                    SaveToDBTMS = True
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDBTMS = False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey (or for the current id) and, in the same batch, resets TruckBillID
    ''' to -1 on SvcOrderBill, SvcOrderContainer and SvcHBill rows that pointed at it. It first
    ''' reloads the row with LoadFromDB, which discards unsaved edits, so the log line describes the
    ''' stored bill. On success the object ends cleared in Copy status. A failed reload leaves it
    ''' cleared as LoadFromDB does, and a failed batch leaves the loaded values in place.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bResult As Boolean

        On Error GoTo L1
        If lKey < 0 Then
            lKey = lTruckBillID
        End If

        ' A missing key fails before any database call. Here the message is replaced, not
        ' appended, and L1 is not used.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        Else
            bResult = False
        End If

        If G_objService.DB_IsConnect Then
            If LoadFromDB(lKey) Then
                ' Example: key 57 builds four statements separated by new lines. The first deletes
                ' row 57, and the next three set TruckBillID=-1 wherever it is 57 in SvcOrderBill,
                ' SvcOrderContainer and SvcHBill.
                strSQL = "Delete SvcTruckBill Where TruckBillID= " & lKey & vbNewLine
                strSQL = strSQL & "Update SvcOrderBill Set TruckBillID=-1 Where TruckBillID= " & lKey & vbNewLine

                strSQL = strSQL & "Update SvcOrderContainer Set TruckBillID=-1 Where TruckBillID= " & lKey & vbNewLine

                strSQL = strSQL & "Update SvcHBill Set TruckBillID=-1 Where TruckBillID= " & lKey

                ' Runs with 6, 2 and the key before the batch executes, while the row and its
                ' links still exist.
                ExecProcedure(G_objService, 6, 2, lKey, 0, "", "")
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' The status becomes Copy at once, and ClearData below sets it again along
                    ' with every field.
                    lObjStatus = SysObjStatusConstants.Copy
                    bResult = True

                    ' The log line is built from the fields loaded above, before ClearData wipes
                    ' them at the end.
                    G_objService.LG_WriteToLog(GetLogString(), 0)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Call ClearData()

        Delete = bResult
        Exit Function

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row into the fields directly, bypassing the setters so the status is not touched;
    ''' the caller sets the key and the status. No row gives False with no message, and a runtime
    ''' error appends its text and closes the recordset if it is still open. Every column read here
    ''' must exist in SvcTruckBill, or the first missing one raises an error and the load fails.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsData As ADODB.Recordset

        ' The Integer key is concatenated into the query, so the text is a plain number such as
        ' TruckBillID = 57.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcTruckBill Where TruckBillID = " & lKey, False)

        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()

            Exit Function

        Else
            ' True is set before the field reads. If one of them raises an error, L0 sets the
            ' result back to False.
            LoadDataFromDB = True
        End If

        'Load数据
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        ' Integer and Decimal fields go through SB_MyVal, strings through SB_MyTrim and dates
        ' through DB_MyDate. A new column needs the matching helper here plus entries in
        ' GetUpdateSQL, GetInsertSQL and ClearData.
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        strTruckBillCode = G_objService.SB_MyTrim(rsData.Fields("TruckBillCode").Value)
        strTruckCompanyNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        strArrangePersonNo = G_objService.SB_MyTrim(rsData.Fields("ArrangePersonNo").Value)
        dtArrangeDate = G_objService.DB_MyDate(rsData.Fields("ArrangeDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OverPersonNo").Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
        lStatusTruckFlag = G_objService.SB_MyVal(rsData.Fields("StatusTruckFlag").Value)
        strGetCompanyNo = G_objService.SB_MyTrim(rsData.Fields("GetCompanyNo").Value)
        strGettingAddress = G_objService.SB_MyTrim(rsData.Fields("GettingAddress").Value)
        strGetContactor = G_objService.SB_MyTrim(rsData.Fields("GetContactor").Value)
        strGetTel = G_objService.SB_MyTrim(rsData.Fields("GetTel").Value)
        strGetFax = G_objService.SB_MyTrim(rsData.Fields("GetFax").Value)
        strLoadCompanyNo = G_objService.SB_MyTrim(rsData.Fields("LoadCompanyNo").Value)
        strLoadingAddress = G_objService.SB_MyTrim(rsData.Fields("LoadingAddress").Value)
        strLoadContactor = G_objService.SB_MyTrim(rsData.Fields("LoadContactor").Value)
        strLoadTel = G_objService.SB_MyTrim(rsData.Fields("LoadTel").Value)
        strLoadFax = G_objService.SB_MyTrim(rsData.Fields("LoadFax").Value)
        strSendCompanyNo = G_objService.SB_MyTrim(rsData.Fields("SendCompanyNo").Value)
        strSendingAddress = G_objService.SB_MyTrim(rsData.Fields("SendingAddress").Value)
        strSendContactor = G_objService.SB_MyTrim(rsData.Fields("SendContactor").Value)
        strSendTel = G_objService.SB_MyTrim(rsData.Fields("SendTel").Value)
        strSendFax = G_objService.SB_MyTrim(rsData.Fields("SendFax").Value)
        strRetCompanyNo = G_objService.SB_MyTrim(rsData.Fields("RetCompanyNo").Value)
        strReturnAddress = G_objService.SB_MyTrim(rsData.Fields("ReturnAddress").Value)
        strRetContactor = G_objService.SB_MyTrim(rsData.Fields("RetContactor").Value)
        strRetTel = G_objService.SB_MyTrim(rsData.Fields("RetTel").Value)
        strRetFax = G_objService.SB_MyTrim(rsData.Fields("RetFax").Value)
        strTruckNote = G_objService.SB_MyTrim(rsData.Fields("TruckNote").Value)
        dtProcessFrmDate = G_objService.DB_MyDate(rsData.Fields("ProcessFrmDate").Value)
        dtProcessToDate = G_objService.DB_MyDate(rsData.Fields("ProcessToDate").Value)
        strProcessNote = G_objService.SB_MyTrim(rsData.Fields("ProcessNote").Value)
        strTruckFeeNote = G_objService.SB_MyTrim(rsData.Fields("TruckFeeNote").Value)
        strTkContainerChar = G_objService.SB_MyTrim(rsData.Fields("TkContainerChar").Value)
        strTkContainerCode = G_objService.SB_MyTrim(rsData.Fields("TkContainerCode").Value)
        strTkSealCode = G_objService.SB_MyTrim(rsData.Fields("TkSealCode").Value)
        dtGetBegDate = G_objService.DB_MyDate(rsData.Fields("GetBegDate").Value)
        dtLoadBegDate = G_objService.DB_MyDate(rsData.Fields("LoadBegDate").Value)
        dtSendBegDate = G_objService.DB_MyDate(rsData.Fields("SendBegDate").Value)
        dtRetBegDate = G_objService.DB_MyDate(rsData.Fields("RetBegDate").Value)
        strTruckCode = G_objService.SB_MyTrim(rsData.Fields("TruckCode").Value)
        lTruckCarType = G_objService.SB_MyVal(rsData.Fields("TruckCarType").Value)
        cDistantCount = G_objService.SB_MyVal(rsData.Fields("DistantCount").Value)
        cOilCount = G_objService.SB_MyVal(rsData.Fields("OilCount").Value)
        cTrkQtyCount = G_objService.SB_MyVal(rsData.Fields("TrkQtyCount").Value)
        cCarQtyCount = G_objService.SB_MyVal(rsData.Fields("CarQtyCount").Value)
        cBadQtyCount = G_objService.SB_MyVal(rsData.Fields("BadQtyCount").Value)
        strTruckDriverName = G_objService.SB_MyTrim(rsData.Fields("TruckDriverName").Value)
        strLoadingProvinceNo = G_objService.SB_MyTrim(rsData.Fields("LoadingProvinceNo").Value)
        strLoadingCityNo = G_objService.SB_MyTrim(rsData.Fields("LoadingCityNo").Value)
        strLoadingAreaNo = G_objService.SB_MyTrim(rsData.Fields("LoadingAreaNo").Value)
        strLoadingDestination = G_objService.SB_MyTrim(rsData.Fields("LoadingDestination").Value)
        strDeliveryProvinceNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryProvinceNo").Value)
        strDeliveryCityNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryCityNo").Value)
        strDeliveryAreaNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryAreaNo").Value)
        strDeliveryDestination = G_objService.SB_MyTrim(rsData.Fields("DeliveryDestination").Value)
        cTrkWeightCount = G_objService.SB_MyVal(rsData.Fields("TrkWeightCount").Value)
        cTrkVolumnCount = G_objService.SB_MyVal(rsData.Fields("TrkVolumnCount").Value)
        lOut1ID = G_objService.SB_MyVal(rsData.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsData.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsData.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(rsData.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(rsData.Fields("Out5ID").Value)
        lTruckBillType = G_objService.SB_MyVal(rsData.Fields("TruckBillType").Value)
        strTruckLoadNo = G_objService.SB_MyTrim(rsData.Fields("TruckLoadNo").Value)
        strTruckDestNo = G_objService.SB_MyTrim(rsData.Fields("TruckDestNo").Value)
        lTransferResult = G_objService.SB_MyVal(rsData.Fields("TransferResult").Value)
        strTrkResultPerSon = G_objService.SB_MyTrim(rsData.Fields("TrkResultPerSon").Value)
        dtTrkResultDate = G_objService.DB_MyDate(rsData.Fields("TrkResultDate").Value)
        cFeeWeightCount = G_objService.SB_MyVal(rsData.Fields("FeeWeightCount").Value)
        strTrkResultNote = G_objService.SB_MyTrim(rsData.Fields("TrkResultNote").Value)
        lTransportType = G_objService.SB_MyVal(rsData.Fields("TransportType").Value)
        strTruckCompanyContactNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyContactNo").Value)
        strTruckCompanyTel = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyTel").Value)
        strTruckCompanyFax = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyFax").Value)
        strTruckCompanyEmail = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyEmail").Value)
        lTrkAirSeaType = G_objService.SB_MyVal(rsData.Fields("TrkAirSeaType").Value)
        lTrkRoadType = G_objService.SB_MyVal(rsData.Fields("TrkRoadType").Value)
        lTruckWholeType = G_objService.SB_MyVal(rsData.Fields("TruckWholeType").Value)
        lTransBillID = G_objService.SB_MyVal(rsData.Fields("TransBillID").Value)
        lConBillID = G_objService.SB_MyVal(rsData.Fields("ConBillID").Value)

        rsData.Close()

        Exit Function

' rsData can still be Nothing here if the query itself raised an error, hence the Nothing check
' before State is read.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsData.Close()
        End If

    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column from the fields, keyed by lTruckBillID. Strings are
    ''' quoted after SB_FormatSQLString, dates are quoted in yyyy-MM-dd HH:mm:ss, and numbers are
    ''' appended unquoted through ToString. Example: OrderBillID 12 and HBillID -1 start the list as
    ''' OrderBillID=12,HBillID=-1,.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcTruckBill Set "
        strSQL = strSQL + "OrderBillID=" + lOrderBillID.ToString + ","
        strSQL = strSQL + "HBillID=" + lHBillID.ToString + ","
        strSQL = strSQL + "TruckBillCode='" + G_objService.SB_FormatSQLString(strTruckBillCode) + "',"
        strSQL = strSQL + "TruckCompanyNo='" + G_objService.SB_FormatSQLString(strTruckCompanyNo) + "',"
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "DepartmentNo='" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "ClassNo='" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "ArrangePersonNo='" + G_objService.SB_FormatSQLString(strArrangePersonNo) + "',"
        strSQL = strSQL + "ArrangeDate='" + Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "OverPersonNo='" + G_objService.SB_FormatSQLString(strOverPersonNo) + "',"
        strSQL = strSQL + "OverDate='" + Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "StatusTruckFlag=" + lStatusTruckFlag.ToString + ","
        strSQL = strSQL + "GetCompanyNo='" + G_objService.SB_FormatSQLString(strGetCompanyNo) + "',"
        strSQL = strSQL + "GettingAddress='" + G_objService.SB_FormatSQLString(strGettingAddress) + "',"
        strSQL = strSQL + "GetContactor='" + G_objService.SB_FormatSQLString(strGetContactor) + "',"
        strSQL = strSQL + "GetTel='" + G_objService.SB_FormatSQLString(strGetTel) + "',"
        strSQL = strSQL + "GetFax='" + G_objService.SB_FormatSQLString(strGetFax) + "',"
        strSQL = strSQL + "LoadCompanyNo='" + G_objService.SB_FormatSQLString(strLoadCompanyNo) + "',"
        strSQL = strSQL + "LoadingAddress='" + G_objService.SB_FormatSQLString(strLoadingAddress) + "',"
        strSQL = strSQL + "LoadContactor='" + G_objService.SB_FormatSQLString(strLoadContactor) + "',"
        strSQL = strSQL + "LoadTel='" + G_objService.SB_FormatSQLString(strLoadTel) + "',"
        strSQL = strSQL + "LoadFax='" + G_objService.SB_FormatSQLString(strLoadFax) + "',"
        strSQL = strSQL + "SendCompanyNo='" + G_objService.SB_FormatSQLString(strSendCompanyNo) + "',"
        strSQL = strSQL + "SendingAddress='" + G_objService.SB_FormatSQLString(strSendingAddress) + "',"
        strSQL = strSQL + "SendContactor='" + G_objService.SB_FormatSQLString(strSendContactor) + "',"
        strSQL = strSQL + "SendTel='" + G_objService.SB_FormatSQLString(strSendTel) + "',"
        strSQL = strSQL + "SendFax='" + G_objService.SB_FormatSQLString(strSendFax) + "',"
        strSQL = strSQL + "RetCompanyNo='" + G_objService.SB_FormatSQLString(strRetCompanyNo) + "',"
        strSQL = strSQL + "ReturnAddress='" + G_objService.SB_FormatSQLString(strReturnAddress) + "',"
        strSQL = strSQL + "RetContactor='" + G_objService.SB_FormatSQLString(strRetContactor) + "',"
        strSQL = strSQL + "RetTel='" + G_objService.SB_FormatSQLString(strRetTel) + "',"
        strSQL = strSQL + "RetFax='" + G_objService.SB_FormatSQLString(strRetFax) + "',"
        strSQL = strSQL + "TruckNote='" + G_objService.SB_FormatSQLString(strTruckNote) + "',"
        strSQL = strSQL + "ProcessFrmDate='" + Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ProcessToDate='" + Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ProcessNote='" + G_objService.SB_FormatSQLString(strProcessNote) + "',"
        strSQL = strSQL + "TruckFeeNote='" + G_objService.SB_FormatSQLString(strTruckFeeNote) + "',"
        strSQL = strSQL + "TkContainerChar='" + G_objService.SB_FormatSQLString(strTkContainerChar) + "',"
        strSQL = strSQL + "TkContainerCode='" + G_objService.SB_FormatSQLString(strTkContainerCode) + "',"
        strSQL = strSQL + "TkSealCode='" + G_objService.SB_FormatSQLString(strTkSealCode) + "',"
        strSQL = strSQL + "GetBegDate='" + Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "LoadBegDate='" + Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "SendBegDate='" + Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "RetBegDate='" + Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "TruckCode='" + G_objService.SB_FormatSQLString(strTruckCode) + "',"
        strSQL = strSQL + "TruckCarType=" + lTruckCarType.ToString + ","
        strSQL = strSQL + "DistantCount=" + cDistantCount.ToString + ","
        strSQL = strSQL + "OilCount=" + cOilCount.ToString + ","
        strSQL = strSQL + "TrkQtyCount=" + cTrkQtyCount.ToString + ","
        strSQL = strSQL + "CarQtyCount=" + cCarQtyCount.ToString + ","
        strSQL = strSQL + "BadQtyCount=" + cBadQtyCount.ToString + ","
        strSQL = strSQL + "TruckDriverName='" + G_objService.SB_FormatSQLString(strTruckDriverName) + "',"
        strSQL = strSQL + "LoadingProvinceNo='" + G_objService.SB_FormatSQLString(strLoadingProvinceNo) + "',"
        strSQL = strSQL + "LoadingCityNo='" + G_objService.SB_FormatSQLString(strLoadingCityNo) + "',"
        strSQL = strSQL + "LoadingAreaNo='" + G_objService.SB_FormatSQLString(strLoadingAreaNo) + "',"
        strSQL = strSQL + "LoadingDestination='" + G_objService.SB_FormatSQLString(strLoadingDestination) + "',"
        strSQL = strSQL + "DeliveryProvinceNo='" + G_objService.SB_FormatSQLString(strDeliveryProvinceNo) + "',"
        strSQL = strSQL + "DeliveryCityNo='" + G_objService.SB_FormatSQLString(strDeliveryCityNo) + "',"
        strSQL = strSQL + "DeliveryAreaNo='" + G_objService.SB_FormatSQLString(strDeliveryAreaNo) + "',"
        strSQL = strSQL + "DeliveryDestination='" + G_objService.SB_FormatSQLString(strDeliveryDestination) + "',"
        strSQL = strSQL + "TrkWeightCount=" + cTrkWeightCount.ToString + ","
        strSQL = strSQL + "TrkVolumnCount=" + cTrkVolumnCount.ToString + ","
        strSQL = strSQL + "Out1ID=" + lOut1ID.ToString + ","
        strSQL = strSQL + "Out2ID=" + lOut2ID.ToString + ","
        strSQL = strSQL + "Out3ID=" + lOut3ID.ToString + ","
        strSQL = strSQL + "Out4ID=" + lOut4ID.ToString + ","
        strSQL = strSQL + "Out5ID=" + lOut5ID.ToString + ","
        strSQL = strSQL + "TruckBillType=" + lTruckBillType.ToString + ","
        strSQL = strSQL + "TruckLoadNo='" + G_objService.SB_FormatSQLString(strTruckLoadNo) + "',"
        strSQL = strSQL + "TruckDestNo='" + G_objService.SB_FormatSQLString(strTruckDestNo) + "',"
        strSQL = strSQL + "TransferResult=" + lTransferResult.ToString + ","
        strSQL = strSQL + "TrkResultPerSon='" + G_objService.SB_FormatSQLString(strTrkResultPerSon) + "',"
        strSQL = strSQL + "TrkResultDate='" + Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "FeeWeightCount=" + cFeeWeightCount.ToString + ","
        strSQL = strSQL + "TrkResultNote='" + G_objService.SB_FormatSQLString(strTrkResultNote) + "',"
        strSQL = strSQL + "TransportType =" & lTransportType.ToString & ","
        strSQL = strSQL + "TruckCompanyContactNo='" + G_objService.SB_FormatSQLString(strTruckCompanyContactNo) + "',"
        strSQL = strSQL + "TruckCompanyTel='" + G_objService.SB_FormatSQLString(strTruckCompanyTel) + "',"
        strSQL = strSQL + "TruckCompanyFax='" + G_objService.SB_FormatSQLString(strTruckCompanyFax) + "',"
        strSQL = strSQL + "TruckCompanyEmail='" + G_objService.SB_FormatSQLString(strTruckCompanyEmail) + "' ,"
        strSQL = strSQL + "TrkAirSeaType =" & lTrkAirSeaType.ToString & ","
        strSQL = strSQL + "TrkRoadType =" & lTrkRoadType.ToString & ","
        strSQL = strSQL + "TruckWholeType =" & lTruckWholeType.ToString & ","
        strSQL = strSQL + "TransBillID =" & lTransBillID.ToString & ","
        ' The last assignment carries no comma, so a column added after it needs a comma here as
        ' well as its own entries in GetInsertSQL and LoadDataFromDB.
        strSQL = strSQL + "ConBillID =" & lConBillID.ToString & ""

        ' With id -1 this WHERE clause matches no row. SaveToDB builds this statement only for
        ' Updated status, which ChangeObjStatus reaches only from a loaded object.
        strSQL = strSQL + " Where TruckBillID=" + lTruckBillID.ToString
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT used by SaveToDB and SaveToDBTMS. TruckBillID is left out of the column
    ''' list, so the database assigns it and DB_GetInsertID returns it. The column list and the
    ''' value list are built separately and must stay in the same order. A column added to only one
    ''' list makes the counts differ, and two same-typed columns swapped between the lists store
    ''' values in each other's place without any error.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcTruckBill ("
        strSQL = strSQL + "OrderBillID,"
        strSQL = strSQL + "HBillID,"
        strSQL = strSQL + "TruckBillCode,"
        strSQL = strSQL + "TruckCompanyNo,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "MakingDate,"
        strSQL = strSQL + "DepartmentNo,"
        strSQL = strSQL + "ClassNo,"
        strSQL = strSQL + "ArrangePersonNo,"
        strSQL = strSQL + "ArrangeDate,"
        strSQL = strSQL + "OverPersonNo,"
        strSQL = strSQL + "OverDate,"
        strSQL = strSQL + "StatusTruckFlag,"
        strSQL = strSQL + "GetCompanyNo,"
        strSQL = strSQL + "GettingAddress,"
        strSQL = strSQL + "GetContactor,"
        strSQL = strSQL + "GetTel,"
        strSQL = strSQL + "GetFax,"
        strSQL = strSQL + "LoadCompanyNo,"
        strSQL = strSQL + "LoadingAddress,"
        strSQL = strSQL + "LoadContactor,"
        strSQL = strSQL + "LoadTel,"
        strSQL = strSQL + "LoadFax,"
        strSQL = strSQL + "SendCompanyNo,"
        strSQL = strSQL + "SendingAddress,"
        strSQL = strSQL + "SendContactor,"
        strSQL = strSQL + "SendTel,"
        strSQL = strSQL + "SendFax,"
        strSQL = strSQL + "RetCompanyNo,"
        strSQL = strSQL + "ReturnAddress,"
        strSQL = strSQL + "RetContactor,"
        strSQL = strSQL + "RetTel,"
        strSQL = strSQL + "RetFax,"
        strSQL = strSQL + "TruckNote,"
        strSQL = strSQL + "ProcessFrmDate,"
        strSQL = strSQL + "ProcessToDate,"
        strSQL = strSQL + "ProcessNote,"
        strSQL = strSQL + "TruckFeeNote,"
        strSQL = strSQL + "TkContainerChar,"
        strSQL = strSQL + "TkContainerCode,"
        strSQL = strSQL + "TkSealCode,"
        strSQL = strSQL + "GetBegDate,"
        strSQL = strSQL + "LoadBegDate,"
        strSQL = strSQL + "SendBegDate,"
        strSQL = strSQL + "RetBegDate,"
        strSQL = strSQL + "TruckCode,"
        strSQL = strSQL + "TruckCarType,"
        strSQL = strSQL + "DistantCount,"
        strSQL = strSQL + "OilCount,"
        strSQL = strSQL + "TrkQtyCount,"
        strSQL = strSQL + "CarQtyCount,"
        strSQL = strSQL + "BadQtyCount,"
        strSQL = strSQL + "TruckDriverName,"
        strSQL = strSQL + "LoadingProvinceNo,"
        strSQL = strSQL + "LoadingCityNo,"
        strSQL = strSQL + "LoadingAreaNo,"
        strSQL = strSQL + "LoadingDestination,"
        strSQL = strSQL + "DeliveryProvinceNo,"
        strSQL = strSQL + "DeliveryCityNo,"
        strSQL = strSQL + "DeliveryAreaNo,"
        strSQL = strSQL + "DeliveryDestination,"
        strSQL = strSQL + "TrkWeightCount,"
        strSQL = strSQL + "TrkVolumnCount,"
        strSQL = strSQL + "Out1ID,"
        strSQL = strSQL + "Out2ID,"
        strSQL = strSQL + "Out3ID,"
        strSQL = strSQL + "Out4ID,"
        strSQL = strSQL + "Out5ID,"
        strSQL = strSQL + "TruckBillType,"
        strSQL = strSQL + "TruckLoadNo,"
        strSQL = strSQL + "TruckDestNo,"
        strSQL = strSQL + "TransferResult,"
        strSQL = strSQL + "TrkResultPerSon,"
        strSQL = strSQL + "TrkResultDate,"
        strSQL = strSQL + "FeeWeightCount,"
        strSQL = strSQL + "TrkResultNote,"
        strSQL = strSQL + "TransportType,"
        strSQL = strSQL + "TruckCompanyContactNo,"
        strSQL = strSQL + "TruckCompanyTel,"
        strSQL = strSQL + "TruckCompanyFax,"
        strSQL = strSQL + "TruckCompanyEmail,"
        strSQL = strSQL + "TrkAirSeaType,"
        strSQL = strSQL + "TrkRoadType,"
        strSQL = strSQL + "TruckWholeType,"
        strSQL = strSQL + "TransBillID,"
        strSQL = strSQL + "ConBillID"

        ' Values follow in column order, under the same quoting rules as GetUpdateSQL.
        strSQL = strSQL + ") Values("
        strSQL = strSQL + lOrderBillID.ToString + ","
        strSQL = strSQL + lHBillID.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckBillCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCompanyNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strArrangePersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOverPersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + lStatusTruckFlag.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strGetCompanyNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strGettingAddress) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strGetContactor) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strGetTel) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strGetFax) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadCompanyNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadingAddress) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadContactor) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadTel) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadFax) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSendCompanyNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSendingAddress) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSendContactor) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSendTel) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSendFax) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRetCompanyNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strReturnAddress) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRetContactor) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRetTel) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRetFax) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckNote) + "',"
        strSQL = strSQL + "'" + Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProcessNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckFeeNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTkContainerChar) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTkContainerCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTkSealCode) + "',"
        strSQL = strSQL + "'" + Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCode) + "',"
        strSQL = strSQL + lTruckCarType.ToString + ","
        strSQL = strSQL + cDistantCount.ToString + ","
        strSQL = strSQL + cOilCount.ToString + ","
        strSQL = strSQL + cTrkQtyCount.ToString + ","
        strSQL = strSQL + cCarQtyCount.ToString + ","
        strSQL = strSQL + cBadQtyCount.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckDriverName) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadingProvinceNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadingCityNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadingAreaNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLoadingDestination) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDeliveryProvinceNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDeliveryCityNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDeliveryAreaNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDeliveryDestination) + "',"
        strSQL = strSQL + cTrkWeightCount.ToString + ","
        strSQL = strSQL + cTrkVolumnCount.ToString + ","
        strSQL = strSQL + lOut1ID.ToString + ","
        strSQL = strSQL + lOut2ID.ToString + ","
        strSQL = strSQL + lOut3ID.ToString + ","
        strSQL = strSQL + lOut4ID.ToString + ","
        strSQL = strSQL + lOut5ID.ToString + ","
        strSQL = strSQL + lTruckBillType.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckLoadNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckDestNo) + "',"
        strSQL = strSQL + lTransferResult.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTrkResultPerSon) + "',"
        strSQL = strSQL + "'" + Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + cFeeWeightCount.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTrkResultNote) + "',"
        strSQL = strSQL + lTransportType.ToString + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCompanyContactNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCompanyTel) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCompanyFax) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTruckCompanyEmail) + "' ,"
        strSQL = strSQL + lTrkAirSeaType.ToString + ","
        strSQL = strSQL + lTrkRoadType.ToString + ","
        strSQL = strSQL + lTruckWholeType.ToString + ","
        strSQL = strSQL + lTransBillID.ToString + ","
        strSQL = strSQL + lConBillID.ToString + ""

        strSQL = strSQL + ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a new, unsaved bill: status Copy, every id -1, strings empty, counts
    ''' and type codes 0, and dates 1900-01-01. The constructor calls it, LoadFromDB calls it on
    ''' failure, and Delete calls it on success.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
            strTruckCompanyNo = ""
            strClassNo = ""
            strGettingAddress = ""
            strLoadingAddress = ""
            strSendingAddress = ""

        End If

        ' The status is set directly to Copy, so a cleared object inserts on its next save instead
        ' of updating.
        lObjStatus = SysObjStatusConstants.Copy
        lTruckBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        strTruckBillCode = ""
        strTruckCompanyNo = ""
        strMakingPersonNo = ""
        ' The string is converted to a Date implicitly, which Option Strict Off at the top allows.
        ' With Option Strict On, these date assignments would not compile.
        dtMakingDate = "1900-01-01"
        strDepartmentNo = ""
        strClassNo = ""
        strArrangePersonNo = ""
        dtArrangeDate = "1900-01-01"
        strOverPersonNo = ""
        dtOverDate = "1900-01-01"
        lStatusTruckFlag = 0
        strGetCompanyNo = ""
        strGettingAddress = ""
        strGetContactor = ""
        strGetTel = ""
        strGetFax = ""
        strLoadCompanyNo = ""
        strLoadingAddress = ""
        strLoadContactor = ""
        strLoadTel = ""
        strLoadFax = ""
        strSendCompanyNo = ""
        strSendingAddress = ""
        strSendContactor = ""
        strSendTel = ""
        strSendFax = ""
        strRetCompanyNo = ""
        strReturnAddress = ""
        strRetContactor = ""
        strRetTel = ""
        strRetFax = ""
        strTruckNote = ""
        dtProcessFrmDate = "1900-01-01"
        dtProcessToDate = "1900-01-01"
        strProcessNote = ""
        strTruckFeeNote = ""
        strTkContainerChar = ""
        strTkContainerCode = ""
        strTkSealCode = ""
        dtGetBegDate = "1900-01-01"
        dtLoadBegDate = "1900-01-01"
        dtSendBegDate = "1900-01-01"
        dtRetBegDate = "1900-01-01"
        strTruckCode = ""
        lTruckCarType = 0
        cDistantCount = 0
        cOilCount = 0
        cTrkQtyCount = 0
        cCarQtyCount = 0
        cBadQtyCount = 0
        strTruckDriverName = ""
        strLoadingProvinceNo = ""
        strLoadingCityNo = ""
        strLoadingAreaNo = ""
        strLoadingDestination = ""
        strDeliveryProvinceNo = ""
        strDeliveryCityNo = ""
        strDeliveryAreaNo = ""
        strDeliveryDestination = ""
        cTrkWeightCount = 0
        cTrkVolumnCount = 0
        ' Id fields clear to -1 and the generated SQL writes them as they are, so inserting a
        ' cleared bill stores -1 in Out1ID through Out5ID, TransBillID and ConBillID.
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lTruckBillType = 0
        strTruckLoadNo = ""
        strTruckDestNo = ""
        lTransferResult = 0
        strTrkResultPerSon = ""
        dtTrkResultDate = "1900-01-01"
        cFeeWeightCount = 0
        strTrkResultNote = ""
        lTransportType = 0
        strTruckCompanyContactNo = ""
        strTruckCompanyTel = ""
        strTruckCompanyFax = ""
        strTruckCompanyEmail = ""
        lTrkAirSeaType = 0
        lTrkRoadType = 0
        lTruckWholeType = 0
        lTransBillID = -1
        lConBillID = -1
    End Sub

    ''' <summary>
    ''' Runs ClearData, which gives the constructor its initial state.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub


    ''' <summary>
    ''' Only Old becomes Updated. Copy stays Copy, so edits to a new bill still lead to an insert.
    ''' Updated is already marked, and Deleted or any other status is left as it is for SaveToDB to
    ''' reject.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '将对象状态设置为Updated
        Select Case lObjStatus
            Case Is = SysObjStatusConstants.Copy
                'Do Nothing
            Case Is = SysObjStatusConstants.Updated
                'Do Nothing
            Case Is = SysObjStatusConstants.Old
                lObjStatus = SysObjStatusConstants.Updated
            Case Is = SysObjStatusConstants.Deleted
                'Do Nothing
            Case Else
                'Do Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Asks the service for a flow number with the arguments 11 and an empty string, but only while
    ''' no code is set, so it never replaces a code set by a caller or kept by CopyFromDB.
    ''' </summary>
    Private Sub SetFlowNo()

        If strTruckBillCode = "" Then
            strTruckBillCode = G_objService.FL_GenerateFlowNo(11, "")
        End If

    End Sub


    ''' <summary>
    ''' Fills the three container fields from the order joined with its SvcOrderSea row, each one
    ''' only while it is still empty. It runs only when the bill has an order above 0 and system
    ''' value 520 reads as 0. If the join finds no row, nothing changes. Example: with TkSealCode
    ''' already set and the other two empty, only AllContainerChar and AllContainerCode are copied.
    ''' </summary>
    Private Sub SetDefault()

        Dim rsOrder As ADODB.Recordset
        ' Val returns 0 for text that does not begin with a number, so such a system value enables
        ' these defaults just as 0 does. And evaluates both sides, so the system value is read
        ' even without an order.
        If lOrderBillID > 0 And Val(G_objService.DB_GetSystemValue(520)) = 0 Then
            rsOrder = G_objService.DB_ExecSelectSQL("Select AllContainerChar,AllContainerCode,AllSealCode From SvcOrderBill,SvcOrderSea Where SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID And OrderBillID=" & lOrderBillID, False)
            If Not rsOrder.EOF Then
                If strTkContainerChar = "" Then
                    strTkContainerChar = G_objService.SB_MyTrim(rsOrder.Fields("AllContainerChar").Value)
                End If
                If strTkSealCode = "" Then
                    strTkSealCode = G_objService.SB_MyTrim(rsOrder.Fields("AllSealCode").Value)
                End If
                If strTkContainerCode = "" Then
                    strTkContainerCode = G_objService.SB_MyTrim(rsOrder.Fields("AllContainerCode").Value)
                End If
            End If
            rsOrder.Close()
        End If

    End Sub

    ''' <summary>
    ''' Builds the one-line record that Delete writes to the log: ids, then code with company and
    ''' department, then making date and person, then four dates, then the status flag, each group
    ''' ended by a bar. Example with id 57, order 12 and no HBill: the line starts (Delete
    ''' TruckBill) -- IDs:57,12,-1|. Dates become text through VB's implicit Date-to-String
    ''' conversion.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLog As String

        strLog = "(Delete TruckBill) -- IDs:" & Trim(lTruckBillID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLog = strLog & " Code=" & Trim(strTruckBillCode) & "," & Trim(strTruckCompanyNo) & "," & Trim(strDepartmentNo) & "|"
        strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLog = strLog & " Date=" & Trim(dtArrangeDate) & "," & Trim(dtOverDate) & "," & Trim(dtProcessFrmDate) & "," & Trim(dtProcessToDate) & "|"
        strLog = strLog & " Flag=" & lStatusTruckFlag & "|"

        GetLogString = strLog
    End Function


    ''' <summary>
    ''' Looks up a template truck bill id stored on the PriCustomer row that the order's
    ''' OrderOperateID points to. It then copies that bill's company, address, contact and note
    ''' fields, plus TruckCarType, DistantCount and OilCount, into this object, overwriting the
    ''' current values. The lookup runs only when system value 42 is above 0 and the order's
    ''' OrderOperateID is above 0. No match, a template id of 0 or below, or a failed load of the
    ''' template copies nothing.
    ''' </summary>
    Private Sub LoadPriCustomerTruckBill(ByVal lOBLID As Integer)

        Dim rsData As ADODB.Recordset
        ' A separate instance does the load so that this object's fields and status are not
        ' replaced. It starts cleared by its constructor and is given the same service below.
        Dim objTruck As New SvcTruckBill
        ' This local shadows the lTruckBillID field, so inside this method it holds the template's
        ' id and the object's own id is untouched.
        Dim lTruckBillID As Integer

        lTruckBillID = -1
        If Val(G_objService.DB_GetSystemValue(42)) > 0.0 Then
            ' Example: order 12 selects PriCustomer.TruckBillID for the customer whose
            ' PriCustomerID equals order 12's OrderOperateID.
            rsData = G_objService.DB_ExecSelectSQL("Select PriCustomer.TruckBillID From PriCustomer,SvcOrderBill where SvcOrderBill.OrderOperateID = PriCustomer.PriCustomerID And (SvcOrderBill.OrderBillID=" & lOBLID & ") And SvcOrderBill.OrderOperateID >0", False)
            If Not rsData.EOF Then
                lTruckBillID = G_objService.SB_MyVal(rsData.Fields("TruckBillID").Value)
            End If
            rsData.Close()
        End If

        Call objTruck.SetService(G_objService)
        ' And does not short-circuit, so LoadFromDB runs even when the id is -1 (it returns False
        ' at once for negative keys). With an id of 0 it queries row 0 and, finding none, clears
        ' objTruck.
        If lTruckBillID > 0 And objTruck.LoadFromDB(lTruckBillID) Then
            ' Values go straight into the fields, not through the setters, so the status is
            ' unaffected. SaveToDB calls this only while the object is Copy.
            strTruckCompanyNo = objTruck.TruckCompanyNo
            strGettingAddress = objTruck.GettingAddress
            strLoadingAddress = objTruck.LoadingAddress
            strSendingAddress = objTruck.SendingAddress
            strTruckNote = objTruck.TruckNote
            strGetContactor = objTruck.GetContactor
            strGetTel = objTruck.GetTel
            strGetFax = objTruck.GetFax
            strTruckFeeNote = objTruck.TruckFeeNote
            strGetCompanyNo = objTruck.GetCompanyNo
            strLoadCompanyNo = objTruck.LoadCompanyNo
            strSendCompanyNo = objTruck.SendCompanyNo
            strRetCompanyNo = objTruck.RetCompanyNo
            strReturnAddress = objTruck.ReturnAddress
            strLoadContactor = objTruck.LoadContactor
            strLoadTel = objTruck.LoadTel
            strLoadFax = objTruck.LoadFax
            strSendContactor = objTruck.SendContactor
            strSendTel = objTruck.SendTel
            strSendFax = objTruck.SendFax
            strRetContactor = objTruck.RetContactor
            strRetTel = objTruck.RetTel
            strRetFax = objTruck.RetFax

            lTruckCarType = objTruck.TruckCarType
            cDistantCount = objTruck.DistantCount
            cOilCount = objTruck.OilCount
        End If
    End Sub

    ''' <summary>
    ''' Runs ExecProcedure for the given truck bill id with the same arguments SaveToDB uses after
    ''' an update, without saving or reading this object's fields. The id passed need not be this
    ''' object's own.
    ''' </summary>
    Public Sub CaculateContainer(ByVal lTruckBLID As Integer)
        ExecProcedure(G_objService, 6, 1, lTruckBLID, 0, "", "")
    End Sub

End Class
