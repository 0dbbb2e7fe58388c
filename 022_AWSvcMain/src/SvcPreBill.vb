' Holds one row of the SvcPreBill table in private fields and turns it into a house bill or a
' master bill. Each property setter that receives a different value calls ChangeObjStatus, which
' moves a Saved object to Modified. SaveToDB then chooses insert, update or no write from
' lObjStatus, while LoadFromDB, CopyFromDB, Delete and ClearData set that status back. All
' database work goes through G_objService, which SetService assigns, using SQL text built from the
' fields. MakeToHBL and MakeToMBL load the row if needed, copy fields into a new bill object and
' save it, copy the container lines through SavePreBillCon, and write the new bill IDs back into
' this row.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Partial Public Class SvcPreBill

    Inherits SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: NewNoSave inserts, Modified updates, Saved skips the write, and any other
    ''' value is rejected. ClearData sets it to NewNoSave.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants    '对象状态
    ''' <summary>
    ''' Set by whichever method fails. Neither ClearData nor the start of a call clears it, and most
    ''' failure paths append ErrorToString() to it, so text from earlier failures can remain in
    ''' front of the newest message.
    ''' </summary>
    Private strErrorMsg As String              '错误信息
    ''' <summary>
    ''' Key of the row. It is -1 after ClearData and CopyFromDB, meaning no row yet. The insert path
    ''' of SaveToDB replaces it with the value DB_GetInsertID returns.
    ''' </summary>
    Private lPreBillID As Integer
    ''' <summary>
    ''' OrderBillID column, -1 after ClearData. MakeToMBL refuses to run while it is above 0, and
    ''' both Make methods overwrite it with the ID held by the bill they create.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' HBillID column, -1 after ClearData. MakeToHBL refuses to run while it is above 0. MakeToMBL
    ''' also fills it, from the HBillID of the master bill object.
    ''' </summary>
    Private lHBillID As Integer
    ''' <summary>
    ''' Stored and loaded with the row. Neither Make method copies it.
    ''' </summary>
    Private lOutID As Integer
    ''' <summary>
    ''' When above 0 at insert time, SaveToDB calls InitNewPreBill with it before the flow number is
    ''' set.
    ''' </summary>
    Private lVslScheduleID As Integer
    Private lVslDisSchID As Integer
    ''' <summary>
    ''' If it is empty at insert time, SetFlowNo fills it with a generated flow number. A non-empty
    ''' code is kept as it is, including one carried over by CopyFromDB.
    ''' </summary>
    Private strPreBillCode As String
    ''' <summary>
    ''' Dates default to 1900-01-01 in ClearData and are written as yyyy-MM-dd HH:mm:ss text, so an
    ''' unset date is stored as 1900-01-01 00:00:00.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' Type codes like this one default to 0. They are copied as numbers into the vessel-voyage
    ''' part of a house bill and into the order part of a master bill.
    ''' </summary>
    Private lAirSeaType As Integer
    Private lWholePartType As Integer
    Private lImExType As Integer
    Private strVessleNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private dtCFSCutDate As Date
    Private strLoadPortNo As String
    Private strLoadPortName As String
    ''' <summary>
    ''' Both Make methods copy the middle port into the bill's port part and also into
    ''' Obj_DisVslvoyage as its discharge port, so the two start equal on every new bill.
    ''' </summary>
    Private strMiddlePortNo As String
    Private strMiddlePortName As String
    Private strDeliveryPortNo As String
    Private strDeliveryPortName As String
    Private strCargoSource As String
    Private strDestination As String
    Private strCustomerNo As String
    Private strCustomerName As String
    Private strSectionName As String
    ''' <summary>
    ''' Only MakeToHBL copies the contactor number; MakeToMBL copies strContactor instead.
    ''' </summary>
    Private strContactorNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strEMail As String
    Private strCustomerCode As String
    ''' <summary>
    ''' Becomes HBillNote on a house bill. On a master bill it is assigned to OrderBillNote but then
    ''' overwritten by strOrderNote.
    ''' </summary>
    Private strPriBillNote As String
    Private lQuantityCount As Integer
    ''' <summary>
    ''' Decimal quantities are read through SB_MyVal and written into the SQL unquoted, in the
    ''' current culture's text form of the number.
    ''' </summary>
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private lCargoType As Integer
    Private strPackageNo As String
    Private strPackage As String
    Private strCargoNameC As String
    ''' <summary>
    ''' Copied into the NewWtCount property of the bill's quantity part.
    ''' </summary>
    Private cNetWtCount As Decimal
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    Private strCargoName As String
    Private strMark As String
    Private dtStockDate As Date
    Private strStkGetTime As String
    Private dtDocDate As Date
    ''' <summary>
    ''' Serves as the delivery type: HBLDeliveryType on a house bill, and both MBLDeliveryType and
    ''' HBLDeliveryType on a master bill.
    ''' </summary>
    Private lHBLType As Integer
    Private strConsigneeNo As String
    Private lCustomDestType As Integer
    ''' <summary>
    ''' Only MakeToMBL uses it, as the master bill's OrderBillNote.
    ''' </summary>
    Private strOrderNote As String
    Private lCustomType As Integer
    Private strCustomAgentNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    ''' <summary>
    ''' Stored with the row only. Unlike strPriBillNote, neither Make method copies it.
    ''' </summary>
    Private strPreBillNote As String
    Private lTransModeType As Integer
    Private lPayModeType As Integer
    ''' <summary>
    ''' Both Make methods set it to 10 after their bill is saved. ClearData sets it to 0.
    ''' </summary>
    Private lPreBillStatus As Integer
    Private strAgentNo As String
    Private strSalesNo As String
    Private strOPNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    ''' <summary>
    ''' Defaults to -1 in ClearData, while the other type codes default to 0. Only MakeToMBL copies
    ''' it.
    ''' </summary>
    Private lOperateType As Integer
    Private strDepartmentNo As String
    Private strInvoHead As String
    ''' <summary>
    ''' Not a column: load and save never touch it, and ClearData leaves it alone. Only MakeToMBL
    ''' sets it, and MHBLCode(0) returns it.
    ''' </summary>
    Private strOrderBillCode As String
    ''' <summary>
    ''' Also not a column. MakeToMBL sets it from the master bill's house part, and MakeToHBL uses
    ''' it as BLCode. A house bill therefore gets a master code only when MakeToMBL ran earlier on
    ''' this same object.
    ''' </summary>
    Private strMasterCode As String
    Private strInvoHeadNo As String
    Private strContractCode As String
    ''' <summary>
    ''' Only MakeToMBL copies it, to the master bill's order part.
    ''' </summary>
    Private dtPreETADate As Date
    ''' <summary>
    ''' Copied only to a master bill, as Obj_Shipper.Notifier2.
    ''' </summary>
    Private strNotifier2 As String
    ''' <summary>
    ''' Copied only to a master bill's port part.
    ''' </summary>
    Private strPortRegionNo As String
    ''' <summary>
    ''' This field and the three below it are copied only to a house bill, through Obj_HBill.
    ''' </summary>
    Private strPayAtPlace As String
    Private strHMstPayModeName As String
    Private lHBLOriCount As Integer
    Private strIssuePlaceNo As String

    ''' <summary>
    ''' Every new object starts through ClearData, so it is NewNoSave with ID -1, and its first
    ''' SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only while DB_IsConnect reports a connection. Otherwise G_objService
    ''' keeps its old value and False is returned. Every database method here checks DB_IsConnect
    ''' again before use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller force the state. Setting Saved after edits makes the next SaveToDB return True
    ''' without writing; setting Modified forces a full update.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Status As SysObjStatusConstants)
            If lObjStatus <> Status Then
                lObjStatus = Status
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the accumulated text described at strErrorMsg; reading it does not clear it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, assigning a key here does not mark the object changed. On a Saved
    ''' object the next SaveToDB writes nothing. On a Modified one, the update's Where clause
    ''' targets the newly assigned key.
    ''' </summary>
    Public Property PreBillID() As Integer
        Get
            Return lPreBillID
        End Get
        Set(ByVal lValue As Integer)
            lPreBillID = lValue
        End Set
    End Property

    ''' <summary>
    ''' Like every setter below, it calls ChangeObjStatus only for a different value, so assigning
    ''' the same value leaves a Saved object Saved.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal lValue As Integer)
            If lOrderBillID <> lValue Then
                lOrderBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigned by both Make methods after their bill is saved. A value above 0 makes MakeToHBL
    ''' refuse.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal lValue As Integer)
            If lHBillID <> lValue Then
                lHBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID() As Integer
        Get
            Return lOutID
        End Get
        Set(ByVal lValue As Integer)
            If lOutID <> lValue Then
                lOutID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the insert path reads it for InitNewPreBill; changing it on a saved row just stores the
    ''' new value on update.
    ''' </summary>
    Public Property VslScheduleID() As Integer
        Get
            Return lVslScheduleID
        End Get
        Set(ByVal lValue As Integer)
            If lVslScheduleID <> lValue Then
                lVslScheduleID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; neither Make method copies it.
    ''' </summary>
    Public Property VslDisSchID() As Integer
        Get
            Return lVslDisSchID
        End Get
        Set(ByVal lValue As Integer)
            If lVslDisSchID <> lValue Then
                lVslDisSchID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A code set here before the first save stops SetFlowNo from generating one.
    ''' </summary>
    Public Property PreBillCode() As String
        Get
            Return strPreBillCode
        End Get
        Set(ByVal sValue As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them does
            ' not mark the object modified.
            If strPreBillCode <> sValue Then
                strPreBillCode = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeToHBL does not use this date; it stamps the house bill with Today.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal dtValue As Date)
            If dtMakingDate <> dtValue Then
                dtMakingDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal sValue As String)
            If strMakingPersonNo <> sValue Then
                strMakingPersonNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class sets the latest date or person automatically; they hold what callers
    ''' assign or what was loaded.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal dtValue As Date)
            If dtLatestDate <> dtValue Then
                dtLatestDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal sValue As String)
            If strLatestPersonNo <> sValue Then
                strLatestPersonNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied to a house bill's Obj_Vslvoyage and to a master bill's Obj_OrderBill.
    ''' </summary>
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal lValue As Integer)
            If lAirSeaType <> lValue Then
                lAirSeaType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal lValue As Integer)
            If lWholePartType <> lValue Then
                lWholePartType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal lValue As Integer)
            If lImExType <> lValue Then
                lImExType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Vessel number and name, voyage and shipping date go to Obj_Vslvoyage of a house bill and to
    ''' Obj_OrderBill of a master bill.
    ''' </summary>
    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal sValue As String)
            If strVessleNo <> sValue Then
                strVessleNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal sValue As String)
            If strVessleName <> sValue Then
                strVessleName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal sValue As String)
            If strVoyage <> sValue Then
                strVoyage = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal dtValue As Date)
            If dtShippingDate <> dtValue Then
                dtShippingDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored with the row only; neither Make method copies it.
    ''' </summary>
    Public Property CFSCutDate() As Date
        Get
            Return dtCFSCutDate
        End Get
        Set(ByVal dtValue As Date)
            If dtCFSCutDate <> dtValue Then
                dtCFSCutDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The loading port pair goes to Obj_Port as LoadingPortNo and LoadingPortName on both kinds of
    ''' bill.
    ''' </summary>
    Public Property LoadPortNo() As String
        Get
            Return strLoadPortNo
        End Get
        Set(ByVal sValue As String)
            If strLoadPortNo <> sValue Then
                strLoadPortNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadPortName() As String
        Get
            Return strLoadPortName
        End Get
        Set(ByVal sValue As String)
            If strLoadPortName <> sValue Then
                strLoadPortName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing the middle port also changes the discharge port that the next Make call writes.
    ''' </summary>
    Public Property MiddlePortNo() As String
        Get
            Return strMiddlePortNo
        End Get
        Set(ByVal sValue As String)
            If strMiddlePortNo <> sValue Then
                strMiddlePortNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePortName() As String
        Get
            Return strMiddlePortName
        End Get
        Set(ByVal sValue As String)
            If strMiddlePortName <> sValue Then
                strMiddlePortName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The delivery port pair goes to Obj_Port on both kinds of bill.
    ''' </summary>
    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal sValue As String)
            If strDeliveryPortNo <> sValue Then
                strDeliveryPortNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal sValue As String)
            If strDeliveryPortName <> sValue Then
                strDeliveryPortName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cargo source and destination go to Obj_Port on both kinds of bill.
    ''' </summary>
    Public Property CargoSource() As String
        Get
            Return strCargoSource
        End Get
        Set(ByVal sValue As String)
            If strCargoSource <> sValue Then
                strCargoSource = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Destination() As String
        Get
            Return strDestination
        End Get
        Set(ByVal sValue As String)
            If strDestination <> sValue Then
                strDestination = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied to Obj_Customer on both kinds of bill.
    ''' </summary>
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal sValue As String)
            If strCustomerNo <> sValue Then
                strCustomerNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; the bills receive the customer number, not this name.
    ''' </summary>
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal sValue As String)
            If strCustomerName <> sValue Then
                strCustomerName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; neither Make method copies it.
    ''' </summary>
    Public Property SectionName() As String
        Get
            Return strSectionName
        End Get
        Set(ByVal sValue As String)
            If strSectionName <> sValue Then
                strSectionName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactorNo() As String
        Get
            Return strContactorNo
        End Get
        Set(ByVal sValue As String)
            If strContactorNo <> sValue Then
                strContactorNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only MakeToMBL copies the contactor name.
    ''' </summary>
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal sValue As String)
            If strContactor <> sValue Then
                strContactor = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Tel and Fax go to Obj_Customer on both kinds of bill.
    ''' </summary>
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal sValue As String)
            If strTel <> sValue Then
                strTel = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal sValue As String)
            If strFax <> sValue Then
                strFax = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; neither Make method copies it.
    ''' </summary>
    Public Property EMail() As String
        Get
            Return strEMail
        End Get
        Set(ByVal sValue As String)
            If strEMail <> sValue Then
                strEMail = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied to Obj_Customer on both kinds of bill.
    ''' </summary>
    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal sValue As String)
            If strCustomerCode <> sValue Then
                strCustomerCode = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Feeds HBillNote on a house bill; see strPriBillNote for the master bill case.
    ''' </summary>
    Public Property PriBillNote() As String
        Get
            Return strPriBillNote
        End Get
        Set(ByVal sValue As String)
            If strPriBillNote <> sValue Then
                strPriBillNote = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity, weight, volume, cargo type, package and Chinese cargo name all go to Obj_Quantity
    ''' on both kinds of bill.
    ''' </summary>
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal lValue As Integer)
            If lQuantityCount <> lValue Then
                lQuantityCount = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal cValue As Decimal)
            If cWeightCount <> cValue Then
                cWeightCount = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal cValue As Decimal)
            If cVolumnCount <> cValue Then
                cVolumnCount = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoType() As Integer
        Get
            Return lCargoType
        End Get
        Set(ByVal lValue As Integer)
            If lCargoType <> lValue Then
                lCargoType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal sValue As String)
            If strPackageNo <> sValue Then
                strPackageNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal sValue As String)
            If strPackage <> sValue Then
                strPackage = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal sValue As String)
            If strCargoNameC <> sValue Then
                strCargoNameC = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetWtCount() As Decimal
        Get
            Return cNetWtCount
        End Get
        Set(ByVal cValue As Decimal)
            If cNetWtCount <> cValue Then
                cNetWtCount = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shipper, consignee and notifier go to Obj_Shipper on both kinds of bill.
    ''' </summary>
    Public Property Shipper() As String
        Get
            Return strShipper
        End Get
        Set(ByVal sValue As String)
            If strShipper <> sValue Then
                strShipper = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal sValue As String)
            If strConsignee <> sValue Then
                strConsignee = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Return strNotifier
        End Get
        Set(ByVal sValue As String)
            If strNotifier <> sValue Then
                strNotifier = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cargo name and mark go to Obj_CargoName on both kinds of bill.
    ''' </summary>
    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal sValue As String)
            If strCargoName <> sValue Then
                strCargoName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(ByVal sValue As String)
            If strMark <> sValue Then
                strMark = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stock date and stock time go to Obj_Stock on both kinds of bill.
    ''' </summary>
    Public Property StockDate() As Date
        Get
            Return dtStockDate
        End Get
        Set(ByVal dtValue As Date)
            If dtStockDate <> dtValue Then
                dtStockDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetTime() As String
        Get
            Return strStkGetTime
        End Get
        Set(ByVal sValue As String)
            If strStkGetTime <> sValue Then
                strStkGetTime = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; neither Make method copies it.
    ''' </summary>
    Public Property DocDate() As Date
        Get
            Return dtDocDate
        End Get
        Set(ByVal dtValue As Date)
            If dtDocDate <> dtValue Then
                dtDocDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLType() As Integer
        Get
            Return lHBLType
        End Get
        Set(ByVal lValue As Integer)
            If lHBLType <> lValue Then
                lHBLType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied to Obj_Shipper.ConsigneeNo on both kinds of bill.
    ''' </summary>
    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal sValue As String)
            If strConsigneeNo <> sValue Then
                strConsigneeNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Custom destination type, custom type and custom agent go to Obj_Custom on both kinds of
    ''' bill.
    ''' </summary>
    Public Property CustomDestType() As Integer
        Get
            Return lCustomDestType
        End Get
        Set(ByVal lValue As Integer)
            If lCustomDestType <> lValue Then
                lCustomDestType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNote() As String
        Get
            Return strOrderNote
        End Get
        Set(ByVal sValue As String)
            If strOrderNote <> sValue Then
                strOrderNote = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(ByVal lValue As Integer)
            If lCustomType <> lValue Then
                lCustomType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomAgentNo() As String
        Get
            Return strCustomAgentNo
        End Get
        Set(ByVal sValue As String)
            If strCustomAgentNo <> sValue Then
                strCustomAgentNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Commit flag and commit date are stored only; neither Make method reads them.
    ''' </summary>
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal lValue As Integer)
            If lCommitFlag <> lValue Then
                lCommitFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal dtValue As Date)
            If dtCommitDate <> dtValue Then
                dtCommitDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreBillNote() As String
        Get
            Return strPreBillNote
        End Get
        Set(ByVal sValue As String)
            If strPreBillNote <> sValue Then
                strPreBillNote = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Becomes HTransModeType on a house bill and TransModeType on a master bill.
    ''' </summary>
    Public Property TransModeType() As Integer
        Get
            Return lTransModeType
        End Get
        Set(ByVal lValue As Integer)
            If lTransModeType <> lValue Then
                lTransModeType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Becomes HMstPayModeType on a house bill. A master bill gets it twice, as MstPayModeType and
    ''' as its house part's HMstPayModeType.
    ''' </summary>
    Public Property PayModeType() As Integer
        Get
            Return lPayModeType
        End Get
        Set(ByVal lValue As Integer)
            If lPayModeType <> lValue Then
                lPayModeType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both Make methods assign 10 through this setter, so a loaded Saved row turns Modified and is
    ''' then updated.
    ''' </summary>
    Public Property PreBillStatus() As Integer
        Get
            Return lPreBillStatus
        End Get
        Set(ByVal lValue As Integer)
            If lPreBillStatus <> lValue Then
                lPreBillStatus = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Agent, carrier and order agent go to Obj_Vslvoyage of a house bill and to Obj_OrderBill of a
    ''' master bill.
    ''' </summary>
    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal sValue As String)
            If strAgentNo <> sValue Then
                strAgentNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied as BLSalesNo on a house bill. A master bill gets it as SalesNo and as its house
    ''' part's BLSalesNo.
    ''' </summary>
    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal sValue As String)
            If strSalesNo <> sValue Then
                strSalesNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only MakeToMBL copies it.
    ''' </summary>
    Public Property OPNo() As String
        Get
            Return strOPNo
        End Get
        Set(ByVal sValue As String)
            If strOPNo <> sValue Then
                strOPNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal sValue As String)
            If strCarrierNo <> sValue Then
                strCarrierNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Only MakeToMBL copies it; the default -1 is passed through when no value was set.
    ''' </summary>
    Public Property OperateType() As Integer
        Get
            Return lOperateType
        End Get
        Set(ByVal Value As Integer)
            If lOperateType <> Value Then
                lOperateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal sValue As String)
            If strOrderAgentNo <> sValue Then
                strOrderAgentNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Becomes HDepNo on a house bill and DepartmentNo on a master bill.
    ''' </summary>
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
    ''' The invoice head, its number and the contract code are stored only; neither Make method
    ''' copies them.
    ''' </summary>
    Public Property InvoHead() As String
        Get
            Return strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InvoHeadNo() As String
        Get
            Return strInvoHeadNo
        End Get
        Set(ByVal Value As String)
            If strInvoHeadNo <> Value Then
                strInvoHeadNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copied only to a master bill.
    ''' </summary>
    Public Property PreETADate() As Date
        Get
            Return dtPreETADate
        End Get
        Set(ByVal value As Date)
            If dtPreETADate <> value Then
                dtPreETADate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier2() As String
        Get
            Return strNotifier2
        End Get
        Set(ByVal value As String)
            If strNotifier2 <> value Then
                strNotifier2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegionNo() As String
        Get
            Return strPortRegionNo
        End Get
        Set(ByVal value As String)
            If strPortRegionNo <> value Then
                strPortRegionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayAtPlace() As String
        Get
            Return strPayAtPlace
        End Get
        Set(ByVal value As String)
            If strPayAtPlace <> value Then
                strPayAtPlace = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HMstPayModeName() As String
        Get
            Return strHMstPayModeName
        End Get
        Set(ByVal value As String)
            If strHMstPayModeName <> value Then
                strHMstPayModeName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLOriCount() As Integer
        Get
            Return lHBLOriCount
        End Get
        Set(ByVal value As Integer)
            If lHBLOriCount <> value Then
                lHBLOriCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssuePlaceNo() As String
        Get
            Return strIssuePlaceNo
        End Get
        Set(ByVal value As String)
            If strIssuePlaceNo <> value Then
                strIssuePlaceNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default property, so obj(0) gives the order bill code, and any other number, such as obj(1)
    ''' or obj(-1), gives the master code. Both stay Nothing until MakeToMBL sets them.
    ''' </summary>
    Default Public ReadOnly Property MHBLCode(ByVal lType As Integer) As String
        Get
            If lType = 0 Then
                Return strOrderBillCode
            End If

            Return strMasterCode
        End Get
    End Property

#Region "数据库操作函数"
    ''' <summary>
    ''' With the default -1 the current lPreBillID is used. A key still below 0 returns False at
    ''' once, leaving the fields and error text untouched. Key 0 passes this check and is sent to
    ''' the database.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim blnResult As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lPreBillID
        End If
        If lKey < 0 Then
            Return False
        End If

        blnResult = False
        ' Without a connection the handler at L1 runs, and its ClearData leaves the object empty
        ' with ID -1 and status NewNoSave, not holding its old row.
        If G_objService.DB_IsConnect = True Then
            ' A missing row makes LoadDataFromDB return False without a message of its own, so
            ' only the ErrorToString() text is added at L1.
            If LoadDataFromDB(lKey) = True Then
                ' The key is stored only after every column has been read.
                lPreBillID = lKey
                blnResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' A freshly loaded object is Saved, so SaveToDB writes nothing until a setter changes a
        ' value.
        lObjStatus = SysObjStatusConstants.ssStatusSaved
        Return blnResult
' Every failure in this method ends here, so any failed load discards the previous contents of the
' object.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Makes the object an unsaved copy of a row: the ID becomes -1 and the status NewNoSave, so
    ''' the next SaveToDB inserts a new row with the same values, including OrderBillID, HBillID and
    ''' PreBillCode. Because that code is not empty, SetFlowNo keeps it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPreBillID
        End If
        If lKey < 0 Then
            Return False
        ElseIf lKey = lPreBillID And lObjStatus = SysObjStatusConstants.ssStatusSaved Then
            lPreBillID = -1
            lObjStatus = SysObjStatusConstants.ssStatusNewNoSave
            Return True
        ElseIf LoadFromDB(lKey) = True Then
            lPreBillID = -1
            lObjStatus = SysObjStatusConstants.ssStatusNewNoSave
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True on success. On failure it returns
    ''' False with strErrorMsg set, and the status is left as it was.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ssStatusNewNoSave
                    ' This runs only on insert, before SetFlowNo and GetInsertSQL build the
                    ' values.
                    If lVslScheduleID > 0 Then
                        InitNewPreBill(lVslScheduleID)
                    End If
                    ' Fills PreBillCode only when it is still empty.
                    SetFlowNo()

                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. A result of 0 or
                    ' less counts as failure, and lPreBillID keeps that result.
                    lPreBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPreBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.ssStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.ssStatusModified
                    ' The update writes all 81 stored columns, not just the changed ones, keyed on
                    ' lPreBillID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.ssStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing changed since the last load or save, so no SQL runs.
                Case SysObjStatusConstants.ssStatusSaved
                    Return True

                ' Any other status, such as ssStatusNew, is rejected; ChangeObjStatus never moves
                ' an object out of that state.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The insert and update cases have already set SaveToDB to True when they reach this
        ' point.
        Exit Function
' Appends the runtime error text to the message set above, or to an older message if one is still
' there.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or the current row when no key is given.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lPreBillID
        End If

        ' A negative key returns False with a message; 0 is still passed to the Delete SQL.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so the concatenated SQL holds only a number.
            strSQL = "Delete From SvcPreBill Where PreBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.ssStatusNewNoSave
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
        ' ClearData runs after every successful delete, even when lKey named a row other than the
        ' one this object holds, so the object is emptied either way.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Selects the row by key and writes each column straight into its field, bypassing the
    ''' setters. lObjStatus is therefore unchanged here, and LoadFromDB sets it afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim rdData As ADODB.Recordset

        On Error GoTo L0
        ' Select * is read by column name, so renaming a column breaks the matching Fields lookup
        ' at run time and sends control to L0.
        strSQL = "Select * From SvcPreBill Where PreBillID = " & lKey
        rdData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF right after the query means no row has this key.
        If rdData.EOF = True Then
            rdData.Close()
            Return False
        End If

        LoadDataFromDB = True
        ' Numeric columns go through SB_MyVal, strings through SB_MyTrim and dates through
        ' DB_MyDate. The Decimal fields also use SB_MyVal, and the assignment converts its result.
        lOrderBillID = G_objService.SB_MyVal(rdData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rdData.Fields("HBillID").Value)
        lOutID = G_objService.SB_MyVal(rdData.Fields("OutID").Value)
        lVslScheduleID = G_objService.SB_MyVal(rdData.Fields("VslScheduleID").Value)
        lVslDisSchID = G_objService.SB_MyVal(rdData.Fields("VslDisSchID").Value)
        strPreBillCode = G_objService.SB_MyTrim(rdData.Fields("PreBillCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rdData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdData.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rdData.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rdData.Fields("LatestPersonNo").Value)
        lAirSeaType = G_objService.SB_MyVal(rdData.Fields("AirSeaType").Value)
        lWholePartType = G_objService.SB_MyVal(rdData.Fields("WholePartType").Value)
        lImExType = G_objService.SB_MyVal(rdData.Fields("ImExType").Value)
        strVessleNo = G_objService.SB_MyTrim(rdData.Fields("VessleNo").Value)
        strVessleName = G_objService.SB_MyTrim(rdData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rdData.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rdData.Fields("ShippingDate").Value)
        dtCFSCutDate = G_objService.DB_MyDate(rdData.Fields("CFSCutDate").Value)
        strLoadPortNo = G_objService.SB_MyTrim(rdData.Fields("LoadPortNo").Value)
        strLoadPortName = G_objService.SB_MyTrim(rdData.Fields("LoadPortName").Value)
        strMiddlePortNo = G_objService.SB_MyTrim(rdData.Fields("MiddlePortNo").Value)
        strMiddlePortName = G_objService.SB_MyTrim(rdData.Fields("MiddlePortName").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rdData.Fields("DeliveryPortNo").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(rdData.Fields("DeliveryPortName").Value)
        strCargoSource = G_objService.SB_MyTrim(rdData.Fields("CargoSource").Value)
        strDestination = G_objService.SB_MyTrim(rdData.Fields("Destination").Value)
        strCustomerNo = G_objService.SB_MyTrim(rdData.Fields("CustomerNo").Value)
        strCustomerName = G_objService.SB_MyTrim(rdData.Fields("CustomerName").Value)
        strSectionName = G_objService.SB_MyTrim(rdData.Fields("SectionName").Value)
        strContactorNo = G_objService.SB_MyTrim(rdData.Fields("ContactorNo").Value)
        strContactor = G_objService.SB_MyTrim(rdData.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(rdData.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(rdData.Fields("Fax").Value)
        strEMail = G_objService.SB_MyTrim(rdData.Fields("EMail").Value)
        strCustomerCode = G_objService.SB_MyTrim(rdData.Fields("CustomerCode").Value)
        strPriBillNote = G_objService.SB_MyTrim(rdData.Fields("PriBillNote").Value)
        lQuantityCount = G_objService.SB_MyVal(rdData.Fields("QuantityCount").Value)
        cWeightCount = G_objService.SB_MyVal(rdData.Fields("WeightCount").Value)
        cVolumnCount = G_objService.SB_MyVal(rdData.Fields("VolumnCount").Value)
        lCargoType = G_objService.SB_MyVal(rdData.Fields("CargoType").Value)
        strPackageNo = G_objService.SB_MyTrim(rdData.Fields("PackageNo").Value)
        strPackage = G_objService.SB_MyTrim(rdData.Fields("Package").Value)
        strCargoNameC = G_objService.SB_MyTrim(rdData.Fields("CargoNameC").Value)
        cNetWtCount = G_objService.SB_MyVal(rdData.Fields("NetWtCount").Value)
        strShipper = G_objService.SB_MyTrim(rdData.Fields("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(rdData.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(rdData.Fields("Notifier").Value)
        strCargoName = G_objService.SB_MyTrim(rdData.Fields("CargoName").Value)
        strMark = G_objService.SB_MyTrim(rdData.Fields("Mark").Value)
        dtStockDate = G_objService.DB_MyDate(rdData.Fields("StockDate").Value)
        strStkGetTime = G_objService.SB_MyTrim(rdData.Fields("StkGetTime").Value)
        dtDocDate = G_objService.DB_MyDate(rdData.Fields("DocDate").Value)
        lHBLType = G_objService.SB_MyVal(rdData.Fields("HBLType").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rdData.Fields("ConsigneeNo").Value)
        lCustomDestType = G_objService.SB_MyVal(rdData.Fields("CustomDestType").Value)
        strOrderNote = G_objService.SB_MyTrim(rdData.Fields("OrderNote").Value)
        lCustomType = G_objService.SB_MyVal(rdData.Fields("CustomType").Value)
        strCustomAgentNo = G_objService.SB_MyTrim(rdData.Fields("CustomAgentNo").Value)
        lCommitFlag = G_objService.SB_MyVal(rdData.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(rdData.Fields("CommitDate").Value)
        strPreBillNote = G_objService.SB_MyTrim(rdData.Fields("PreBillNote").Value)
        lTransModeType = G_objService.SB_MyVal(rdData.Fields("TransModeType").Value)
        lPayModeType = G_objService.SB_MyVal(rdData.Fields("PayModeType").Value)
        lPreBillStatus = G_objService.SB_MyVal(rdData.Fields("PreBillStatus").Value)
        strAgentNo = G_objService.SB_MyTrim(rdData.Fields("AgentNo").Value)
        strSalesNo = G_objService.SB_MyTrim(rdData.Fields("SalesNo").Value)
        strOPNo = G_objService.SB_MyTrim(rdData.Fields("OPNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rdData.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(rdData.Fields("OrderAgentNo").Value)
        lOperateType = G_objService.SB_MyVal(rdData.Fields("OperateType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rdData.Fields("DepartmentNo").Value)
        strInvoHead = G_objService.SB_MyTrim(rdData.Fields("InvoHead").Value)
        strInvoHeadNo = G_objService.SB_MyTrim(rdData.Fields("InvoHeadNo").Value)
        strContractCode = G_objService.SB_MyTrim(rdData.Fields("ContractCode").Value)
        dtPreETADate = G_objService.DB_MyDate(rdData.Fields("PreETADate").Value)
        strNotifier2 = G_objService.SB_MyTrim(rdData.Fields("Notifier2").Value)
        strPortRegionNo = G_objService.SB_MyTrim(rdData.Fields("PortRegionNo").Value)
        strPayAtPlace = G_objService.SB_MyTrim(rdData.Fields("PayAtPlace").Value)
        strHMstPayModeName = G_objService.SB_MyTrim(rdData.Fields("HMstPayModeName").Value)
        lHBLOriCount = G_objService.SB_MyVal(rdData.Fields("HBLOriCount").Value)
        ' strOrderBillCode and strMasterCode are not read, so they keep whatever they held before.
        strIssuePlaceNo = G_objService.SB_MyTrim(rdData.Fields("IssuePlaceNo").Value)
        rdData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rdData may still be Nothing if the query itself failed, and may already be closed if it
        ' was closed before the error, so both are checked.
        If Not rdData Is Nothing Then
            If rdData.State <> ObjectStateEnum.adStateClosed Then rdData.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update of all 81 stored columns from the current fields. Strings pass through
    ''' SB_FormatSQLString and are single-quoted, dates are quoted in yyyy-MM-dd HH:mm:ss form, and
    ''' Integer and Decimal fields are appended as bare numbers.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcPreBill Set "
        ' Example: lOrderBillID = -1 after ClearData gives OrderBillID=-1, and a WeightCount of
        ' 12.5 gives WeightCount=12.5 in a culture that writes a dot.
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OutID=" & lOutID & ","
        strSQL = strSQL & "VslScheduleID=" & lVslScheduleID & ","
        strSQL = strSQL & "VslDisSchID=" & lVslDisSchID & ","
        strSQL = strSQL & "PreBillCode='" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"
        ' This pattern turns 1900-01-01 into '1900-01-01 00:00:00', the stored form of an unset
        ' date.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "WholePartType=" & lWholePartType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CFSCutDate='" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LoadPortNo='" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL = strSQL & "LoadPortName='" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"
        strSQL = strSQL & "MiddlePortNo='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL = strSQL & "MiddlePortName='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "Destination='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "SectionName='" & G_objService.SB_FormatSQLString(strSectionName) & "',"
        strSQL = strSQL & "ContactorNo='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "PriBillNote='" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"
        strSQL = strSQL & "QuantityCount=" & lQuantityCount & ","
        strSQL = strSQL & "WeightCount=" & cWeightCount & ","
        strSQL = strSQL & "VolumnCount=" & cVolumnCount & ","
        strSQL = strSQL & "CargoType=" & lCargoType & ","
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "NetWtCount=" & cNetWtCount & ","
        strSQL = strSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "StockDate='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkGetTime='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "DocDate='" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HBLType=" & lHBLType & ","
        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "CustomDestType=" & lCustomDestType & ","
        strSQL = strSQL & "OrderNote='" & G_objService.SB_FormatSQLString(strOrderNote) & "',"
        strSQL = strSQL & "CustomType=" & lCustomType & ","
        strSQL = strSQL & "CustomAgentNo='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreBillNote='" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"
        strSQL = strSQL & "TransModeType=" & lTransModeType & ","
        strSQL = strSQL & "PayModeType=" & lPayModeType & ","
        strSQL = strSQL & "PreBillStatus=" & lPreBillStatus & ","
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "OPNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "OperateType=" & lOperateType & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "InvoHeadNo='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "PreETADate='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & "PayAtPlace='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "HMstPayModeName='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & "HBLOriCount=" & lHBLOriCount & ","
        ' The last pair has no trailing comma, so a column added after it must also add a comma to
        ' this line.
        strSQL = strSQL & "IssuePlaceNo='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"
        ' The row is chosen by lPreBillID alone.
        strSQL = strSQL & " Where PreBillID=" & lPreBillID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Lists the same 81 columns as GetUpdateSQL, leaving out PreBillID, whose value comes back
    ''' from DB_GetInsertID. Adding a field means changing this column list, the values list,
    ''' GetUpdateSQL, LoadDataFromDB and ClearData together.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcPreBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutID,"
        strSQL = strSQL & "VslScheduleID,"
        strSQL = strSQL & "VslDisSchID,"
        strSQL = strSQL & "PreBillCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "CFSCutDate,"
        strSQL = strSQL & "LoadPortNo,"
        strSQL = strSQL & "LoadPortName,"
        strSQL = strSQL & "MiddlePortNo,"
        strSQL = strSQL & "MiddlePortName,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "DeliveryPortName,"
        strSQL = strSQL & "CargoSource,"
        strSQL = strSQL & "Destination,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "SectionName,"
        strSQL = strSQL & "ContactorNo,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "EMail,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "PriBillNote,"
        strSQL = strSQL & "QuantityCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "CargoType,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "NetWtCount,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "StockDate,"
        strSQL = strSQL & "StkGetTime,"
        strSQL = strSQL & "DocDate,"
        strSQL = strSQL & "HBLType,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "CustomDestType,"
        strSQL = strSQL & "OrderNote,"
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "CustomAgentNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "PreBillNote,"
        strSQL = strSQL & "TransModeType,"
        strSQL = strSQL & "PayModeType,"
        strSQL = strSQL & "PreBillStatus,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "OPNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "InvoHead,"
        strSQL = strSQL & "InvoHeadNo,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "PreETADate,"
        strSQL = strSQL & "Notifier2,"
        strSQL = strSQL & "PortRegionNo,"
        strSQL = strSQL & "PayAtPlace,"
        strSQL = strSQL & "HMstPayModeName,"
        strSQL = strSQL & "HBLOriCount,"
        strSQL = strSQL & "IssuePlaceNo"
        ' The values start here and must follow the column names above position by position; a
        ' shift puts each value into its neighbour's column.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOutID & ","
        strSQL = strSQL & lVslScheduleID & ","
        strSQL = strSQL & lVslDisSchID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"
        strSQL = strSQL & lQuantityCount & ","
        strSQL = strSQL & cWeightCount & ","
        strSQL = strSQL & cVolumnCount & ","
        strSQL = strSQL & lCargoType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & cNetWtCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "'" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lHBLType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & lCustomDestType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNote) & "',"
        strSQL = strSQL & lCustomType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"
        strSQL = strSQL & lTransModeType & ","
        strSQL = strSQL & lPayModeType & ","
        strSQL = strSQL & lPreBillStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & lOperateType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & lHBLOriCount & ","
        ' Like the column list, the last value has no trailing comma.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
#End Region

    ''' <summary>
    ''' Resets every stored field: IDs to -1, strings to empty, numbers to 0 except lOperateType,
    ''' and dates to 1900-01-01. strErrorMsg, strOrderBillCode and strMasterCode are left as they
    ''' are.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is set first. The direct field writes below bypass ChangeObjStatus, so it
        ' stays NewNoSave.
        lObjStatus = SysObjStatusConstants.ssStatusNewNoSave
        lPreBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        lOutID = -1
        lVslScheduleID = -1
        lVslDisSchID = -1
        strPreBillCode = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lAirSeaType = 0
        lWholePartType = 0
        lImExType = 0
        strVessleNo = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        dtCFSCutDate = CDate("1900-01-01")
        strLoadPortNo = ""
        strLoadPortName = ""
        strMiddlePortNo = ""
        strMiddlePortName = ""
        strDeliveryPortNo = ""
        strDeliveryPortName = ""
        strCargoSource = ""
        strDestination = ""
        strCustomerNo = ""
        strCustomerName = ""
        strSectionName = ""
        strContactorNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strEMail = ""
        strCustomerCode = ""
        strPriBillNote = ""
        lQuantityCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        lCargoType = 0
        strPackageNo = ""
        strPackage = ""
        strCargoNameC = ""
        cNetWtCount = 0
        strShipper = ""
        strConsignee = ""
        strNotifier = ""
        strCargoName = ""
        strMark = ""
        dtStockDate = CDate("1900-01-01")
        strStkGetTime = ""
        dtDocDate = CDate("1900-01-01")
        lHBLType = 0
        strConsigneeNo = ""
        lCustomDestType = 0
        strOrderNote = ""
        lCustomType = 0
        strCustomAgentNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strPreBillNote = ""
        lTransModeType = 0
        lPayModeType = 0
        lPreBillStatus = 0
        strAgentNo = ""
        strSalesNo = ""
        strOPNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        strDepartmentNo = ""
        ' The one type code reset to -1 rather than 0.
        lOperateType = -1
        strInvoHead = ""
        strInvoHeadNo = ""
        strContractCode = ""
        dtPreETADate = CDate("1900-01-01")
        strNotifier2 = ""
        strPortRegionNo = ""
        strPayAtPlace = ""
        strHMstPayModeName = ""
        lHBLOriCount = 0
        strIssuePlaceNo = ""
    End Sub

#Region "内部私有函数"
    ''' <summary>
    ''' Used by the constructor, so a new object and a cleared one start from the same values.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved moves to Modified. NewNoSave stays, so the pending insert is kept; Modified
    ''' stays; ssStatusNew is left unchanged. Example: after LoadFromDB the status is Saved, one
    ''' setter call with a new value turns it Modified, and the next SaveToDB runs an update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ssStatusNewNoSave
            Case SysObjStatusConstants.ssStatusModified
            Case SysObjStatusConstants.ssStatusSaved
                lObjStatus = SysObjStatusConstants.ssStatusModified
            Case SysObjStatusConstants.ssStatusNew
        End Select
    End Sub
#End Region

#Region "业务独立函数"
    ''' <summary>
    ''' Creates a house bill from this booking and links it back; lOBLID becomes the new bill's
    ''' OrderBillID. It returns False with strErrorMsg set when the key is invalid, the row cannot
    ''' be loaded or a house bill already exists. When the bill's own SaveToDB fails, it returns
    ''' False without setting a message here.
    ''' </summary>
    Public Function MakeToHBL(Optional ByVal lKey As Integer = -1, _
                              Optional ByVal lOBLID As Integer = -1, _
                              Optional ByVal lScheduleIndex As Integer = -1) As Boolean
        Dim svcHBill As SvcCBPartBill
        Dim blnSaved As Boolean

        MakeToHBL = False

        ' Here a key of 0 also falls back to lPreBillID, whereas LoadFromDB replaces only negative
        ' keys.
        If lKey <= 0 Then
            lKey = lPreBillID
        End If

        If lKey <= 0 Then
            MakeToHBL = False
            strErrorMsg = "数据错误!"
            Exit Function
        End If

        blnSaved = False
        ' The in-memory row is reused only when it has this key and no unsaved changes; otherwise
        ' it is reloaded, which drops any pending edits.
        If lKey = lPreBillID And lObjStatus = SysObjStatusConstants.ssStatusSaved Then
            blnSaved = True
        Else
            ' A failed load has already cleared the object through LoadFromDB.
            If LoadFromDB(lKey) = True Then
                blnSaved = True
            Else
                MakeToHBL = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If
        End If

        ' Example: a booking whose HBillID is -1 or 0 passes, while one holding 35 is refused, so
        ' each booking yields at most one house bill through this method.
        If lHBillID > 0 Then
            MakeToHBL = False
            strErrorMsg = "已经生成过分单,不允许重复生成!"
            Exit Function
        End If

        '将数据遍历到分单
        svcHBill = New SvcCBPartBill
        ' The new bill shares this object's G_objService, so both save through the same service
        ' object.
        svcHBill.SetService(G_objService)
        ' When the caller gives no master bill, the default -1 is passed through unchanged.
        svcHBill.Obj_HBill.OrderBillID = lOBLID
        svcHBill.Obj_Customer.ContactorNo = strContactorNo
        svcHBill.Obj_Customer.CustomerNo = strCustomerNo
        svcHBill.Obj_Customer.Tel = strTel
        svcHBill.Obj_Customer.Fax = strFax
        svcHBill.Obj_Customer.CustomerCode = strCustomerCode
        ' The house bill is dated today, not with dtMakingDate.
        svcHBill.Obj_HBill.MakingDate = Today
        svcHBill.Obj_HBill.HDepNo = strDepartmentNo
        svcHBill.Obj_HBill.HBLDeliveryType = lHBLType
        svcHBill.Obj_HBill.HBillNote = strPriBillNote
        svcHBill.Obj_HBill.HTransModeType = lTransModeType
        svcHBill.Obj_HBill.HMstPayModeType = lPayModeType
        svcHBill.Obj_HBill.HMstPayModeName = strHMstPayModeName
        svcHBill.Obj_HBill.IssuePlaceNo = strIssuePlaceNo
        svcHBill.Obj_HBill.PayAtPlace = strPayAtPlace
        svcHBill.Obj_HBill.BLSalesNo = strSalesNo
        ' Holds a code only if MakeToMBL ran earlier on this object; otherwise BLCode receives
        ' Nothing.
        svcHBill.Obj_HBill.BLCode = strMasterCode
        svcHBill.Obj_HBill.HBLOriCount = lHBLOriCount
        svcHBill.Obj_Vslvoyage.AirSeaType = lAirSeaType
        svcHBill.Obj_Vslvoyage.ImExType = lImExType
        svcHBill.Obj_Vslvoyage.WholePartType = lWholePartType
        svcHBill.Obj_Vslvoyage.VessleNo = strVessleNo
        svcHBill.Obj_Vslvoyage.VessleName = strVessleName
        svcHBill.Obj_Vslvoyage.Voyage = strVoyage
        svcHBill.Obj_Vslvoyage.ShippingDate = dtShippingDate
        svcHBill.Obj_Quantity.QuantityCount = lQuantityCount
        svcHBill.Obj_Quantity.WeightCount = cWeightCount
        svcHBill.Obj_Quantity.VolumnCount = cVolumnCount
        svcHBill.Obj_Quantity.CargoType = lCargoType
        svcHBill.Obj_Quantity.PackageNo = strPackageNo
        svcHBill.Obj_Quantity.Package = strPackage
        svcHBill.Obj_Quantity.CargoNameC = strCargoNameC
        svcHBill.Obj_Quantity.NewWtCount = cNetWtCount
        svcHBill.Obj_Shipper.Shipper = strShipper
        svcHBill.Obj_Shipper.Consignee = strConsignee
        svcHBill.Obj_Shipper.Notifier = strNotifier
        svcHBill.Obj_Shipper.ConsigneeNo = strConsigneeNo
        svcHBill.Obj_CargoName.CargoName = strCargoName
        svcHBill.Obj_CargoName.Mark = strMark
        svcHBill.Obj_Stock.StockDate = dtStockDate
        svcHBill.Obj_Stock.StkGetTime = strStkGetTime
        svcHBill.Obj_Port.LoadingPortNo = strLoadPortNo
        svcHBill.Obj_Port.LoadingPortName = strLoadPortName
        svcHBill.Obj_Port.MiddlePortNo = strMiddlePortNo
        svcHBill.Obj_Port.MiddlePortName = strMiddlePortName
        ' The middle port doubles as the discharge port of Obj_DisVslvoyage.
        svcHBill.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
        svcHBill.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
        svcHBill.Obj_Port.DeliveryPortNo = strDeliveryPortNo
        svcHBill.Obj_Port.DeliveryPortName = strDeliveryPortName
        svcHBill.Obj_Port.CargoSource = strCargoSource
        svcHBill.Obj_Port.Destination = strDestination
        svcHBill.Obj_Custom.CustomDestType = lCustomDestType
        svcHBill.Obj_Custom.CustomType = lCustomType
        svcHBill.Obj_Custom.CustomAgentNo = strCustomAgentNo
        svcHBill.Obj_Vslvoyage.AgentNo = strAgentNo
        svcHBill.Obj_Vslvoyage.CarrierNo = strCarrierNo
        svcHBill.Obj_Vslvoyage.OrderAgentNo = strOrderAgentNo

        ' Nothing in this booking changes unless the house bill saves; SavePreBillCon then uses
        ' the IDs the saved bill now holds.
        If svcHBill.SaveToDB() Then
            '处理对应的关联
            Dim bConSaved As Boolean = SavePreBillCon(svcHBill.Obj_HBill.OrderBillID, _
                        svcHBill.Obj_HBill.HBillID)
            ' Setting through the property marks the Saved row Modified, so the SaveToDB below
            ' runs an update with status 10 and the new bill IDs.
            PreBillStatus = 10

            OrderBillID = svcHBill.Obj_HBill.OrderBillID
            ' VB's And evaluates both operands, so the update below runs even when a container
            ' line failed.
            HBillID = svcHBill.Obj_HBill.HBillID
            ' MakeToHBL reports what this SaveToDB returns, so a booking left without the new
            ' bill's IDs, or a bill missing a container line, is not reported as done.
            MakeToHBL = SaveToDB() And bConSaved
        End If

    End Function

    ''' <summary>
    ''' Creates a master bill from this booking. Key handling, the load rule and the messages match
    ''' MakeToHBL, but it refuses when OrderBillID is already above 0.
    ''' </summary>
    Public Function MakeToMBL(Optional ByVal lKey As Integer = -1, _
                                Optional ByVal lScheduleIndex As Integer = -1) As Boolean
        Dim svcOBL As SvcCBWholeBill
        Dim blnSaved As Boolean

        MakeToMBL = False

        ' As in MakeToHBL, a key of 0 also falls back to lPreBillID.
        If lKey <= 0 Then
            lKey = lPreBillID
        End If

        If lKey <= 0 Then
            MakeToMBL = False
            strErrorMsg = "数据错误!"
            Exit Function
        End If

        blnSaved = False
        If lKey = lPreBillID And lObjStatus = SysObjStatusConstants.ssStatusSaved Then
            blnSaved = True
        Else
            If LoadFromDB(lKey) = True Then
                blnSaved = True
            Else
                MakeToMBL = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If
        End If

        ' Example: after MakeToHBL, OrderBillID takes the value the saved house bill holds, which
        ' starts as lOBLID. If that is above 0, this call is refused.
        If lOrderBillID > 0 Then
            MakeToMBL = False
            strErrorMsg = "已经生成过主单,不允许重复生成!"
            Exit Function
        End If

        '将数据遍历到主单
        svcOBL = New SvcCBWholeBill
        ' The master bill saves through the same service object as this booking.
        svcOBL.SetService(G_objService)
        svcOBL.Obj_OrderBill.AirSeaType = lAirSeaType
        svcOBL.Obj_OrderBill.ImExType = lImExType
        svcOBL.Obj_OrderBill.WholePartType = lWholePartType
        svcOBL.Obj_OrderBill.VessleNo = strVessleNo
        svcOBL.Obj_OrderBill.VessleName = strVessleName
        svcOBL.Obj_OrderBill.Voyage = strVoyage
        svcOBL.Obj_OrderBill.ShippingDate = dtShippingDate
        ' OrderBillNote is assigned again further down from strOrderNote, and the bill keeps that
        ' later value.
        svcOBL.Obj_OrderBill.OrderBillNote = strPriBillNote
        svcOBL.Obj_OrderBill.PreETADate = dtPreETADate
        svcOBL.Obj_Port.LoadingPortNo = strLoadPortNo
        svcOBL.Obj_Port.LoadingPortName = strLoadPortName
        svcOBL.Obj_Port.MiddlePortNo = strMiddlePortNo
        svcOBL.Obj_Port.MiddlePortName = strMiddlePortName
        svcOBL.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
        svcOBL.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
        svcOBL.Obj_Port.DeliveryPortNo = strDeliveryPortNo
        svcOBL.Obj_Port.DeliveryPortName = strDeliveryPortName
        svcOBL.Obj_Port.CargoSource = strCargoSource
        svcOBL.Obj_Port.Destination = strDestination
        svcOBL.Obj_Port.PortRegionNo = strPortRegionNo
        svcOBL.Obj_Customer.CustomerNo = strCustomerNo
        svcOBL.Obj_Customer.Contactor = strContactor
        svcOBL.Obj_Customer.Tel = strTel
        svcOBL.Obj_Customer.Fax = strFax
        svcOBL.Obj_Customer.CustomerCode = strCustomerCode
        svcOBL.Obj_Quantity.QuantityCount = lQuantityCount
        svcOBL.Obj_Quantity.WeightCount = cWeightCount
        svcOBL.Obj_Quantity.VolumnCount = cVolumnCount
        svcOBL.Obj_Quantity.CargoType = lCargoType
        svcOBL.Obj_Quantity.PackageNo = strPackageNo
        svcOBL.Obj_Quantity.Package = strPackage
        svcOBL.Obj_Quantity.CargoNameC = strCargoNameC
        svcOBL.Obj_Quantity.NewWtCount = cNetWtCount
        svcOBL.Obj_Shipper.Shipper = strShipper
        svcOBL.Obj_Shipper.Consignee = strConsignee
        svcOBL.Obj_Shipper.Notifier = strNotifier
        svcOBL.Obj_Shipper.Notifier2 = strNotifier2
        svcOBL.Obj_CargoName.CargoName = strCargoName
        svcOBL.Obj_CargoName.Mark = strMark
        svcOBL.Obj_Stock.StockDate = dtStockDate
        svcOBL.Obj_Stock.StkGetTime = strStkGetTime
        ' The delivery type, and below it the pay mode and sales number, are set on both the order
        ' part and the house part of the master bill object.
        svcOBL.Obj_OrderBill.MBLDeliveryType = lHBLType
        svcOBL.Obj_HBill.HBLDeliveryType = lHBLType
        svcOBL.Obj_Shipper.ConsigneeNo = strConsigneeNo
        svcOBL.Obj_Custom.CustomDestType = lCustomDestType
        svcOBL.Obj_OrderBill.OrderBillNote = strOrderNote
        svcOBL.Obj_Custom.CustomType = lCustomType
        svcOBL.Obj_Custom.CustomAgentNo = strCustomAgentNo
        svcOBL.Obj_OrderBill.TransModeType = lTransModeType
        svcOBL.Obj_OrderBill.MstPayModeType = lPayModeType
        svcOBL.Obj_HBill.HMstPayModeType = lPayModeType
        svcOBL.Obj_OrderBill.AgentNo = strAgentNo
        svcOBL.Obj_OrderBill.SalesNo = strSalesNo
        svcOBL.Obj_HBill.BLSalesNo = strSalesNo
        svcOBL.Obj_OrderBill.OPNo = strOPNo
        svcOBL.Obj_OrderBill.CarrierNo = strCarrierNo
        svcOBL.Obj_OrderBill.OrderAgentNo = strOrderAgentNo
        svcOBL.Obj_OrderBill.OperateType = lOperateType
        svcOBL.Obj_OrderBill.DepartmentNo = strDepartmentNo

        ' As in MakeToHBL, the booking is updated only after the master bill saves, and its
        ' container lines are copied with that bill's IDs.
        If svcOBL.SaveToDB() Then
            '处理对应的关联
            Dim bConSaved As Boolean = SavePreBillCon(svcOBL.Obj_OrderBill.OrderBillID, _
                        svcOBL.Obj_OrderBill.HBillID)
            ' The setter turns the Saved row Modified, so the SaveToDB below writes status 10 and
            ' the IDs.
            PreBillStatus = 10

            OrderBillID = svcOBL.Obj_OrderBill.OrderBillID
            ' The master bill object's HBillID is written here too, so a later MakeToHBL on this
            ' booking is refused whenever that ID is above 0.
            HBillID = svcOBL.Obj_OrderBill.HBillID
            ' As in MakeToHBL, the result of this update and of the container lines is the return value.
            MakeToMBL = SaveToDB() And bConSaved

            ' These codes are read from the saved master bill after this booking's own save. No
            ' column holds them, so they exist only in this object's memory.
            strOrderBillCode = svcOBL.Obj_OrderBill.OrderBillCode
            strMasterCode = svcOBL.Obj_HBill.MasterCode
        End If

    End Function

    ''' <summary>
    ''' Copies the container type and count of each of this booking's container lines onto the given
    ''' master and house bill. A failed line does not stop the rest, but makes the result False.
    ''' </summary>
    Private Function SavePreBillCon(ByVal lOBLID As Integer, _
                                    ByVal lHBLID As Integer) As Boolean
        Dim svcBuffer As SvcOrderContainer
        Dim rdData As Recordset

        ' True is the default, so a booking without a key, or one with no container lines, reports
        ' success.
        SavePreBillCon = True
        svcBuffer = New SvcOrderContainer
        svcBuffer.SetService(G_objService)

        ' Without a key there are no lines to select, and the service object built above is left
        ' unused.
        If lPreBillID <= 0 Then
            Exit Function
        End If

        ' No On Error is active here, so an error from the query or from a line save propagates
        ' out of the calling Make method.
        rdData = G_objService.DB_ExecSelectSQL("Select * from SvcPreBillCon Where PreBillID=" & lPreBillID, False)
        Do While rdData.EOF = False
            ' One SvcOrderContainer is reused for every line, and ClearData(False) before each one
            ' keeps a previous line's values out of the next save.
            svcBuffer.ClearData(False)
            svcBuffer.ContainerTypeNo = G_objService.SB_MyTrim(rdData.Fields("ContainerTypeNo").Value)
            svcBuffer.ContainerCount = G_objService.SB_MyVal(rdData.Fields("ContainerCount").Value)
            ' Each copied line points at the bill IDs passed in, not at this booking.
            svcBuffer.OrderBillID = lOBLID
            svcBuffer.HBillID = lHBLID
            ' A failed line is noted, but does not stop the copy of the rest.
            If svcBuffer.SaveToDB() = False Then SavePreBillCon = False
            rdData.MoveNext()
        Loop
        ' With no lines, the loop never runs and the recordset is simply closed.
        rdData.Close()

    End Function

    ''' <summary>
    ''' Called only on the insert path of SaveToDB, so a code is generated at most once per row and
    ''' an update never replaces it. FL_GenerateFlowNo is asked for an ftOrderPreBill number with an
    ''' empty second argument.
    ''' </summary>
    Private Sub SetFlowNo()
        If strPreBillCode = "" Then
            strPreBillCode = G_objService.FL_GenerateFlowNo(OrderFlow.FlowType.ftOrderPreBill, "")
        End If
    End Sub
#End Region

End Class
