' Holds one row of table SvcTruckBill in memory and moves it to and from the database through the
' shared service object G_objService. Each column has a private field and a property, and the
' setters mark the object dirty through ChangeObjStatus. The status in lObjStatus then decides
' whether SaveToDB inserts, updates or writes nothing. A caller first calls SetService with a
' connected service, then uses LoadFromDB, CopyFromDB or the setters, and finishes with SaveToDB
' or Delete; failures append text to ErrorMessage rather than raising. Inserts and deletes also
' re-link order, house-bill and container rows through their TruckBillID columns, and MakeTrkToOBL
' clones an order together with a truck bill and its car and container details.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Math
Imports CalvoBex
Imports CalvoBex.SysConst
Imports Fennoza.AWTruckMain
Imports Fennoza.AWConManage
Imports Fennoza.AWSysScript

''' <summary>
''' Persistence follows one pattern throughout: fields are read in LoadDataFromDB, written in
''' GetUpdateSQL and in both lists of GetInsertSQL, and reset in ClearData. Adding or renaming a
''' column means changing all four places, plus the field and its property, or loads and saves will
''' disagree.
''' </summary>
Public Class SvcTruckBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state. CreateNew makes the next SaveToDB insert, NeedSaveToDB makes it update, and
    ''' LoadFromDB means the fields match the stored row, so SaveToDB writes nothing. Property
    ''' setters move a loaded object to NeedSaveToDB through ChangeObjStatus.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text read through ErrorMessage. Methods append to it and nothing in this class resets
    ''' it, so after several failures it holds all of their messages in order. ClearData does not
    ''' touch it.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. It is -1 after ClearData or CopyFromDB, which the "&lt; 0" checks in
    ''' LoadFromDB, CopyFromDB and Delete treat as no key. SaveToDB fills it from the insert, and
    ''' the update statement is keyed on it.
    ''' </summary>
    Dim lTruckBillID As Integer
    ''' <summary>
    ''' Link to the order row, -1 when cleared. When positive on insert, it drives SetDefault, the
    ''' template lookup in LoadPriCustomerTruckBill and the back-linking of SvcOrderBill and
    ''' SvcHBill in SaveToDB.
    ''' </summary>
    Dim lOrderBillID As Integer
    ''' <summary>
    ''' House-bill link, -1 when cleared. SaveToDB links the SvcHBill row directly only when this is
    ''' greater than 0.
    ''' </summary>
    Dim lHBillID As Integer
    ''' <summary>
    ''' Bill code. When it is empty, SetFlowNo fills it from the service's flow-number generator
    ''' just before an insert.
    ''' </summary>
    Dim strTruckBillCode As String
    Dim strTruckCompanyNo As String
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' Date fields are reset by ClearData to a fixed placeholder date rather than left at the Date
    ''' default. They are written back as quoted 'yyyy-MM-dd HH:mm:ss' literals.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strDepartmentNo As String
    Dim strClassNo As String
    Dim strArrangePersonNo As String
    Dim dtArrangeDate As Date
    Dim strOverPersonNo As String
    Dim dtOverDate As Date
    Dim lStatusTruckFlag As Integer
    ''' <summary>
    ''' Four address blocks (get, load, send, return), each with company number, address, contact,
    ''' telephone and fax. When a template bill is found, LoadPriCustomerTruckBill overwrites all of
    ''' them before an insert.
    ''' </summary>
    Dim strGetCompanyNo As String
    Dim strGettingAddress As String
    Dim strGetContactor As String
    Dim strGetTel As String
    Dim strGetFax As String
    Dim strLoadCompanyNo As String
    Dim strLoadingAddress As String
    Dim strLoadContactor As String
    Dim strLoadTel As String
    Dim strLoadFax As String
    Dim strSendCompanyNo As String
    Dim strSendingAddress As String
    Dim strSendContactor As String
    Dim strSendTel As String
    Dim strSendFax As String
    Dim strRetCompanyNo As String
    Dim strReturnAddress As String
    Dim strRetContactor As String
    Dim strRetTel As String
    Dim strRetFax As String
    Dim strTruckNote As String
    Dim dtProcessFrmDate As Date
    Dim dtProcessToDate As Date
    Dim strProcessNote As String
    Dim strTruckFeeNote As String
    ''' <summary>
    ''' Container prefix, container code and seal code. SetDefault fills any of these that are empty
    ''' from the linked order's sea record before an insert.
    ''' </summary>
    Dim strTkContainerChar As String
    Dim strTkContainerCode As String
    Dim strTkSealCode As String
    Dim dtGetBegDate As Date
    Dim dtLoadBegDate As Date
    Dim dtSendBegDate As Date
    Dim dtRetBegDate As Date
    Dim strTruckCode As String
    Dim lTruckCarType As Integer
    ''' <summary>
    ''' Decimal quantities are placed in the SQL text as bare numbers without quotes. ClearData
    ''' resets them to 0.
    ''' </summary>
    Dim cDistantCount As Decimal
    Dim cOilCount As Decimal
    Dim cTrkQtyCount As Decimal
    Dim cCarQtyCount As Decimal
    Dim cBadQtyCount As Decimal
    Dim strTruckDriverName As String
    Dim strLoadingProvinceNo As String
    Dim strLoadingCityNo As String
    Dim strLoadingAreaNo As String
    Dim strLoadingDestination As String
    Dim strDeliveryProvinceNo As String
    Dim strDeliveryCityNo As String
    Dim strDeliveryAreaNo As String
    Dim strDeliveryDestination As String
    Dim cTrkWeightCount As Decimal
    Dim cTrkVolumnCount As Decimal
    ''' <summary>
    ''' Five outgoing link IDs, each -1 when cleared. MakeTrkToOBL writes the id of the order it
    ''' creates into the Out1ID column of the source row directly by SQL.
    ''' </summary>
    Dim lOut1ID As Integer
    Dim lOut2ID As Integer
    Dim lOut3ID As Integer
    Dim lOut4ID As Integer
    Dim lOut5ID As Integer
    Dim lTruckBillType As Integer
    Dim strTruckLoadNo As String
    Dim strTruckDestNo As String
    Dim lTransferResult As Integer
    Dim strTrkResultPerSon As String
    Dim dtTrkResultDate As Date
    Dim cFeeWeightCount As Decimal
    Dim strTrkResultNote As String
    Dim lTransportType As Integer
    Dim strTruckCompanyContactNo As String
    Dim strTruckCompanyTel As String
    Dim strTruckCompanyFax As String
    Dim strTruckCompanyEmail As String
    ''' <summary>
    ''' Integer type codes stored as they are; ClearData resets each of them to 0.
    ''' </summary>
    Dim lTrkAirSeaType As Integer
    Dim lTrkRoadType As Integer
    Dim lTruckWholeType As Integer

    ''' <summary>
    ''' After construction every field holds its cleared value and the status is CreateNew, so an
    ''' object saved without any load is inserted as a new row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()

    End Sub
    ''' <summary>
    ''' Stores the service only when it reports an open connection, and returns False otherwise,
    ''' leaving any earlier service in place. Every load, save and delete in this class goes through
    ''' G_objService, so this must succeed before any of them is called.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True

            ' A new object has an empty department after ClearData, so it takes login parameter
            ' 100 here. A department that is already set is kept.
            If strDepartmentNo = "" Then
                strDepartmentNo = G_objService.LG_GetParaStr(100)
            End If
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Setting ObjStatus replaces the state directly, without going through ChangeObjStatus.
    ''' MakeTrkToOBL uses this on the objects it drives, setting them to CreateNew so that their
    ''' next SaveToDB inserts a copy instead of updating.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' An equal value returns at once; any other value is stored as given, with no check of
            ' the transition.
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
    ''' Unlike the other setters, this one neither skips equal values nor marks the object dirty.
    ''' Changing only the key therefore leaves a loaded object at LoadFromDB, and SaveToDB writes
    ''' nothing.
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
    ''' The setters from here on share one rule. Assigning an equal value returns at once, so
    ''' reassigning the value a load produced keeps the object clean. A different value is stored
    ''' and then ChangeObjStatus marks a loaded object for update.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID = Value Then Exit Property

            lOrderBillID = Value

            ' Runs only after the new value is stored. If the object is already CreateNew it stays
            ' so, and the edit is included in the later insert.
            ChangeObjStatus()
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID = Value Then Exit Property

            lHBillID = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' A code set here before the first save is kept, because SetFlowNo generates a code only when
    ''' this is empty.
    ''' </summary>
    Public Property TruckBillCode() As String
        Get
            TruckBillCode = strTruckBillCode
        End Get
        Set(ByVal Value As String)
            If strTruckBillCode = Value Then Exit Property

            strTruckBillCode = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' On insert, a template bill found by LoadPriCustomerTruckBill replaces the value set here.
    ''' </summary>
    Public Property TruckCompanyNo() As String
        Get
            TruckCompanyNo = strTruckCompanyNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyNo = Value Then Exit Property

            strTruckCompanyNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property

            strMakingPersonNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property

            dtMakingDate = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' When this is empty, both SetService and the insert path of SaveToDB fill it from login
    ''' parameter 100.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property

            strDepartmentNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property

            strClassNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ArrangePersonNo() As String
        Get
            ArrangePersonNo = strArrangePersonNo
        End Get
        Set(ByVal Value As String)
            If strArrangePersonNo = Value Then Exit Property

            strArrangePersonNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ArrangeDate() As Date
        Get
            ArrangeDate = dtArrangeDate
        End Get
        Set(ByVal Value As Date)
            If dtArrangeDate = Value Then Exit Property

            dtArrangeDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo = Value Then Exit Property

            strOverPersonNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate = Value Then Exit Property

            dtOverDate = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' This value appears as the Flag entry of the log line that Delete writes.
    ''' </summary>
    Public Property StatusTruckFlag() As Integer
        Get
            StatusTruckFlag = lStatusTruckFlag
        End Get
        Set(ByVal Value As Integer)
            If lStatusTruckFlag = Value Then Exit Property

            lStatusTruckFlag = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GetCompanyNo() As String
        Get
            GetCompanyNo = strGetCompanyNo
        End Get
        Set(ByVal Value As String)
            If strGetCompanyNo = Value Then Exit Property

            strGetCompanyNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GettingAddress() As String
        Get
            GettingAddress = strGettingAddress
        End Get
        Set(ByVal Value As String)
            If strGettingAddress = Value Then Exit Property

            strGettingAddress = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GetContactor() As String
        Get
            GetContactor = strGetContactor
        End Get
        Set(ByVal Value As String)
            If strGetContactor = Value Then Exit Property

            strGetContactor = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GetTel() As String
        Get
            GetTel = strGetTel
        End Get
        Set(ByVal Value As String)
            If strGetTel = Value Then Exit Property

            strGetTel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GetFax() As String
        Get
            GetFax = strGetFax
        End Get
        Set(ByVal Value As String)
            If strGetFax = Value Then Exit Property

            strGetFax = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadCompanyNo() As String
        Get
            LoadCompanyNo = strLoadCompanyNo
        End Get
        Set(ByVal Value As String)
            If strLoadCompanyNo = Value Then Exit Property

            strLoadCompanyNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingAddress() As String
        Get
            LoadingAddress = strLoadingAddress
        End Get
        Set(ByVal Value As String)
            If strLoadingAddress = Value Then Exit Property

            strLoadingAddress = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadContactor() As String
        Get
            LoadContactor = strLoadContactor
        End Get
        Set(ByVal Value As String)
            If strLoadContactor = Value Then Exit Property

            strLoadContactor = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadTel() As String
        Get
            LoadTel = strLoadTel
        End Get
        Set(ByVal Value As String)
            If strLoadTel = Value Then Exit Property

            strLoadTel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadFax() As String
        Get
            LoadFax = strLoadFax
        End Get
        Set(ByVal Value As String)
            If strLoadFax = Value Then Exit Property

            strLoadFax = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendCompanyNo() As String
        Get
            SendCompanyNo = strSendCompanyNo
        End Get
        Set(ByVal Value As String)
            If strSendCompanyNo = Value Then Exit Property

            strSendCompanyNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendingAddress() As String
        Get
            SendingAddress = strSendingAddress
        End Get
        Set(ByVal Value As String)
            If strSendingAddress = Value Then Exit Property

            strSendingAddress = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendContactor() As String
        Get
            SendContactor = strSendContactor
        End Get
        Set(ByVal Value As String)
            If strSendContactor = Value Then Exit Property

            strSendContactor = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendTel() As String
        Get
            SendTel = strSendTel
        End Get
        Set(ByVal Value As String)
            If strSendTel = Value Then Exit Property

            strSendTel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendFax() As String
        Get
            SendFax = strSendFax
        End Get
        Set(ByVal Value As String)
            If strSendFax = Value Then Exit Property

            strSendFax = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property RetCompanyNo() As String
        Get
            RetCompanyNo = strRetCompanyNo
        End Get
        Set(ByVal Value As String)
            If strRetCompanyNo = Value Then Exit Property

            strRetCompanyNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ReturnAddress() As String
        Get
            ReturnAddress = strReturnAddress
        End Get
        Set(ByVal Value As String)
            If strReturnAddress = Value Then Exit Property

            strReturnAddress = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property RetContactor() As String
        Get
            RetContactor = strRetContactor
        End Get
        Set(ByVal Value As String)
            If strRetContactor = Value Then Exit Property

            strRetContactor = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property RetTel() As String
        Get
            RetTel = strRetTel
        End Get
        Set(ByVal Value As String)
            If strRetTel = Value Then Exit Property

            strRetTel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property RetFax() As String
        Get
            RetFax = strRetFax
        End Get
        Set(ByVal Value As String)
            If strRetFax = Value Then Exit Property

            strRetFax = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckNote() As String
        Get
            TruckNote = strTruckNote
        End Get
        Set(ByVal Value As String)
            If strTruckNote = Value Then Exit Property

            strTruckNote = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ProcessFrmDate() As Date
        Get
            ProcessFrmDate = dtProcessFrmDate
        End Get
        Set(ByVal Value As Date)
            If dtProcessFrmDate = Value Then Exit Property

            dtProcessFrmDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ProcessToDate() As Date
        Get
            ProcessToDate = dtProcessToDate
        End Get
        Set(ByVal Value As Date)
            If dtProcessToDate = Value Then Exit Property

            dtProcessToDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ProcessNote() As String
        Get
            ProcessNote = strProcessNote
        End Get
        Set(ByVal Value As String)
            If strProcessNote = Value Then Exit Property

            strProcessNote = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckFeeNote() As String
        Get
            TruckFeeNote = strTruckFeeNote
        End Get
        Set(ByVal Value As String)
            If strTruckFeeNote = Value Then Exit Property

            strTruckFeeNote = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' An empty value is filled by SetDefault from the order's sea record during insert; a
    ''' non-empty value is kept.
    ''' </summary>
    Public Property TkContainerChar() As String
        Get
            TkContainerChar = strTkContainerChar
        End Get
        Set(ByVal Value As String)
            If strTkContainerChar = Value Then Exit Property

            strTkContainerChar = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TkContainerCode() As String
        Get
            TkContainerCode = strTkContainerCode
        End Get
        Set(ByVal Value As String)
            If strTkContainerCode = Value Then Exit Property

            strTkContainerCode = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TkSealCode() As String
        Get
            TkSealCode = strTkSealCode
        End Get
        Set(ByVal Value As String)
            If strTkSealCode = Value Then Exit Property

            strTkSealCode = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property GetBegDate() As Date
        Get
            GetBegDate = dtGetBegDate
        End Get
        Set(ByVal Value As Date)
            If dtGetBegDate = Value Then Exit Property

            dtGetBegDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadBegDate() As Date
        Get
            LoadBegDate = dtLoadBegDate
        End Get
        Set(ByVal Value As Date)
            If dtLoadBegDate = Value Then Exit Property

            dtLoadBegDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SendBegDate() As Date
        Get
            SendBegDate = dtSendBegDate
        End Get
        Set(ByVal Value As Date)
            If dtSendBegDate = Value Then Exit Property

            dtSendBegDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property RetBegDate() As Date
        Get
            RetBegDate = dtRetBegDate
        End Get
        Set(ByVal Value As Date)
            If dtRetBegDate = Value Then Exit Property

            dtRetBegDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Value As String)
            If strTruckCode = Value Then Exit Property

            strTruckCode = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' On insert, this is overwritten together with DistantCount and OilCount when a template bill
    ''' is found.
    ''' </summary>
    Public Property TruckCarType() As Integer
        Get
            TruckCarType = lTruckCarType
        End Get
        Set(ByVal Value As Integer)
            If lTruckCarType = Value Then Exit Property

            lTruckCarType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DistantCount() As Decimal
        Get
            DistantCount = cDistantCount
        End Get
        Set(ByVal Value As Decimal)
            If cDistantCount = Value Then Exit Property

            cDistantCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property OilCount() As Decimal
        Get
            OilCount = cOilCount
        End Get
        Set(ByVal Value As Decimal)
            If cOilCount = Value Then Exit Property

            cOilCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkQtyCount() As Decimal
        Get
            TrkQtyCount = cTrkQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkQtyCount = Value Then Exit Property

            cTrkQtyCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property CarQtyCount() As Decimal
        Get
            CarQtyCount = cCarQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cCarQtyCount = Value Then Exit Property

            cCarQtyCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property BadQtyCount() As Decimal
        Get
            BadQtyCount = cBadQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cBadQtyCount = Value Then Exit Property

            cBadQtyCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckDriverName() As String
        Get
            TruckDriverName = strTruckDriverName
        End Get
        Set(ByVal Value As String)
            If strTruckDriverName = Value Then Exit Property

            strTruckDriverName = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingProvinceNo() As String
        Get
            LoadingProvinceNo = strLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If strLoadingProvinceNo = Value Then Exit Property

            strLoadingProvinceNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingCityNo() As String
        Get
            LoadingCityNo = strLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If strLoadingCityNo = Value Then Exit Property

            strLoadingCityNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingAreaNo() As String
        Get
            LoadingAreaNo = strLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If strLoadingAreaNo = Value Then Exit Property

            strLoadingAreaNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingDestination() As String
        Get
            LoadingDestination = strLoadingDestination
        End Get
        Set(ByVal Value As String)
            If strLoadingDestination = Value Then Exit Property

            strLoadingDestination = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryProvinceNo() As String
        Get
            DeliveryProvinceNo = strDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryProvinceNo = Value Then Exit Property

            strDeliveryProvinceNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryCityNo() As String
        Get
            DeliveryCityNo = strDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryCityNo = Value Then Exit Property

            strDeliveryCityNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryAreaNo() As String
        Get
            DeliveryAreaNo = strDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryAreaNo = Value Then Exit Property

            strDeliveryAreaNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryDestination() As String
        Get
            DeliveryDestination = strDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If strDeliveryDestination = Value Then Exit Property

            strDeliveryDestination = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkWeightCount() As Decimal
        Get
            TrkWeightCount = cTrkWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkWeightCount = Value Then Exit Property

            cTrkWeightCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkVolumnCount() As Decimal
        Get
            TrkVolumnCount = cTrkVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cTrkVolumnCount = Value Then Exit Property

            cTrkVolumnCount = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeTrkToOBL updates this column with SQL that bypasses the object, so an instance loaded
    ''' earlier keeps the old value until it is reloaded.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID = Value Then Exit Property

            lOut1ID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID = Value Then Exit Property

            lOut2ID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID = Value Then Exit Property

            lOut3ID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID = Value Then Exit Property

            lOut4ID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID = Value Then Exit Property

            lOut5ID = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' MakeTrkToOBL sets 10 on the truck-bill copy it saves.
    ''' </summary>
    Public Property TruckBillType() As Integer
        Get
            TruckBillType = lTruckBillType
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillType = Value Then Exit Property

            lTruckBillType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckLoadNo() As String
        Get
            TruckLoadNo = strTruckLoadNo
        End Get
        Set(ByVal Value As String)
            If strTruckLoadNo = Value Then Exit Property

            strTruckLoadNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckDestNo() As String
        Get
            TruckDestNo = strTruckDestNo
        End Get
        Set(ByVal Value As String)
            If strTruckDestNo = Value Then Exit Property

            strTruckDestNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TransferResult() As Integer
        Get
            TransferResult = lTransferResult
        End Get
        Set(ByVal Value As Integer)
            If lTransferResult = Value Then Exit Property

            lTransferResult = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkResultPerSon() As String
        Get
            TrkResultPerSon = strTrkResultPerSon
        End Get
        Set(ByVal Value As String)
            If strTrkResultPerSon = Value Then Exit Property

            strTrkResultPerSon = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkResultDate() As Date
        Get
            TrkResultDate = dtTrkResultDate
        End Get
        Set(ByVal Value As Date)
            If dtTrkResultDate = Value Then Exit Property

            dtTrkResultDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property FeeWeightCount() As Decimal
        Get
            FeeWeightCount = cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount = Value Then Exit Property

            cFeeWeightCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkResultNote() As String
        Get
            TrkResultNote = strTrkResultNote
        End Get
        Set(ByVal Value As String)
            If strTrkResultNote = Value Then Exit Property

            strTrkResultNote = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TransportType() As Integer
        Get
            TransportType = lTransportType
        End Get
        Set(ByVal Value As Integer)
            If lTransportType = Value Then Exit Property

            lTransportType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCompanyContactNo() As String
        Get
            TruckCompanyContactNo = strTruckCompanyContactNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyContactNo = Value Then Exit Property

            strTruckCompanyContactNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCompanyTel() As String
        Get
            TruckCompanyTel = strTruckCompanyTel
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyTel = Value Then Exit Property

            strTruckCompanyTel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCompanyFax() As String
        Get
            TruckCompanyFax = strTruckCompanyFax
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyFax = Value Then Exit Property

            strTruckCompanyFax = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckCompanyEmail() As String
        Get
            TruckCompanyEmail = strTruckCompanyEmail
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyEmail = Value Then Exit Property

            strTruckCompanyEmail = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkAirSeaType() As Integer
        Get
            TrkAirSeaType = lTrkAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lTrkAirSeaType = Value Then Exit Property

            lTrkAirSeaType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TrkRoadType() As Integer
        Get
            TrkRoadType = lTrkRoadType
        End Get
        Set(ByVal Value As Integer)
            If lTrkRoadType = Value Then Exit Property

            lTrkRoadType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property TruckWholeType() As Integer
        Get
            TruckWholeType = lTruckWholeType
        End Get
        Set(ByVal Value As Integer)
            If lTruckWholeType = Value Then Exit Property

            lTruckWholeType = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fills the object from the row with key lKey. When lKey is left at -1, it uses the current
    ''' lTruckBillID. For example, after row 12 was loaded, LoadFromDB() reloads row 12. On a fresh
    ''' object both values are -1, and the function returns False without touching fields, status or
    ''' ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lTruckBillID

        If lKey < 0 Then Exit Function

        LoadFromDB = False

        ' Without a connection it sets the connection error message and jumps to the handler,
        ' which clears the object.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB does not set the key, so the key is stored here only once the row has
            ' been found and read.
            If LoadDataFromDB(lKey) Then
                lTruckBillID = lKey
                LoadFromDB = True
            Else
                ' A missing row also goes to the handler. A failed reload therefore leaves an
                ' empty CreateNew object with key -1, not the data it held before.
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Marked clean, so SaveToDB writes nothing until a setter changes a value.
        lObjStatus = SysObjStatusConstants.LoadFromDB
        Exit Function
' Every failure path ends here: the object is cleared, the runtime error text, if any, is appended
' to ErrorMessage, and the function returns False.
ErrorHandle:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Turns loaded data into an unsaved copy with key -1 and status CreateNew, so the next
    ''' SaveToDB inserts a second row holding the same field values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTruckBillID

        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lTruckBillID And lObjStatus = SysObjStatusConstants.LoadFromDB Then
            lTruckBillID = -1
            lObjStatus = SysObjStatusConstants.CreateNew
            CopyFromDB = True

            Exit Function
        ElseIf LoadFromDB(lKey) Then
            lTruckBillID = -1
            lObjStatus = SysObjStatusConstants.CreateNew

            CopyFromDB = True
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. It returns True when a clean, loaded object needs
    ''' no write, and False with ErrorMessage extended on any failure.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then
            ' Each branch ends in a definite state: an insert or update that succeeds sets
            ' LoadFromDB, and a failure goes to the handler.
            Select Case lObjStatus
                Case SysObjStatusConstants.CreateNew
                    ' Applies the same department default as SetService again, in case the field
                    ' was emptied after SetService ran.
                    If strDepartmentNo = "" Then strDepartmentNo = G_objService.LG_GetParaStr(100)

                    ' The order of steps matters. The code is generated first, then SetDefault
                    ' fills only empty container fields, and then LoadPriCustomerTruckBill runs
                    ' last. When a template is found, it overwrites company, addresses, contacts,
                    ' notes, car type, distance and oil unconditionally, replacing values the
                    ' caller set on those properties.
                    SetFlowNo()

                    SetDefault()

                    LoadPriCustomerTruckBill(Me.lOrderBillID)

                    strSQL = GetInsertSQL()

                    ' The new key comes back from the insert. A returned value not greater than 0
                    ' is treated as a failed insert and handled in the Else branch.
                    lTruckBillID = G_objService.DB_GetInsertID(strSQL, False)
                    ' strSQL is emptied so that it holds text afterwards only when the link
                    ' statements below are built.
                    strSQL = ""
                    If lTruckBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.LoadFromDB
                        SaveToDB = True

                        ' Links are made only when the order id is positive and system value 236
                        ' is positive. Each statement touches only rows whose TruckBillID is <= 0,
                        ' so an order or house bill already linked to another truck bill keeps
                        ' that link. Rows freed by Delete (set to -1) qualify again.
                        If lOrderBillID > 0 And (Val(G_objService.DB_GetSystemValue(236)) > 0) Then
                            ' Example: new bill 88 for order 57 with lHBillID 0. The batch holds
                            ' the SvcOrderBill update, skips the direct SvcHBill update because 0
                            ' is not > 0, and ends with the joined SvcHBill update that reaches
                            ' house bills through SvcOrderBill.HBillID. The statements are
                            ' separated by vbCrLf in one text.
                            strSQL = "Update SvcOrderBill Set TruckBillID=" & lTruckBillID.ToString & " Where TruckBillID<=0 And (OrderBillID=" & lOrderBillID.ToString & ")" & vbCrLf

                            If lHBillID > 0 Then
                                strSQL = strSQL & "Update SvcHBill Set TruckBillID=" & lTruckBillID.ToString & " Where TruckBillID<=0 And (HBillID=" & lHBillID.ToString & ")" & vbCrLf
                            End If

                            ' The joined update covers house bills attached to the order even when
                            ' this object's own lHBillID is not set.
                            strSQL = strSQL & "Update SvcHBill Set TruckBillID=" & lTruckBillID & " From SvcOrderBill,SvcHBill Where SvcOrderBill.HBillID=SvcHBill.HBillID And SvcOrderBill.HBillID>0 And SvcHBill.TruckBillID<=0 And (SvcOrderBill.OrderBillID=" & lOrderBillID & ")"

                            G_objService.DB_ExecSelectSQL(strSQL, False)
                        End If

                        ' Runs the stored procedure hook with arguments 6 and 0 for the new key,
                        ' only after a successful insert. The update path passes 6 and 1, and
                        ' Delete passes 6 and 2.
                        Call ExecProcedure(G_objService, 6, 0, lTruckBillID, 0, "", "")

                        If strSQL <> "" Then G_objService.DB_ExecUpdateSQL(strSQL, False)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                ' The update rewrites every column from the fields, not only the ones that
                ' changed.
                Case SysObjStatusConstants.NeedSaveToDB
                    strSQL = GetUpdateSQL()

                    ' Only a successful update marks the object clean. On failure the status stays
                    ' NeedSaveToDB, so a later SaveToDB tries the update again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.LoadFromDB
                        SaveToDB = True

                        ' Runs the same hook that CaculateContainer runs, for this key, and only
                        ' after the update succeeded.
                        Call ExecProcedure(G_objService, 6, 1, lTruckBillID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' The object has not changed since it was loaded or last saved, so nothing is
                ' written and the call still succeeds.
                Case SysObjStatusConstants.LoadFromDB
                    SaveToDB = True
                ' Any other status value, such as SaveToDB, is refused with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
' Unlike LoadFromDB, the handler keeps the fields and status, so the caller can correct the values
' and save again. A failed insert has, however, already replaced lTruckBillID with the returned
' value.
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

        Exit Function
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current key when lKey is -1, and detaches the other
    ''' tables from it. It then logs the deleted values and clears the object. It is refused while
    ''' any TrkCarDetail row of this bill has TrkCarBillId &gt; 0.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        Dim strSQL As String

        Dim rsMyRecordset As ADODB.Recordset

        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lTruckBillID

        ' With no key given and none loaded, it returns False with an error message before any
        ' database access.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect Then
            ' Looks for car-detail rows that are already assigned; a single such row blocks the
            ' delete.
            strSQL = "select * from TrkCarDetail where TrkCarBillId> 0 and TruckBillId=" & lKey
            rsMyRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' Each branch closes the recordset before it leaves.
            If Not rsMyRecordset.EOF Then
                rsMyRecordset.Close()
                Delete = False
                strErrorMsg = "该集卡已配车!"
                Exit Function
            End If
            rsMyRecordset.Close()

            ' Loading first confirms that the row exists and fills the fields that GetLogString
            ' reads. It replaces whatever the object held, including edits that were not saved.
            If LoadFromDB(lKey) Then
                ' One batch deletes the row and sets TruckBillID to -1 on the SvcOrderBill,
                ' SvcOrderContainer and SvcHBill rows that point at it. Because SaveToDB links
                ' only rows with TruckBillID <= 0, those rows can then be linked to another truck
                ' bill.
                strSQL = "Delete SvcTruckBill Where TruckBillID= " & lKey & vbCrLf
                strSQL = strSQL & "Update SvcOrderBill Set TruckBillID=-1 Where TruckBillID= " & lKey & vbCrLf
                strSQL = strSQL & "Update SvcOrderContainer Set TruckBillID=-1 Where TruckBillID= " & lKey & vbCrLf
                strSQL = strSQL & "Update SvcHBill Set TruckBillID=-1 Where TruckBillID= " & lKey

                ' The hook with arguments 6 and 2 runs before the batch, while the row and its
                ' links still exist. Its result is not checked.
                Call ExecProcedure(G_objService, 6, 2, lKey, 0, "", "")

                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' After a successful delete the status becomes CreateNew, so the object is no
                    ' longer treated as a stored row.
                    lObjStatus = SysObjStatusConstants.CreateNew
                    bResult = True
                    ' The log is written before ClearData below, because GetLogString reads the
                    ' values that were just loaded.
                    Call G_objService.LG_WriteToLog(GetLogString(), 0)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandle
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Reached only on success; it leaves an empty CreateNew object with key -1.
        Call ClearData()

        Delete = bResult
        Exit Function
' On this path Delete returns False. The object keeps the values LoadFromDB gave it, or is already
' cleared if that load failed.
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

        Exit Function
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields. It returns False without adding a message when no row
    ''' matches. A column missing from the result raises an error and leads to the handler, with the
    ''' fields read so far left changed.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsMyRecordset As ADODB.Recordset

        On Error GoTo ErrorHandle

        ' The key is an Integer, so the query text holds only a number.
        rsMyRecordset = G_objService.DB_ExecSelectSQL("Select * From SvcTruckBill Where TruckBillID = " & lKey, False)

        If rsMyRecordset.EOF Then
            rsMyRecordset.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' The result is set to True before the columns are read; a failure while reading any
        ' column resets it to False in the handler.
        LoadDataFromDB = True

        ' Values pass through the service helpers: SB_MyVal for numbers, SB_MyTrim for strings and
        ' DB_MyDate for dates. Each column name here must match those in GetUpdateSQL and
        ' GetInsertSQL.
        lOrderBillID = G_objService.SB_MyVal(rsMyRecordset.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsMyRecordset.Fields("HBillID").Value)
        strTruckBillCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckBillCode").Value)
        strTruckCompanyNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCompanyNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsMyRecordset.Fields("MakingDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("ClassNo").Value)
        strArrangePersonNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("ArrangePersonNo").Value)
        dtArrangeDate = G_objService.DB_MyDate(rsMyRecordset.Fields("ArrangeDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("OverPersonNo").Value)
        dtOverDate = G_objService.DB_MyDate(rsMyRecordset.Fields("OverDate").Value)
        lStatusTruckFlag = G_objService.SB_MyVal(rsMyRecordset.Fields("StatusTruckFlag").Value)
        strGetCompanyNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("GetCompanyNo").Value)
        strGettingAddress = G_objService.SB_MyTrim(rsMyRecordset.Fields("GettingAddress").Value)
        strGetContactor = G_objService.SB_MyTrim(rsMyRecordset.Fields("GetContactor").Value)
        strGetTel = G_objService.SB_MyTrim(rsMyRecordset.Fields("GetTel").Value)
        strGetFax = G_objService.SB_MyTrim(rsMyRecordset.Fields("GetFax").Value)
        strLoadCompanyNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadCompanyNo").Value)
        strLoadingAddress = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadingAddress").Value)
        strLoadContactor = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadContactor").Value)
        strLoadTel = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadTel").Value)
        strLoadFax = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadFax").Value)
        strSendCompanyNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("SendCompanyNo").Value)
        strSendingAddress = G_objService.SB_MyTrim(rsMyRecordset.Fields("SendingAddress").Value)
        strSendContactor = G_objService.SB_MyTrim(rsMyRecordset.Fields("SendContactor").Value)
        strSendTel = G_objService.SB_MyTrim(rsMyRecordset.Fields("SendTel").Value)
        strSendFax = G_objService.SB_MyTrim(rsMyRecordset.Fields("SendFax").Value)
        strRetCompanyNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("RetCompanyNo").Value)
        strReturnAddress = G_objService.SB_MyTrim(rsMyRecordset.Fields("ReturnAddress").Value)
        strRetContactor = G_objService.SB_MyTrim(rsMyRecordset.Fields("RetContactor").Value)
        strRetTel = G_objService.SB_MyTrim(rsMyRecordset.Fields("RetTel").Value)
        strRetFax = G_objService.SB_MyTrim(rsMyRecordset.Fields("RetFax").Value)
        strTruckNote = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckNote").Value)

        dtProcessFrmDate = G_objService.DB_MyDate(rsMyRecordset.Fields("ProcessFrmDate").Value)
        dtProcessToDate = G_objService.DB_MyDate(rsMyRecordset.Fields("ProcessToDate").Value)
        strProcessNote = G_objService.SB_MyTrim(rsMyRecordset.Fields("ProcessNote").Value)
        strTruckFeeNote = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckFeeNote").Value)

        strTkContainerChar = G_objService.SB_MyTrim(rsMyRecordset.Fields("TkContainerChar").Value)
        strTkContainerCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("TkContainerCode").Value)
        strTkSealCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("TkSealCode").Value)

        dtGetBegDate = G_objService.DB_MyDate(rsMyRecordset.Fields("GetBegDate").Value)
        dtLoadBegDate = G_objService.DB_MyDate(rsMyRecordset.Fields("LoadBegDate").Value)
        dtSendBegDate = G_objService.DB_MyDate(rsMyRecordset.Fields("SendBegDate").Value)
        dtRetBegDate = G_objService.DB_MyDate(rsMyRecordset.Fields("RetBegDate").Value)

        strTruckCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCode").Value)
        lTruckCarType = G_objService.SB_MyVal(rsMyRecordset.Fields("TruckCarType").Value)
        cDistantCount = G_objService.SB_MyVal(rsMyRecordset.Fields("DistantCount").Value)
        cOilCount = G_objService.SB_MyVal(rsMyRecordset.Fields("OilCount").Value)
        cTrkQtyCount = G_objService.SB_MyVal(rsMyRecordset.Fields("TrkQtyCount").Value)
        cCarQtyCount = G_objService.SB_MyVal(rsMyRecordset.Fields("CarQtyCount").Value)
        cBadQtyCount = G_objService.SB_MyVal(rsMyRecordset.Fields("BadQtyCount").Value)
        strTruckDriverName = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckDriverName").Value)
        strLoadingProvinceNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadingProvinceNo").Value)
        strLoadingCityNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadingCityNo").Value)
        strLoadingAreaNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadingAreaNo").Value)
        strLoadingDestination = G_objService.SB_MyTrim(rsMyRecordset.Fields("LoadingDestination").Value)
        strDeliveryProvinceNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("DeliveryProvinceNo").Value)
        strDeliveryCityNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("DeliveryCityNo").Value)
        strDeliveryAreaNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("DeliveryAreaNo").Value)
        strDeliveryDestination = G_objService.SB_MyTrim(rsMyRecordset.Fields("DeliveryDestination").Value)
        cTrkWeightCount = G_objService.SB_MyVal(rsMyRecordset.Fields("TrkWeightCount").Value)
        cTrkVolumnCount = G_objService.SB_MyVal(rsMyRecordset.Fields("TrkVolumnCount").Value)
        lOut1ID = G_objService.SB_MyVal(rsMyRecordset.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsMyRecordset.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsMyRecordset.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(rsMyRecordset.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(rsMyRecordset.Fields("Out5ID").Value)
        lTruckBillType = G_objService.SB_MyVal(rsMyRecordset.Fields("TruckBillType").Value)
        strTruckLoadNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckLoadNo").Value)
        strTruckDestNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckDestNo").Value)
        lTransferResult = G_objService.SB_MyVal(rsMyRecordset.Fields("TransferResult").Value)
        strTrkResultPerSon = G_objService.SB_MyTrim(rsMyRecordset.Fields("TrkResultPerSon").Value)
        dtTrkResultDate = G_objService.DB_MyDate(rsMyRecordset.Fields("TrkResultDate").Value)
        cFeeWeightCount = G_objService.SB_MyVal(rsMyRecordset.Fields("FeeWeightCount").Value)
        strTrkResultNote = G_objService.SB_MyTrim(rsMyRecordset.Fields("TrkResultNote").Value)
        lTransportType = G_objService.SB_MyVal(rsMyRecordset.Fields("TransportType").Value)
        strTruckCompanyContactNo = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCompanyContactNo").Value)
        strTruckCompanyTel = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCompanyTel").Value)
        strTruckCompanyFax = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCompanyFax").Value)
        strTruckCompanyEmail = G_objService.SB_MyTrim(rsMyRecordset.Fields("TruckCompanyEmail").Value)
        lTrkAirSeaType = G_objService.SB_MyVal(rsMyRecordset.Fields("TrkAirSeaType").Value)
        lTrkRoadType = G_objService.SB_MyVal(rsMyRecordset.Fields("TrkRoadType").Value)
        lTruckWholeType = G_objService.SB_MyVal(rsMyRecordset.Fields("TruckWholeType").Value)

        ' On the normal path the recordset is closed here, before the function exits.
        rsMyRecordset.Close()

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it was assigned and is still open, since the error may
        ' come from the query itself or from a read before the close.
        If Not rsMyRecordset Is Nothing AndAlso rsMyRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then rsMyRecordset.Close()

        Exit Function
    End Function
    ''' <summary>
    ''' Builds one UPDATE statement that sets every column from the fields and is keyed on
    ''' lTruckBillID. Strings are quoted after SB_FormatSQLString, dates are quoted in a fixed
    ''' 24-hour format, and integers and decimals are appended unquoted through implicit string
    ''' conversion.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcTruckBill Set "
        ' Example: lOrderBillID 57 gives "OrderBillID=57,", and a cleared value gives
        ' "OrderBillID=-1,".
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "TruckBillCode='" & G_objService.SB_FormatSQLString(strTruckBillCode) & "',"
        strSQL = strSQL & "TruckCompanyNo='" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Format with "yyyy-MM-dd HH:mm:ss" produces four-digit years, two-digit fields and a
        ' 24-hour clock, independent of the short date pattern.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "ArrangePersonNo='" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
        strSQL = strSQL & "ArrangeDate='" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusTruckFlag=" & lStatusTruckFlag & ","
        strSQL = strSQL & "GetCompanyNo='" & G_objService.SB_FormatSQLString(strGetCompanyNo) & "',"
        strSQL = strSQL & "GettingAddress='" & G_objService.SB_FormatSQLString(strGettingAddress) & "',"
        strSQL = strSQL & "GetContactor='" & G_objService.SB_FormatSQLString(strGetContactor) & "',"
        strSQL = strSQL & "GetTel='" & G_objService.SB_FormatSQLString(strGetTel) & "',"
        strSQL = strSQL & "GetFax='" & G_objService.SB_FormatSQLString(strGetFax) & "',"
        strSQL = strSQL & "LoadCompanyNo='" & G_objService.SB_FormatSQLString(strLoadCompanyNo) & "',"
        strSQL = strSQL & "LoadingAddress='" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "LoadContactor='" & G_objService.SB_FormatSQLString(strLoadContactor) & "',"
        strSQL = strSQL & "LoadTel='" & G_objService.SB_FormatSQLString(strLoadTel) & "',"
        strSQL = strSQL & "LoadFax='" & G_objService.SB_FormatSQLString(strLoadFax) & "',"
        strSQL = strSQL & "SendCompanyNo='" & G_objService.SB_FormatSQLString(strSendCompanyNo) & "',"
        strSQL = strSQL & "SendingAddress='" & G_objService.SB_FormatSQLString(strSendingAddress) & "',"
        strSQL = strSQL & "SendContactor='" & G_objService.SB_FormatSQLString(strSendContactor) & "',"
        strSQL = strSQL & "SendTel='" & G_objService.SB_FormatSQLString(strSendTel) & "',"
        strSQL = strSQL & "SendFax='" & G_objService.SB_FormatSQLString(strSendFax) & "',"
        strSQL = strSQL & "RetCompanyNo='" & G_objService.SB_FormatSQLString(strRetCompanyNo) & "',"
        strSQL = strSQL & "ReturnAddress='" & G_objService.SB_FormatSQLString(strReturnAddress) & "',"
        strSQL = strSQL & "RetContactor='" & G_objService.SB_FormatSQLString(strRetContactor) & "',"
        strSQL = strSQL & "RetTel='" & G_objService.SB_FormatSQLString(strRetTel) & "',"
        strSQL = strSQL & "RetFax='" & G_objService.SB_FormatSQLString(strRetFax) & "',"
        strSQL = strSQL & "TruckNote='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "ProcessFrmDate='" & Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProcessToDate='" & Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProcessNote='" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "TruckFeeNote='" & G_objService.SB_FormatSQLString(strTruckFeeNote) & "',"
        strSQL = strSQL & "TkContainerChar='" & G_objService.SB_FormatSQLString(strTkContainerChar) & "',"
        strSQL = strSQL & "TkContainerCode='" & G_objService.SB_FormatSQLString(strTkContainerCode) & "',"
        strSQL = strSQL & "TkSealCode='" & G_objService.SB_FormatSQLString(strTkSealCode) & "',"
        strSQL = strSQL & "GetBegDate='" & Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LoadBegDate='" & Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendBegDate='" & Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "RetBegDate='" & Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TruckCode='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "TruckCarType=" & lTruckCarType & ","
        ' Decimal fields follow the integer rule and carry their fractional digits as converted
        ' text.
        strSQL = strSQL & "DistantCount=" & cDistantCount & ","
        strSQL = strSQL & "OilCount=" & cOilCount & ","
        strSQL = strSQL & "TrkQtyCount=" & cTrkQtyCount & ","
        strSQL = strSQL & "CarQtyCount=" & cCarQtyCount & ","
        strSQL = strSQL & "BadQtyCount=" & cBadQtyCount & ","
        strSQL = strSQL & "TruckDriverName='" & G_objService.SB_FormatSQLString(strTruckDriverName) & "',"
        strSQL = strSQL & "LoadingProvinceNo='" & G_objService.SB_FormatSQLString(strLoadingProvinceNo) & "',"
        strSQL = strSQL & "LoadingCityNo='" & G_objService.SB_FormatSQLString(strLoadingCityNo) & "',"
        strSQL = strSQL & "LoadingAreaNo='" & G_objService.SB_FormatSQLString(strLoadingAreaNo) & "',"
        strSQL = strSQL & "LoadingDestination='" & G_objService.SB_FormatSQLString(strLoadingDestination) & "',"
        strSQL = strSQL & "DeliveryProvinceNo='" & G_objService.SB_FormatSQLString(strDeliveryProvinceNo) & "',"
        strSQL = strSQL & "DeliveryCityNo='" & G_objService.SB_FormatSQLString(strDeliveryCityNo) & "',"
        strSQL = strSQL & "DeliveryAreaNo='" & G_objService.SB_FormatSQLString(strDeliveryAreaNo) & "',"
        strSQL = strSQL & "DeliveryDestination='" & G_objService.SB_FormatSQLString(strDeliveryDestination) & "',"
        strSQL = strSQL & "TrkWeightCount=" & cTrkWeightCount & ","
        strSQL = strSQL & "TrkVolumnCount=" & cTrkVolumnCount & ","
        strSQL = strSQL & "Out1ID=" & lOut1ID & ","
        strSQL = strSQL & "Out2ID=" & lOut2ID & ","
        strSQL = strSQL & "Out3ID=" & lOut3ID & ","
        strSQL = strSQL & "Out4ID=" & lOut4ID & ","
        strSQL = strSQL & "Out5ID=" & lOut5ID & ","
        strSQL = strSQL & "TruckBillType=" & lTruckBillType & ","
        strSQL = strSQL & "TruckLoadNo='" & G_objService.SB_FormatSQLString(strTruckLoadNo) & "',"
        strSQL = strSQL & "TruckDestNo='" & G_objService.SB_FormatSQLString(strTruckDestNo) & "',"
        strSQL = strSQL & "TransferResult=" & lTransferResult & ","
        strSQL = strSQL & "TrkResultPerSon='" & G_objService.SB_FormatSQLString(strTrkResultPerSon) & "',"
        strSQL = strSQL & "TrkResultDate='" & Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeWeightCount=" & cFeeWeightCount & ","
        strSQL = strSQL & "TrkResultNote='" & G_objService.SB_FormatSQLString(strTrkResultNote) & "',"
        strSQL = strSQL & "TransportType =" & lTransportType & ","
        strSQL = strSQL & "TruckCompanyContactNo='" & G_objService.SB_FormatSQLString(strTruckCompanyContactNo) & "',"
        strSQL = strSQL & "TruckCompanyTel='" & G_objService.SB_FormatSQLString(strTruckCompanyTel) & "',"
        strSQL = strSQL & "TruckCompanyFax='" & G_objService.SB_FormatSQLString(strTruckCompanyFax) & "',"
        strSQL = strSQL & "TruckCompanyEmail='" & G_objService.SB_FormatSQLString(strTruckCompanyEmail) & "' ,"
        strSQL = strSQL & "TrkAirSeaType =" & lTrkAirSeaType & ","
        strSQL = strSQL & "TrkRoadType =" & lTrkRoadType & ","
        ' The last column has no trailing comma, and the Where clause starts with a space, so the
        ' two join into valid SQL.
        strSQL = strSQL & "TruckWholeType =" & lTruckWholeType & ""
        strSQL = strSQL & " Where TruckBillID=" & lTruckBillID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT statement. The column list and the values list must match position by
    ''' position. A column added to one list but not the other shifts every later value into the
    ''' wrong column. TruckBillID is left out because the database assigns it and DB_GetInsertID
    ''' returns it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcTruckBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "TruckBillCode,"
        strSQL = strSQL & "TruckCompanyNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "ArrangePersonNo,"
        strSQL = strSQL & "ArrangeDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "StatusTruckFlag,"
        strSQL = strSQL & "GetCompanyNo,"
        strSQL = strSQL & "GettingAddress,"
        strSQL = strSQL & "GetContactor,"
        strSQL = strSQL & "GetTel,"
        strSQL = strSQL & "GetFax,"
        strSQL = strSQL & "LoadCompanyNo,"
        strSQL = strSQL & "LoadingAddress,"
        strSQL = strSQL & "LoadContactor,"
        strSQL = strSQL & "LoadTel,"
        strSQL = strSQL & "LoadFax,"
        strSQL = strSQL & "SendCompanyNo,"
        strSQL = strSQL & "SendingAddress,"
        strSQL = strSQL & "SendContactor,"
        strSQL = strSQL & "SendTel,"
        strSQL = strSQL & "SendFax,"
        strSQL = strSQL & "RetCompanyNo,"
        strSQL = strSQL & "ReturnAddress,"
        strSQL = strSQL & "RetContactor,"
        strSQL = strSQL & "RetTel,"
        strSQL = strSQL & "RetFax,"
        strSQL = strSQL & "TruckNote,"
        strSQL = strSQL & "ProcessFrmDate,"
        strSQL = strSQL & "ProcessToDate,"
        strSQL = strSQL & "ProcessNote,"
        strSQL = strSQL & "TruckFeeNote,"
        strSQL = strSQL & "TkContainerChar,"
        strSQL = strSQL & "TkContainerCode,"
        strSQL = strSQL & "TkSealCode,"
        strSQL = strSQL & "GetBegDate,"
        strSQL = strSQL & "LoadBegDate,"
        strSQL = strSQL & "SendBegDate,"
        strSQL = strSQL & "RetBegDate,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "TruckCarType,"
        strSQL = strSQL & "DistantCount,"
        strSQL = strSQL & "OilCount,"
        strSQL = strSQL & "TrkQtyCount,"
        strSQL = strSQL & "CarQtyCount,"
        strSQL = strSQL & "BadQtyCount,"
        strSQL = strSQL & "TruckDriverName,"
        strSQL = strSQL & "LoadingProvinceNo,"
        strSQL = strSQL & "LoadingCityNo,"
        strSQL = strSQL & "LoadingAreaNo,"
        strSQL = strSQL & "LoadingDestination,"
        strSQL = strSQL & "DeliveryProvinceNo,"
        strSQL = strSQL & "DeliveryCityNo,"
        strSQL = strSQL & "DeliveryAreaNo,"
        strSQL = strSQL & "DeliveryDestination,"
        strSQL = strSQL & "TrkWeightCount,"
        strSQL = strSQL & "TrkVolumnCount,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "Out4ID,"
        strSQL = strSQL & "Out5ID,"
        strSQL = strSQL & "TruckBillType,"
        strSQL = strSQL & "TruckLoadNo,"
        strSQL = strSQL & "TruckDestNo,"
        strSQL = strSQL & "TransferResult,"
        strSQL = strSQL & "TrkResultPerSon,"
        strSQL = strSQL & "TrkResultDate,"
        strSQL = strSQL & "FeeWeightCount,"
        strSQL = strSQL & "TrkResultNote,"
        strSQL = strSQL & "TransportType,"
        strSQL = strSQL & "TruckCompanyContactNo,"
        strSQL = strSQL & "TruckCompanyTel,"
        strSQL = strSQL & "TruckCompanyFax,"
        strSQL = strSQL & "TruckCompanyEmail,"
        strSQL = strSQL & "TrkAirSeaType,"
        strSQL = strSQL & "TrkRoadType,"
        strSQL = strSQL & "TruckWholeType"
        ' The values list follows in the same order as the column names above.
        strSQL = strSQL & ") Values("

        ' Numeric values are appended bare. For example, a cleared order id makes the list begin
        ' "-1,".
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lStatusTruckFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGettingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReturnAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "'" & Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckFeeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkContainerChar) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkSealCode) & "',"
        strSQL = strSQL & "'" & Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & lTruckCarType & ","
        strSQL = strSQL & cDistantCount & ","
        strSQL = strSQL & cOilCount & ","
        strSQL = strSQL & cTrkQtyCount & ","
        strSQL = strSQL & cCarQtyCount & ","
        strSQL = strSQL & cBadQtyCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryDestination) & "',"
        strSQL = strSQL & cTrkWeightCount & ","
        strSQL = strSQL & cTrkVolumnCount & ","
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & ","
        strSQL = strSQL & lOut4ID & ","
        strSQL = strSQL & lOut5ID & ","
        strSQL = strSQL & lTruckBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckLoadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDestNo) & "',"
        strSQL = strSQL & lTransferResult & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkResultPerSon) & "',"
        strSQL = strSQL & "'" & Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cFeeWeightCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkResultNote) & "',"
        strSQL = strSQL & lTransportType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyContactNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyEmail) & "' ,"
        strSQL = strSQL & lTrkAirSeaType & ","
        strSQL = strSQL & lTrkRoadType & ","
        ' The last value has no trailing comma, and the closing parenthesis is appended next.
        strSQL = strSQL & lTruckWholeType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value, with keys and Out IDs at -1, numbers at 0, strings
    ''' empty and dates at the placeholder. Status becomes CreateNew and ErrorMessage is left as it
    ''' is. It is called by the constructor, by LoadFromDB on failure and by Delete on success.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
            strTruckCompanyNo = ""
            strClassNo = ""
            strGettingAddress = ""
            strLoadingAddress = ""
            strSendingAddress = ""
        End If

        ' Because the status is CreateNew, a cleared object that is then filled and saved becomes
        ' an insert.
        lObjStatus = SysObjStatusConstants.CreateNew
        ' The -1 keys satisfy the "< 0" checks in LoadFromDB, CopyFromDB and Delete, and fail the
        ' "> 0" checks in SaveToDB, SetDefault and LoadPriCustomerTruckBill.
        lTruckBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        strTruckBillCode = ""
        strTruckCompanyNo = ""
        strMakingPersonNo = ""
        ' The placeholder date is written as is by the insert and update statements when a date
        ' was never set.
        dtMakingDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strClassNo = ""
        strArrangePersonNo = ""
        dtArrangeDate = CDate("1900-01-01")
        strOverPersonNo = ""
        dtOverDate = CDate("1900-01-01")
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
        dtProcessFrmDate = CDate("1900-01-01")
        dtProcessToDate = CDate("1900-01-01")
        strProcessNote = ""
        strTruckFeeNote = ""
        strTkContainerChar = ""
        strTkContainerCode = ""
        strTkSealCode = ""
        dtGetBegDate = CDate("1900-01-01")
        dtLoadBegDate = CDate("1900-01-01")
        dtSendBegDate = CDate("1900-01-01")
        dtRetBegDate = CDate("1900-01-01")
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
        dtTrkResultDate = CDate("1900-01-01")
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

    End Sub

    ''' <summary>
    ''' Constructor setup: a full clear with bCopy False.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData(False)

    End Sub

    ''' <summary>
    ''' Only LoadFromDB moves, to NeedSaveToDB. A CreateNew object stays CreateNew, so edits before
    ''' the first save are still inserted, and NeedSaveToDB stays as it is. Other states are left
    ''' unchanged, and SaveToDB refuses them.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.CreateNew

            Case SysObjStatusConstants.NeedSaveToDB

            Case SysObjStatusConstants.LoadFromDB
                lObjStatus = SysObjStatusConstants.NeedSaveToDB
            Case SysObjStatusConstants.SaveToDB

            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Generates a code only when none is set, so a code given by the caller is kept. The arguments
    ''' 11 and "" are passed to the service's generator as they are.
    ''' </summary>
    Private Sub SetFlowNo()
        If strTruckBillCode = "" Then strTruckBillCode = G_objService.FL_GenerateFlowNo(11, "")
    End Sub

    ''' <summary>
    ''' Runs during insert. When the bill has an order and system value 520 is 0, it fills each
    ''' empty container field from that order's sea record.
    ''' </summary>
    Private Sub SetDefault()
        Dim rsMyRecordset As ADODB.Recordset

        If lOrderBillID > 0 And Val(G_objService.DB_GetSystemValue(520)) = 0 Then
            ' The query joins the order to its sea record through OrderSeaID. An order with no
            ' matching sea record returns no row and nothing is filled.
            rsMyRecordset = G_objService.DB_ExecSelectSQL("Select AllContainerChar,AllContainerCode,AllSealCode From SvcOrderBill,SvcOrderSea Where SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID And OrderBillID=" & lOrderBillID, False)

            If Not rsMyRecordset.EOF Then
                ' Each field is taken only if it is still empty, so values the caller set win over
                ' the order's values.
                If strTkContainerChar = "" Then strTkContainerChar = G_objService.SB_MyTrim(rsMyRecordset.Fields("AllContainerChar").Value)
                If strTkSealCode = "" Then strTkSealCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("AllSealCode").Value)
                If strTkContainerCode = "" Then strTkContainerCode = G_objService.SB_MyTrim(rsMyRecordset.Fields("AllContainerCode").Value)
            End If
            ' The recordset is closed whether or not a row was found.
            rsMyRecordset.Close()
        End If

    End Sub
    ''' <summary>
    ''' Builds the pipe-separated text that Delete logs, from the fields as loaded. Example: key 12,
    ''' order 57 and house bill -1 give the start "(Delete TruckBill) -- IDs:12,57,-1|". Dates are
    ''' converted with the default Date-to-string conversion, not a fixed format.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLogString As String

        ' Trim applied to an Integer converts it to a string first, so each id appears as its
        ' plain decimal text.
        strLogString = "(Delete TruckBill) -- IDs:" & Trim(lTruckBillID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLogString = strLogString & " Code=" & Trim(strTruckBillCode) & "," & Trim(strTruckCompanyNo) & "," & Trim(strDepartmentNo) & "|"

        strLogString = strLogString & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLogString = strLogString & " Date=" & Trim(dtArrangeDate) & "," & Trim(dtOverDate) & "," & Trim(dtProcessFrmDate) & "," & Trim(dtProcessToDate)
        strLogString = strLogString & "|"

        strLogString = strLogString & " Flag=" & lStatusTruckFlag & "|"

        GetLogString = strLogString
    End Function
    ''' <summary>
    ''' Looks up a template truck bill stored on the PriCustomer row linked to order lOBLID through
    ''' OrderOperateID. When one is found, it copies that bill's company, address, contact, note,
    ''' car-type, distance and oil values into this object. The lookup happens only while system
    ''' value 42 is positive.
    ''' </summary>
    Private Sub LoadPriCustomerTruckBill(ByVal lOBLID As Integer)
        Dim rsMyRecordset As ADODB.Recordset
        Dim lTruckBLID As Integer
        Dim objTruckBill As SvcTruckBill

        ' A separate instance holds the template, so loading it does not disturb this object's
        ' fields. It gets the same service through SetService below.
        objTruckBill = New SvcTruckBill()
        lTruckBLID = -1

        If Val(G_objService.DB_GetSystemValue(42)) > 0 Then
            ' The lookup needs OrderOperateID > 0. Orders without one return no row, and
            ' lTruckBLID stays -1.
            rsMyRecordset = G_objService.DB_ExecSelectSQL("Select PriCustomer.TruckBillID From PriCustomer,SvcOrderBill where SvcOrderBill.OrderOperateID = PriCustomer.PriCustomerID And (SvcOrderBill.OrderBillID=" & lOBLID & ") And SvcOrderBill.OrderOperateID >0", False)

            If rsMyRecordset.EOF = False Then
                lTruckBLID = G_objService.SB_MyVal(rsMyRecordset.Fields("TruckBillID").Value)
            End If
            rsMyRecordset.Close()
        End If

        objTruckBill.SetService(G_objService)
        ' VB's And evaluates both operands, so LoadFromDB still runs when lTruckBLID is -1. It
        ' returns False at once for a negative key, and nothing is copied.
        If lTruckBLID > 0 And objTruckBill.LoadFromDB(lTruckBLID) Then
            ' Fields are assigned directly, bypassing the setters, so the status does not change.
            ' During the insert path of SaveToDB it is CreateNew anyway.
            strTruckCompanyNo = objTruckBill.TruckCompanyNo
            strGettingAddress = objTruckBill.GettingAddress
            strLoadingAddress = objTruckBill.LoadingAddress
            strSendingAddress = objTruckBill.SendingAddress
            strTruckNote = objTruckBill.TruckNote
            strGetContactor = objTruckBill.GetContactor
            strGetTel = objTruckBill.GetTel
            strGetFax = objTruckBill.GetFax
            strTruckFeeNote = objTruckBill.TruckFeeNote
            strGetCompanyNo = objTruckBill.GetCompanyNo
            strLoadCompanyNo = objTruckBill.LoadCompanyNo
            strSendCompanyNo = objTruckBill.SendCompanyNo
            strRetCompanyNo = objTruckBill.RetCompanyNo
            strReturnAddress = objTruckBill.ReturnAddress
            strLoadContactor = objTruckBill.LoadContactor
            strLoadTel = objTruckBill.LoadTel
            strLoadFax = objTruckBill.LoadFax
            strSendContactor = objTruckBill.SendContactor
            strSendTel = objTruckBill.SendTel
            strSendFax = objTruckBill.SendFax
            strRetContactor = objTruckBill.RetContactor
            strRetTel = objTruckBill.RetTel
            strRetFax = objTruckBill.RetFax
            lTruckCarType = objTruckBill.TruckCarType
            cDistantCount = objTruckBill.DistantCount
            cOilCount = objTruckBill.OilCount
        End If

    End Sub

    ''' <summary>
    ''' Runs the same procedure hook as a successful update (arguments 6 and 1) for the given key,
    ''' without loading or saving this object.
    ''' </summary>
    Public Sub CaculateContainer(ByVal lTruckBLID As Integer)

        Call ExecProcedure(G_objService, 6, 1, lTruckBLID, 0, "", "")

    End Sub

    ''' <summary>
    ''' Clones order lOBLID and truck bill lTruckBillID into new records, then copies the bill's car
    ''' details and container bills onto the clones. The parameters G_objService and lTruckBillID
    ''' hide the fields of the same names, so inside the body they refer to the arguments, and this
    ''' object's own key is not used. strErrorMsg is still this instance's field.
    ''' </summary>
    Public Function MakeTrkToOBL(ByVal G_objService As SysServer, ByVal lTruckBillID As Integer, ByVal lOBLID As Integer, Optional ByVal lHBLID As Integer = -1, Optional ByVal lSysInitTruckBill As Boolean = False) As Boolean

        Dim objOBL As SvcCBWholeBill
        Dim rsCar As ADODB.Recordset
        Dim strSQL As String
        Dim rsConFee As ADODB.Recordset
        Dim objCarDetail As TrkCarDetail
        Dim objConBill As SvcConBill
        Dim objConDetail As SvcConDetail
        Dim i As Integer
        Dim k As Integer
        Dim strConDetailSQL As String

        ' The helper objects are created once and reused in the loops below; each LoadFromDB
        ' replaces their contents.
        objOBL = New SvcCBWholeBill
        objCarDetail = New TrkCarDetail
        objConBill = New SvcConBill
        objConDetail = New SvcConDetail

        objOBL.SetService(G_objService)
        objCarDetail.SetService(G_objService)
        objConBill.SetService(G_objService)
        objConDetail.SetService(G_objService)


        ' Setting CreateNew after the load makes objOBL.SaveToDB insert a copy of the order, and
        ' Obj_Truck is set the same way so the truck bill is also inserted as new.
        If objOBL.LoadFromDB(lOBLID) Then
            objOBL.ObjStatus = SysObjStatusConstants.CreateNew
            If objOBL.Obj_Truck.LoadFromDB(lTruckBillID) Then
                objOBL.Obj_Truck.ObjStatus = SysObjStatusConstants.CreateNew
                ' The copy gets fresh making, OP and department values from login parameters 101
                ' and 100. It also gets the fixed type codes set below, a new code from flow
                ' sequence 70, and no truck-bill link.
                objOBL.Obj_OrderBill.MakingDate = Now()
                objOBL.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objOBL.Obj_OrderBill.OPNo = G_objService.LG_GetParaStr(101)
                objOBL.Obj_OrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
                objOBL.Obj_OrderBill.OBLInnerType = 100
                objOBL.Obj_OrderBill.AirSeaType = 1
                objOBL.Obj_OrderBill.ImExType = 0
                objOBL.Obj_OrderBill.WholePartType = 1100
                objOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(70, "")
                objOBL.Obj_OrderBill.TruckBillID = -1
                objOBL.Obj_OrderBill.SysInitTruckBill = lSysInitTruckBill
                objOBL.Obj_Truck.TruckBillType = 10
                If objOBL.SaveToDB Then

                    ' Writes the new order's id into Out1ID of the source truck bill, because
                    ' lTruckBillID here is the parameter and not the copy.
                    G_objService.DB_ExecUpdateSQL("Update SvcTruckBill set Out1ID=" & objOBL.Obj_OrderBill.OrderBillID & " where TruckBillID=" & lTruckBillID, False)
                    ' Selects the source bill's car details, skipping those with CarDtlStatus 2.
                    strSQL = "Select * from TrkCarDetail where TrkCarDetail.CarDtlStatus!=2 And TrkCarDetail.TruckBillID=" & lTruckBillID

                    rsCar = G_objService.DB_ExecSelectSQL(strSQL, False)

                    If Not rsCar.EOF Then
                        ' The loop runs RecordCount times and calls MoveNext at the end of every
                        ' pass, including passes where a load failed, so one bad row does not
                        ' repeat.
                        For i = 1 To rsCar.RecordCount
                            Dim lStatus As Boolean
                            lStatus = objCarDetail.LoadFromDB(G_objService.SB_MyVal(rsCar.Fields("TrkCarDetailID").Value))
                            If lStatus Then
                                Dim lStatus1 As Boolean
                                ' Uses the ConBillID of the source car detail to load the
                                ' container bill that will be copied.
                                lStatus1 = objConBill.LoadFromDB(objCarDetail.ConBillID)
                                If lStatus1 Then
                                    ' The detail rows are queried before objConBill is switched to
                                    ' CreateNew and saved. After SaveToDB, objConBill.ConBillID
                                    ' holds the new id, and a later query would find the copy's
                                    ' details instead of the source's.
                                    strConDetailSQL = "Select * from SvcConDetail where ConBillID=" & objConBill.ConBillID
                                    rsConFee = G_objService.DB_ExecSelectSQL(strConDetailSQL, False)

                                    ' The loaded container bill becomes a new record attached to
                                    ' the cloned order, house bill and truck bill.
                                    objConBill.ObjStatus = SysObjStatusConstants.CreateNew
                                    objConBill.OrderBillID = objOBL.Obj_OrderBill.OrderBillID
                                    objConBill.HBillID = objOBL.Obj_OrderBill.HBillID
                                    objConBill.TruckBillID = objOBL.Obj_Truck.TruckBillID

                                    ' The container bill must be saved first, because the
                                    ' car-detail and detail copies below take its new ConBillID.
                                    lStatus1 = objConBill.SaveToDB(False)
                                    If lStatus1 Then
                                        ' The car detail is copied as a new record with fresh
                                        ' making and latest stamps and links to the new truck bill
                                        ' and container bill. Its save result is not checked.
                                        objCarDetail.ObjStatus = SysObjStatusConstants.CreateNew
                                        objCarDetail.MakingDate = Now()
                                        objCarDetail.MakingPersonNo = G_objService.LG_GetParaStr(101)
                                        objCarDetail.LatestDate = Now()
                                        objCarDetail.LatestPersonNo = G_objService.LG_GetParaStr(101)
                                        objCarDetail.TruckBillID = objOBL.Obj_Truck.TruckBillID
                                        objCarDetail.ConBillID = objConBill.ConBillID
                                        objCarDetail.SaveToDB()
                                    End If
                                    ' The detail rows are copied only when the container-bill copy
                                    ' was saved, so they never point at a container bill that does
                                    ' not exist.
                                    If lStatus1 AndAlso Not rsConFee.EOF Then
                                        For k = 1 To rsConFee.RecordCount
                                            Dim n As Boolean
                                            ' Each source detail row is reloaded by its
                                            ' ConDetailID and saved as a new row under the copied
                                            ' container bill and order.
                                            n = objConDetail.LoadFromDB(G_objService.SB_MyVal(rsConFee.Fields("ConDetailID").Value))
                                            If n Then
                                                objConDetail.ObjStatus = SysObjStatusConstants.CreateNew
                                                objConDetail.ConBillID = objConBill.ConBillID
                                                objConDetail.OrderBillID = objOBL.Obj_OrderBill.OrderBillID
                                                objConDetail.HBillID = objOBL.Obj_OrderBill.HBillID
                                                objConDetail.SaveToDB()

                                            End If

                                            rsConFee.MoveNext()
                                        Next
                                    End If
                                    ' The detail recordset is closed for every container bill that
                                    ' loaded, whether or not any rows were copied.
                                    rsConFee.Close()
                                End If

                            End If

                            rsCar.MoveNext()
                        Next
                    End If
                    ' The car recordset is opened only after the order save succeeded, so it is
                    ' closed only on that path.
                    rsCar.Close()
                End If
                ' Returns True once both the order and the truck bill loaded, whether or not
                ' objOBL.SaveToDB succeeded. When the truck bill fails to load, execution leaves
                ' the If without a Return, and the function ends with the default False.
                Return True
            End If
        Else
            ' Only this branch sets a message; the truck-bill load failure above returns False
            ' without one.
            strErrorMsg = "未找到对应的托单!"
            Return False
        End If

    End Function

End Class
