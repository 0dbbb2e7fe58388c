' Holds one SvcHBill row in private fields and keeps it in step with the database through a small
' status machine. Setters that receive a new value call ChangeObjStatus, which turns an Original
' object into Modified. LoadFromDB fills the fields through LoadDataFromDB and marks the object
' Original, ClearData resets it to New, and SaveToDB picks INSERT or UPDATE from that status. An
' insert first copies linked IDs from the parent SvcOrderBill row, then runs the CreateShareObject
' calls and creates an operation record, while DeleteHBill refuses bills with fee rows and removes
' or detaches related rows in one batch. OverHBL, AddStkDetailToHBL and UpdateHBillSubQty change
' other rows by ID lists without reloading these fields, and SetService must succeed before any
' database work, since every query goes through G_objService.
Option Strict Off
Option Explicit On
Imports ADODB
''' <summary>
''' Every database call in this class goes through G_objService, so an instance can load, save or
''' delete only after SetService has stored a connected service; the constructor itself runs no
''' query.
''' </summary>
Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

    '----------------------------------------------------------------------------
    'All Declare inform shareed within the main

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text exposed through ErrorMessage. Load, save and delete failures append to it, so
    ''' text from an earlier failure stays in front until DeleteHBill, OverHBL or AddStkDetailToHBL
    ''' assigns a fresh message; ClearData does not reset it.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Key of the mapped row, -1 when there is none yet. DB_GetInsertID sets it on insert and
    ''' LoadFromDB sets it after a successful read, and GetUpdateSQL uses it in its Where clause.
    ''' </summary>
    Private lHBillID As Integer
    ''' <summary>
    ''' Parent SvcOrderBill row. When it is above zero, an insert copies the linked IDs from that
    ''' row and runs procedure 36, and every LG_WriteToLog call in this class passes it along.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Linked row IDs, -1 when unset. PreShareAll overwrites them from the parent order bill before
    ''' an insert, AftPartHBill may replace each with the ID CreateShareObject returns, and
    ''' DeleteHBill deletes those not marked shared.
    ''' </summary>
    Private lOrderCargoNameID As Integer
    Private lOrderCustomID As Integer
    Private lOrderProfitID As Integer
    Private lOrderCustomerID As Integer
    Private lOrderQuantityID As Integer
    ''' <summary>
    ''' Sub-quantity row, kept in SvcOrderQuantity like lOrderQuantityID; UpdateHBillSubQty rewrites
    ''' the totals of the row whose ID is stored on the SvcHBill row.
    ''' </summary>
    Private lOrderSubQtyID As Integer
    Private lOrderAirID As Integer
    Private lOrderShipperID As Integer

    Private lOrderPortID As Integer
    Private lTruckBillID As Integer
    Private lOrderDangerID As Integer
    ''' <summary>
    ''' Written into each StkCargoDetail row that AddStkDetail attaches to this bill.
    ''' </summary>
    Private lOrderStockID As Integer
    Private lOrderDisVslvoyageID As Integer
    Private lOrderVslvoyageID As Integer
    ''' <summary>
    ''' Operation record; InsertOrderOperate creates one only while this is zero or below.
    ''' </summary>
    Private lOrderHBLOpID As Integer
    Private lHBLType As Integer
    ''' <summary>
    ''' Filled by SetFlowNo during an insert only when still empty and the parent order bill row is
    ''' found; a value set beforehand is kept.
    ''' </summary>
    Private strMasterCode As String
    Private strMBLCode As String
    Private strBLCode As String
    Private strReferenceCode As String
    ''' <summary>
    ''' Generated by FL_GenerateFlowNo during an insert when empty.
    ''' </summary>
    Private strHBarCode As String
    Private lHBillPayType As Integer
    Private lHTransModeType As Integer
    Private lHMstPayModeType As Integer
    Private lHSubPayModeType As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' OverHBL operation 3 changes the stored column; this field is not updated by it.
    ''' </summary>
    Private lStatusHBillType As Integer
    Private strHBLNote As String
    Private strHBillNote As String
    ''' <summary>
    ''' Defaults to LG_GetParaStr(106) on insert when empty; ClearData(True) keeps it.
    ''' </summary>
    Private strClassNo As String
    ''' <summary>
    ''' Close, over, commit and grant each have a flag, date and person trio. OverHBL sets them in
    ''' the database with a Where on flag 0, and these fields keep their old values until the next
    ''' load.
    ''' </summary>
    Private lHBLCloseFlag As Integer
    Private dtHBLCloseDate As Date
    Private strHBLClosePersonNo As String
    Private lHBLOverFlag As Integer
    Private dtHBLOverDate As Date
    Private strHBLOverPersonNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    Private strCommitPersonNo As String
    Private lGrantFlag As Integer
    Private dtGrantDate As Date
    Private strGrantPersonNo As String
    Private lHBLInnerType As Integer
    Private strBLManageNote As String
    ''' <summary>
    ''' Defaults to system value 6150 on insert when empty.
    ''' </summary>
    Private strBLSalesNo As String
    Private strHBLDestination As String
    Private strHBLDestNo As String
    Private lHBLOriCount As Integer
    Private lHBLCopyCount As Integer
    Private strHMstPayModeName As String
    Private strHBLDistributeNo As String
    Private lHBLDeliveryType As Integer
    Private dtIssueDate As Date
    Private strIssuePlaceNo As String
    Private strIssuePlaceName As String
    Private strPayAtPlace As String
    Private strOnBrdVslvoy As String
    Private strOnBrdLoading As String
    Private dtOnBrdDate As Date
    Private lLEACount As Integer
    Private lSEACount As Integer
    Private lCertifyFlag As Integer
    Private lHOPType As Integer
    Private lHOPResult As Integer
    ''' <summary>
    ''' Defaults to LG_GetParaStr(100) in PreShareAll when empty; ClearData(True) keeps it, unlike
    ''' strHCommitDepNo.
    ''' </summary>
    Private strHDepNo As String
    Private strHCommitDepNo As String
    Private strHBLConChar As String
    Private dtTrcIssueDODate As Date
    Private dtTrcChangeDODate As Date
    Private dtTrcReleaseDate As Date
    Private strTrcHBadNote As String
    Private lWebHBLFlag As Integer
    Private dtWebHBLDate As Date
    Private strWebHBLPersonNo As String
    Private dtTrcCustomDate As Date
    ''' <summary>
    ''' Three further IDs, -1 after ClearData, loaded and saved like the other columns with no other
    ''' logic here.
    ''' </summary>
    Private lHOut1ID As Integer
    Private lHOut2ID As Integer
    Private lHOut3ID As Integer


    '*********************************************************************
    'All functions define within the Class

    '*********************************************************************

    Public Sub New()
        ' Every instance starts New with -1 IDs, empty strings and placeholder dates, so a later
        ' SaveToDB inserts unless LoadFromDB runs first.
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a connection; on False any previously
    ''' stored service stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '*********************************************************************
    'Program interface
    '*********************************************************************
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus, so a caller can force New to
            ' make SaveToDB insert, or Original to make it skip the full update.
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal lNewValue As Integer)
            ' Unlike the other setters this one does not mark the object Modified. Changing it
            ' retargets GetUpdateSQL's Where clause and the default key of LoadFromDB, CopyFromDB
            ' and Delete.
            lHBillID = lNewValue
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal lNewValue As Integer)

            ' Each tracked setter follows this shape: the field changes and ChangeObjStatus runs
            ' only when the new value differs, so writing back the loaded value leaves an Original
            ' object Original and SaveToDB then skips the UPDATE unless AutoFix returns True.
            If lOrderBillID <> lNewValue Then
                lOrderBillID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCargoNameID() As Integer
        Get
            OrderCargoNameID = lOrderCargoNameID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderCargoNameID <> lNewValue Then
                lOrderCargoNameID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCustomID() As Integer
        Get
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderCustomID <> lNewValue Then
                lOrderCustomID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderProfitID <> lNewValue Then
                lOrderProfitID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCustomerID() As Integer
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderCustomerID <> lNewValue Then
                lOrderCustomerID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderQuantityID() As Integer
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderQuantityID <> lNewValue Then
                lOrderQuantityID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderSubQtyID() As Integer
        Get
            OrderSubQtyID = lOrderSubQtyID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderSubQtyID <> lNewValue Then
                lOrderSubQtyID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAirID() As Integer
        Get
            OrderAirID = lOrderAirID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderAirID <> lNewValue Then
                lOrderAirID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderShipperID() As Integer
        Get
            OrderShipperID = lOrderShipperID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderShipperID <> lNewValue Then
                lOrderShipperID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderPortID <> lNewValue Then
                lOrderPortID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal lNewValue As Integer)

            If lTruckBillID <> lNewValue Then
                lTruckBillID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderDangerID() As Integer
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderDangerID <> lNewValue Then
                lOrderDangerID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderStockID <> lNewValue Then
                lOrderStockID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderDisVslvoyageID() As Integer
        Get
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderDisVslvoyageID <> lNewValue Then
                lOrderDisVslvoyageID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLType() As Integer
        Get
            HBLType = lHBLType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLType <> lNewValue Then
                lHBLType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MasterCode() As String
        Get
            MasterCode = strMasterCode
        End Get
        Set(ByVal strNewValue As String)

            ' VB string comparison treats Nothing as equal to an empty string, so setting Nothing
            ' on an empty field changes nothing and does not mark the object Modified.
            If strMasterCode <> strNewValue Then
                strMasterCode = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal strNewValue As String)

            If strMBLCode <> strNewValue Then
                strMBLCode = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLCode() As String
        Get
            BLCode = strBLCode
        End Get
        Set(ByVal strNewValue As String)

            If strBLCode <> strNewValue Then
                strBLCode = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReferenceCode() As String
        Get
            ReferenceCode = strReferenceCode
        End Get
        Set(ByVal strNewValue As String)

            If strReferenceCode <> strNewValue Then
                strReferenceCode = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillPayType() As Integer
        Get
            HBillPayType = lHBillPayType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBillPayType <> lNewValue Then
                lHBillPayType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTransModeType() As Integer
        Get
            HTransModeType = lHTransModeType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHTransModeType <> lNewValue Then
                lHTransModeType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HMstPayModeType() As Integer
        Get
            HMstPayModeType = lHMstPayModeType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHMstPayModeType <> lNewValue Then
                lHMstPayModeType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HSubPayModeType() As Integer
        Get
            HSubPayModeType = lHSubPayModeType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHSubPayModeType <> lNewValue Then
                lHSubPayModeType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal dtNewValue As Date)

            ' Dates compare by value including time, so a different time on the same day counts as
            ' a change.
            If dtMakingDate <> dtNewValue Then
                dtMakingDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strMakingPersonNo <> strNewValue Then
                strMakingPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal dtNewValue As Date)

            ' Changing this marks the object Modified, but GetUpdateSQL writes the server time in
            ' its place.
            If dtLatestDate <> dtNewValue Then
                dtLatestDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strLatestPersonNo <> strNewValue Then
                strLatestPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusHBillType() As Integer
        Get
            StatusHBillType = lStatusHBillType
        End Get
        Set(ByVal lNewValue As Integer)

            If lStatusHBillType <> lNewValue Then
                lStatusHBillType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLNote() As String
        Get
            HBLNote = strHBLNote
        End Get
        Set(ByVal strNewValue As String)

            If strHBLNote <> strNewValue Then
                strHBLNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillNote() As String
        Get
            HBillNote = strHBillNote
        End Get
        Set(ByVal strNewValue As String)

            If strHBillNote <> strNewValue Then
                strHBillNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal strNewValue As String)

            If strClassNo <> strNewValue Then
                strClassNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetUpdateSQL writes the in-memory flags back, so saving this object after OverHBL without
    ''' reloading puts the stored close, over, commit and grant values back to what these fields
    ''' hold.
    ''' </summary>
    Public Property HBLCloseFlag() As Integer
        Get
            HBLCloseFlag = lHBLCloseFlag
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLCloseFlag <> lNewValue Then
                lHBLCloseFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLCloseDate() As Date
        Get
            HBLCloseDate = dtHBLCloseDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtHBLCloseDate <> dtNewValue Then
                dtHBLCloseDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLClosePersonNo() As String
        Get
            HBLClosePersonNo = strHBLClosePersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strHBLClosePersonNo <> strNewValue Then
                strHBLClosePersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLOverFlag() As Integer
        Get
            HBLOverFlag = lHBLOverFlag
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLOverFlag <> lNewValue Then
                lHBLOverFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLOverDate() As Date
        Get
            HBLOverDate = dtHBLOverDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtHBLOverDate <> dtNewValue Then
                dtHBLOverDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLOverPersonNo() As String
        Get
            HBLOverPersonNo = strHBLOverPersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strHBLOverPersonNo <> strNewValue Then
                strHBLOverPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitFlag() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal lNewValue As Integer)

            If lCommitFlag <> lNewValue Then
                lCommitFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitDate() As Date
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtCommitDate <> dtNewValue Then
                dtCommitDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strCommitPersonNo <> strNewValue Then
                strCommitPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantFlag() As Integer
        Get
            GrantFlag = lGrantFlag
        End Get
        Set(ByVal lNewValue As Integer)

            If lGrantFlag <> lNewValue Then
                lGrantFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantDate() As Date
        Get
            GrantDate = dtGrantDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtGrantDate <> dtNewValue Then
                dtGrantDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrantPersonNo() As String
        Get
            GrantPersonNo = strGrantPersonNo
        End Get
        Set(ByVal strNewValue As String)

            If strGrantPersonNo <> strNewValue Then
                strGrantPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderVslvoyageID <> lNewValue Then
                lOrderVslvoyageID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLInnerType() As Integer
        Get
            HBLInnerType = lHBLInnerType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLInnerType <> lNewValue Then
                lHBLInnerType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLManageNote() As String
        Get
            BLManageNote = strBLManageNote
        End Get
        Set(ByVal strNewValue As String)

            If strBLManageNote <> strNewValue Then
                strBLManageNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLSalesNo() As String
        Get
            BLSalesNo = strBLSalesNo
        End Get
        Set(ByVal strNewValue As String)

            If strBLSalesNo <> strNewValue Then
                strBLSalesNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLDestination() As String
        Get
            HBLDestination = strHBLDestination
        End Get
        Set(ByVal strNewValue As String)

            If strHBLDestination <> strNewValue Then
                strHBLDestination = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a positive ID before an insert makes InsertOrderOperate keep that record instead of
    ''' creating one.
    ''' </summary>
    Public Property OrderHBLOpID() As Integer
        Get
            OrderHBLOpID = lOrderHBLOpID
        End Get
        Set(ByVal lNewValue As Integer)

            If lOrderHBLOpID <> lNewValue Then
                lOrderHBLOpID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLDestNo() As String
        Get
            HBLDestNo = strHBLDestNo
        End Get
        Set(ByVal strNewValue As String)

            If strHBLDestNo <> strNewValue Then
                strHBLDestNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLOriCount() As Integer
        Get
            HBLOriCount = lHBLOriCount
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLOriCount <> lNewValue Then
                lHBLOriCount = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLCopyCount() As Integer
        Get
            HBLCopyCount = lHBLCopyCount
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLCopyCount <> lNewValue Then
                lHBLCopyCount = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HMstPayModeName() As String
        Get
            HMstPayModeName = strHMstPayModeName
        End Get
        Set(ByVal strNewValue As String)

            If strHMstPayModeName <> strNewValue Then
                strHMstPayModeName = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLDistributeNo() As String
        Get
            HBLDistributeNo = strHBLDistributeNo
        End Get
        Set(ByVal strNewValue As String)

            If strHBLDistributeNo <> strNewValue Then
                strHBLDistributeNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLDeliveryType() As Integer
        Get
            HBLDeliveryType = lHBLDeliveryType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHBLDeliveryType <> lNewValue Then
                lHBLDeliveryType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssueDate() As Date
        Get
            IssueDate = dtIssueDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtIssueDate <> dtNewValue Then
                dtIssueDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssuePlaceNo() As String
        Get
            IssuePlaceNo = strIssuePlaceNo
        End Get
        Set(ByVal strNewValue As String)

            If strIssuePlaceNo <> strNewValue Then
                strIssuePlaceNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssuePlaceName() As String
        Get
            IssuePlaceName = strIssuePlaceName
        End Get
        Set(ByVal strNewValue As String)

            If strIssuePlaceName <> strNewValue Then
                strIssuePlaceName = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayAtPlace() As String
        Get
            PayAtPlace = strPayAtPlace
        End Get
        Set(ByVal strNewValue As String)

            If strPayAtPlace <> strNewValue Then
                strPayAtPlace = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OnBrdVslvoy() As String
        Get
            OnBrdVslvoy = strOnBrdVslvoy
        End Get
        Set(ByVal strNewValue As String)

            If strOnBrdVslvoy <> strNewValue Then
                strOnBrdVslvoy = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OnBrdLoading() As String
        Get
            OnBrdLoading = strOnBrdLoading
        End Get
        Set(ByVal strNewValue As String)

            If strOnBrdLoading <> strNewValue Then
                strOnBrdLoading = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OnBrdDate() As Date
        Get
            OnBrdDate = dtOnBrdDate
        End Get
        Set(ByVal dtNewValue As Date)

            If dtOnBrdDate <> dtNewValue Then
                dtOnBrdDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LEACount() As Integer
        Get
            LEACount = lLEACount
        End Get
        Set(ByVal lNewValue As Integer)

            If lLEACount <> lNewValue Then
                lLEACount = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SEACount() As Integer
        Get
            SEACount = lSEACount
        End Get
        Set(ByVal lNewValue As Integer)

            If lSEACount <> lNewValue Then
                lSEACount = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CertifyFlag() As Decimal
        Get
            CertifyFlag = lCertifyFlag
        End Get
        Set(ByVal lNewValue As Decimal)

            If lCertifyFlag <> lNewValue Then
                lCertifyFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBarCode() As String
        Get
            HBarCode = strHBarCode
        End Get
        Set(ByVal strNewValue As String)

            If strHBarCode <> strNewValue Then
                strHBarCode = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOPType() As Integer
        Get
            HOPType = lHOPType
        End Get
        Set(ByVal lNewValue As Integer)

            If lHOPType <> lNewValue Then
                lHOPType = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOPResult() As Integer
        Get
            HOPResult = lHOPResult
        End Get
        Set(ByVal lNewValue As Integer)

            If lHOPResult <> lNewValue Then
                lHOPResult = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HDepNo() As String
        Get
            HDepNo = strHDepNo
        End Get
        Set(ByVal strNewValue As String)

            If strHDepNo <> strNewValue Then
                strHDepNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HCommitDepNo() As String
        Get
            HCommitDepNo = strHCommitDepNo
        End Get
        Set(ByVal strNewValue As String)

            If strHCommitDepNo <> strNewValue Then
                strHCommitDepNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBLConChar() As String
        Get
            Return strHBLConChar
        End Get
        Set(ByVal strNewValue As String)
            If strHBLConChar <> strNewValue Then
                strHBLConChar = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcIssueDODate() As Date
        Get
            Return dtTrcIssueDODate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtTrcIssueDODate <> dtNewValue Then
                dtTrcIssueDODate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcChangeDODate() As Date
        Get
            Return dtTrcChangeDODate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtTrcChangeDODate <> dtNewValue Then
                dtTrcChangeDODate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcReleaseDate() As Date
        Get
            Return dtTrcReleaseDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtTrcReleaseDate <> dtNewValue Then
                dtTrcReleaseDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcHBadNote() As String
        Get
            Return strTrcHBadNote
        End Get
        Set(ByVal strNewValue As String)
            If strTrcHBadNote <> strNewValue Then
                strTrcHBadNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebHBLFlag() As Integer
        Get
            Return lWebHBLFlag
        End Get
        Set(ByVal lNewValue As Integer)
            If lWebHBLFlag <> lNewValue Then
                lWebHBLFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebHBLDate() As Date
        Get
            Return dtWebHBLDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtWebHBLDate <> dtNewValue Then
                dtWebHBLDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebHBLPersonNo() As String
        Get
            Return strWebHBLPersonNo
        End Get
        Set(ByVal strNewValue As String)
            If strWebHBLPersonNo <> strNewValue Then
                strWebHBLPersonNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcCustomDate() As Date
        Get
            Return dtTrcCustomDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtTrcCustomDate <> dtNewValue Then
                dtTrcCustomDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOut1ID() As Integer
        Get
            Return lHOut1ID
        End Get
        Set(ByVal lNewValue As Integer)
            If lHOut1ID <> lNewValue Then
                lHOut1ID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOut2ID() As Integer
        Get
            Return lHOut2ID
        End Get
        Set(ByVal lNewValue As Integer)
            If lHOut2ID <> lNewValue Then
                lHOut2ID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOut3ID() As Integer
        Get
            Return lHOut3ID
        End Get
        Set(ByVal lNewValue As Integer)
            If lHOut3ID <> lNewValue Then
                lHOut3ID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '----------------------------------------------------------------------------
    'Program method
    '----------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Load object data from database
        ' Output to class variables
        On Error GoTo LABEL_LOADERROR

        ' A negative key means the current ID. For a fresh object that is also -1, so the second
        ' test returns False without a query and without touching strErrorMsg or the fields.
        ' Example: New object, LoadFromDB() gives -1, then -1, then False.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then Return False
        LoadFromDB = False

        ' Checked before the query so a missing connection lands in the handler with its own
        ' message instead of an ADO error.
        If G_objService.DB_IsConnect() Then

            If LoadDataFromDB(lKey) Then
                ' The ID is stored only after the row was read; on failure the handler sets it to
                ' -1 through ClearData.
                lHBillID = lKey
                LoadFromDB = True
            Else
                ' LoadDataFromDB returns False both for a missing row and for a caught error; both
                ' go to the handler, which clears the object.
                GoTo LABEL_LOADERROR
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LABEL_LOADERROR
        End If
        ' Set last because LoadDataFromDB writes the fields directly, not through the setters;
        ' marking Original here lets later setter calls flag the object Modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1
        Exit Function

LABEL_LOADERROR:

        ' A failed load wipes every data field and leaves the object New with ID -1, so unsaved
        ' edits held before the call are lost. When the jump came from a branch rather than a
        ' runtime error, ErrorToString() has no error to describe and adds nothing.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Produces an unsaved copy of a row: afterwards the object holds that row's data with ID -1
    ''' and status New, so the next SaveToDB inserts a new row, with PreShareAll and AftPartHBill
    ''' handling the linked IDs as for any new bill.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Load object data from database

        If lKey < 0 Then lKey = lHBillID
        ' Same key fallback as LoadFromDB; with no key and no current ID there is nothing to copy.
        If lKey < 0 Then
            Return False
        ElseIf lKey = lHBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1 Then
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0
            Return True
        Else
            ' On a failed load LoadFromDB has already cleared the object and extended strErrorMsg.
            If LoadFromDB(lKey) Then
                lHBillID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the object back by lObjStatus: New inserts and fills defaults and linked rows,
    ''' Modified runs the full UPDATE, Original updates only when AutoFix returns True, and any
    ''' other status fails. Failed statements and runtime errors end in the handler, which returns
    ''' False with strErrorMsg extended.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lOrderBillIDsBitCount As Integer = -1) As Boolean
        ' Save object data to database

        On Error GoTo LABEL_SAVEERROR

        Dim bIsPartAtOrderBill As Boolean
        ' Share bits chosen by PreShareAll from system values and passed to every
        ' CreateShareObject call in AftPartHBill.
        Dim lShareBitValue As CalvoBex.SysConst.SvcHBillShareBitConstants
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0

                    ' Runs before the INSERT is built because it copies the linked IDs from the
                    ' order bill and may fill strMasterCode and strHDepNo, all of which
                    ' GetInsertSQL writes.
                    lShareBitValue = PreShareAll()
                    ' Defaults are filled only for empty values. A field set to Nothing through
                    ' its setter has no Length, so the call throws and ends in the error handler
                    ' before any INSERT.
                    If strBLSalesNo.Length = 0 Then
                        strBLSalesNo = G_objService.DB_GetSystemValue(6150)
                    End If
                    If strHBarCode.Length = 0 Then
                        strHBarCode = G_objService.FL_GenerateFlowNo(500, "")
                    End If
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)

                    strSQL = GetInsertSQL()
                    ' The new key comes back from DB_GetInsertID; zero or below counts as a failed
                    ' insert and stays in lHBillID.
                    lHBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lHBillID > 0 Then
                        ' bIsPartAtOrderBill is never assigned, so it is False and AftPartHBill
                        ' runs after every successful insert. These follow-up steps need the new
                        ' lHBillID, which is why they come after the INSERT.
                        If bIsPartAtOrderBill = False Then AftPartHBill(lShareBitValue)
                        Call InsertOrderOperate(lHBillID)
                        ' Procedure 36 runs in mode 0 here and in mode 1 in DeleteHBill, in both
                        ' places only for bills tied to an order bill.
                        If lOrderBillID > 0 Then ExecProcedure(G_objService, 36, 0, lHBillID, 0, "", "")
                        ' If a follow-up step throws, the handler returns False with the status
                        ' still New, and the next SaveToDB inserts another row.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LABEL_SAVEERROR
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified_2
                    ' AutoFix's result is ignored on this path; the full UPDATE from GetUpdateSQL
                    ' runs regardless.
                    AutoFix(0)
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LABEL_SAVEERROR
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1
                    ' An unchanged object is written only when AutoFix returns True; otherwise
                    ' nothing is sent and the method still reports success.
                    If AutoFix(0) Then
                        strSQL = GetUpdateSQL()
                        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            SaveToDB = True
                        Else
                            strErrorMsg = "更新数据错误!"
                            GoTo LABEL_SAVEERROR
                        End If
                    End If
                    SaveToDB = True

                Case Else
                    ' Reached for the Null status, which ChangeObjStatus also leaves untouched.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LABEL_SAVEERROR
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LABEL_SAVEERROR
        End If
        Exit Function

LABEL_SAVEERROR:

        ' The status is left as it was, so calling SaveToDB again repeats the same INSERT or
        ' UPDATE.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current ID when no key is given, through DeleteHBill,
    ''' logs the deleted row on success, and then clears this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Delete object data from database

        On Error GoTo LABEL_DELETEERROR

        If lKey < 0 Then lKey = lHBillID

        ' With no key and a fresh object there is nothing to delete; this message is assigned, not
        ' appended.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            Delete = DeleteHBill(lKey)
            If Delete Then
                ' GetLogString reads the fields, which DeleteHBill refilled from the deleted row
                ' through LoadFromDB, so the log describes that row even when lKey differs from
                ' the ID held before the call.
                G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LABEL_DELETEERROR
        End If

        ' Runs whether DeleteHBill succeeded or refused, so after any call made with a live
        ' connection the object is New with ID -1; the return value still reports the outcome.
        ClearData()
        Exit Function

LABEL_DELETEERROR:

        ' Unlike the load handler, this one does not clear the object.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Reads the row for lKey and copies each column into its field; it sets neither lHBillID nor
    ''' the status, which LoadFromDB does once this returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LABEL_LOADDATAERROR


        Dim recData As Recordset = Nothing
        Dim strSQL As String
        ' lKey is an Integer, so the concatenated Where clause can only hold a number.
        strSQL = "Select * From SvcHBill Where HBillID = " & lKey
        recData = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row: returns False with fields untouched and no message added; LoadFromDB then clears
        ' the object.
        If recData.EOF Then
            LoadDataFromDB = False
            recData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            ' SB_MyVal, SB_MyTrim and DB_MyDate convert the raw field values; the fields are
            ' assigned directly so no setter marks the object Modified while loading.
            lOrderBillID = G_objService.SB_MyVal(recData.Fields("OrderBillID").Value)
            lOrderCargoNameID = G_objService.SB_MyVal(recData.Fields("OrderCargoNameID").Value)
            lOrderCustomID = G_objService.SB_MyVal(recData.Fields("OrderCustomID").Value)
            lOrderProfitID = G_objService.SB_MyVal(recData.Fields("OrderProfitID").Value)
            lOrderCustomerID = G_objService.SB_MyVal(recData.Fields("OrderCustomerID").Value)
            lOrderQuantityID = G_objService.SB_MyVal(recData.Fields("OrderQuantityID").Value)
            lOrderSubQtyID = G_objService.SB_MyVal(recData.Fields("OrderSubQtyID").Value)
            lOrderAirID = G_objService.SB_MyVal(recData.Fields("OrderAirID").Value)
            lOrderShipperID = G_objService.SB_MyVal(recData.Fields("OrderShipperID").Value)
            lOrderPortID = G_objService.SB_MyVal(recData.Fields("OrderPortID").Value)
            lTruckBillID = G_objService.SB_MyVal(recData.Fields("TruckBillID").Value)
            lOrderDangerID = G_objService.SB_MyVal(recData.Fields("OrderDangerID").Value)
            lOrderStockID = G_objService.SB_MyVal(recData.Fields("OrderStockID").Value)
            lOrderDisVslvoyageID = G_objService.SB_MyVal(recData.Fields("OrderDisVslvoyageID").Value)
            lHBLType = G_objService.SB_MyVal(recData.Fields("HBLType").Value)
            strMasterCode = G_objService.SB_MyTrim(recData.Fields("MasterCode").Value)
            strMBLCode = G_objService.SB_MyTrim(recData.Fields("MBLCode").Value)
            strBLCode = G_objService.SB_MyTrim(recData.Fields("BLCode").Value)
            strReferenceCode = G_objService.SB_MyTrim(recData.Fields("ReferenceCode").Value)
            strHBarCode = G_objService.SB_MyTrim(recData.Fields("HBarCode").Value)
            lHBillPayType = G_objService.SB_MyVal(recData.Fields("HBillPayType").Value)
            lHTransModeType = G_objService.SB_MyVal(recData.Fields("HTransModeType").Value)
            lHMstPayModeType = G_objService.SB_MyVal(recData.Fields("HMstPayModeType").Value)
            lHSubPayModeType = G_objService.SB_MyVal(recData.Fields("HSubPayModeType").Value)

            dtMakingDate = G_objService.DB_MyDate(recData.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(recData.Fields("MakingPersonNo").Value)
            dtLatestDate = G_objService.DB_MyDate(recData.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(recData.Fields("LatestPersonNo").Value)

            lStatusHBillType = G_objService.SB_MyVal(recData.Fields("StatusHBillType").Value)
            strHBLNote = G_objService.SB_MyTrim(recData.Fields("HBLNote").Value)
            strHBillNote = G_objService.SB_MyTrim(recData.Fields("HBillNote").Value)
            strClassNo = G_objService.SB_MyTrim(recData.Fields("ClassNo").Value)
            lHBLCloseFlag = G_objService.SB_MyVal(recData.Fields("HBLCloseFlag").Value)
            dtHBLCloseDate = G_objService.DB_MyDate(recData.Fields("HBLCloseDate").Value)
            strHBLClosePersonNo = G_objService.SB_MyTrim(recData.Fields("HBLClosePersonNo").Value)
            lHBLOverFlag = G_objService.SB_MyVal(recData.Fields("HBLOverFlag").Value)
            dtHBLOverDate = G_objService.DB_MyDate(recData.Fields("HBLOverDate").Value)
            strHBLOverPersonNo = G_objService.SB_MyTrim(recData.Fields("HBLOverPersonNo").Value)
            lCommitFlag = G_objService.SB_MyVal(recData.Fields("CommitFlag").Value)
            dtCommitDate = G_objService.DB_MyDate(recData.Fields("CommitDate").Value)
            strCommitPersonNo = G_objService.SB_MyTrim(recData.Fields("CommitPersonNo").Value)
            lGrantFlag = G_objService.SB_MyVal(recData.Fields("GrantFlag").Value)
            dtGrantDate = G_objService.DB_MyDate(recData.Fields("GrantDate").Value)
            strGrantPersonNo = G_objService.SB_MyTrim(recData.Fields("GrantPersonNo").Value)

            lOrderVslvoyageID = G_objService.SB_MyVal(recData.Fields("OrderVslvoyageID").Value)
            lHBLInnerType = G_objService.SB_MyVal(recData.Fields("HBLInnerType").Value)
            strBLManageNote = G_objService.SB_MyTrim(recData.Fields("BLManageNote").Value)
            strBLSalesNo = G_objService.SB_MyTrim(recData.Fields("BLSalesNo").Value)
            strHBLDestination = G_objService.SB_MyTrim(recData.Fields("HBLDestination").Value)
            lOrderHBLOpID = G_objService.SB_MyVal(recData.Fields("OrderHBLOpID").Value)
            strHBLDestNo = G_objService.SB_MyTrim(recData.Fields("HBLDestNo").Value)
            lHBLDeliveryType = G_objService.SB_MyVal(recData.Fields("HBLDeliveryType").Value)
            dtIssueDate = G_objService.DB_MyDate(recData.Fields("IssueDate").Value)
            strIssuePlaceNo = G_objService.SB_MyTrim(recData.Fields("IssuePlaceNo").Value)
            strIssuePlaceName = G_objService.SB_MyTrim(recData.Fields("IssuePlaceName").Value)
            strPayAtPlace = G_objService.SB_MyTrim(recData.Fields("PayAtPlace").Value)
            strOnBrdVslvoy = G_objService.SB_MyTrim(recData.Fields("OnBrdVslvoy").Value)
            strOnBrdLoading = G_objService.SB_MyTrim(recData.Fields("OnBrdLoading").Value)
            dtOnBrdDate = G_objService.DB_MyDate(recData.Fields("OnBrdDate").Value)
            lLEACount = G_objService.SB_MyVal(recData.Fields("LEACount").Value)
            lSEACount = G_objService.SB_MyVal(recData.Fields("SEACount").Value)
            lCertifyFlag = G_objService.SB_MyVal(recData.Fields("CertifyFlag").Value)
            lHBLOriCount = G_objService.SB_MyVal(recData.Fields("HBLOriCount").Value)
            lHBLCopyCount = G_objService.SB_MyVal(recData.Fields("HBLCopyCount").Value)
            strHMstPayModeName = G_objService.SB_MyTrim(recData.Fields("HMstPayModeName").Value)
            strHBLDistributeNo = G_objService.SB_MyTrim(recData.Fields("HBLDistributeNo").Value)
            lHOPType = G_objService.SB_MyVal(recData.Fields("HOPType").Value)
            lHOPResult = G_objService.SB_MyVal(recData.Fields("HOPResult").Value)
            strHDepNo = G_objService.SB_MyTrim(recData.Fields("HDepNo").Value)
            strHCommitDepNo = G_objService.SB_MyTrim(recData.Fields("HCommitDepNo").Value)
            strHBLConChar = G_objService.SB_MyTrim(recData.Fields("HBLConChar").Value)
            dtTrcIssueDODate = G_objService.DB_MyDate(recData.Fields("TrcIssueDODate").Value)
            dtTrcChangeDODate = G_objService.DB_MyDate(recData.Fields("TrcChangeDODate").Value)
            dtTrcReleaseDate = G_objService.DB_MyDate(recData.Fields("TrcReleaseDate").Value)
            strTrcHBadNote = G_objService.SB_MyTrim(recData.Fields("TrcHBadNote").Value)
            lWebHBLFlag = G_objService.SB_MyVal(recData.Fields("WebHBLFlag").Value)
            dtWebHBLDate = G_objService.DB_MyDate(recData.Fields("WebHBLDate").Value)
            strWebHBLPersonNo = G_objService.SB_MyTrim(recData.Fields("WebHBLPersonNo").Value)
            dtTrcCustomDate = G_objService.DB_MyDate(recData.Fields("TrcCustomDate").Value)

            lHOut1ID = G_objService.SB_MyVal(recData.Fields("HOut1ID").Value)
            lHOut2ID = G_objService.SB_MyVal(recData.Fields("HOut2ID").Value)
            lHOut3ID = G_objService.SB_MyVal(recData.Fields("HOut3ID").Value)


            recData.Close()
            Exit Function
        End If

LABEL_LOADDATAERROR:
        ' recData is still Nothing if DB_ExecSelectSQL itself failed, so the close is guarded by
        ' both the Nothing test and the open-state bit.
        If recData IsNot Nothing AndAlso (recData.State And ObjectStateEnum.adStateOpen) <> 0 Then recData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column from the fields: strings pass through
    ''' SB_FormatSQLString and are quoted, dates are formatted as yyyy-MM-dd HH:mm:ss and quoted,
    ''' and numbers are concatenated as they are. The key column is left out of the Set list and
    ''' appears only in the Where clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' Return string of SQL Updating
        Dim strSQL As String

        strSQL = "Update SvcHBill Set "

        ' Unset links go out as -1, the ClearData value, not as NULL.
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "OrderCargoNameID=" & lOrderCargoNameID & ","
        strSQL = strSQL & "OrderCustomID=" & lOrderCustomID & ","
        strSQL = strSQL & "OrderProfitID=" & lOrderProfitID & ","
        strSQL = strSQL & "OrderCustomerID=" & lOrderCustomerID & ","
        strSQL = strSQL & "OrderQuantityID=" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderSubQtyID=" & lOrderSubQtyID & ","
        strSQL = strSQL & "OrderAirID=" & lOrderAirID & ","
        strSQL = strSQL & "OrderShipperID=" & lOrderShipperID & ","
        strSQL = strSQL & "OrderPortID=" & lOrderPortID & ","
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        strSQL = strSQL & "OrderDangerID=" & lOrderDangerID & ","
        strSQL = strSQL & "OrderStockID=" & lOrderStockID & ","
        strSQL = strSQL & "OrderDisVslvoyageID=" & lOrderDisVslvoyageID & ","
        strSQL = strSQL & "HBLType=" & lHBLType & ","
        strSQL = strSQL & "MasterCode='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "ReferenceCode='" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        strSQL = strSQL & "HBarCode='" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        strSQL = strSQL & "HBillPayType=" & lHBillPayType & ","
        strSQL = strSQL & "HTransModeType=" & lHTransModeType & ","
        strSQL = strSQL & "HMstPayModeType=" & lHMstPayModeType & ","
        strSQL = strSQL & "HSubPayModeType=" & lHSubPayModeType & ","
        ' The 24-hour pattern writes a 2:05 PM time as 14:05:00; dates from ClearData or Today
        ' carry 00:00:00.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        ' The server time from SB_GetTimeNow and the user number from parameter 101 replace
        ' dtLatestDate and strLatestPersonNo on every update, so those two fields only reach the
        ' table through an insert.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"

        strSQL = strSQL & "StatusHBillType=" & lStatusHBillType & ","
        strSQL = strSQL & "HBLNote='" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "HBillNote='" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "HBLCloseFlag=" & lHBLCloseFlag & ","
        strSQL = strSQL & "HBLCloseDate='" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HBLClosePersonNo='" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        strSQL = strSQL & "HBLOverFlag=" & lHBLOverFlag & ","
        strSQL = strSQL & "HBLOverDate='" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HBLOverPersonNo='" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "GrantFlag=" & lGrantFlag & ","
        strSQL = strSQL & "GrantDate='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GrantPersonNo='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"

        strSQL = strSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strSQL = strSQL & "HBLInnerType=" & lHBLInnerType & ","
        strSQL = strSQL & "BLManageNote='" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        strSQL = strSQL & "BLSalesNo='" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        strSQL = strSQL & "HBLDestination='" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        strSQL = strSQL & "OrderHBLOpID=" & lOrderHBLOpID & ","
        strSQL = strSQL & "HBLDestNo='" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"

        strSQL = strSQL & "HBLOriCount=" & lHBLOriCount & ","
        strSQL = strSQL & "HBLCopyCount=" & lHBLCopyCount & ","
        strSQL = strSQL & "HMstPayModeName='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & "HBLDistributeNo='" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        strSQL = strSQL & "HBLDeliveryType=" & lHBLDeliveryType & ","
        strSQL = strSQL & "IssueDate='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "IssuePlaceNo='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        strSQL = strSQL & "IssuePlaceName='" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        strSQL = strSQL & "PayAtPlace='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "OnBrdVslvoy='" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        strSQL = strSQL & "OnBrdLoading='" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        strSQL = strSQL & "OnBrdDate='" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LEACount=" & lLEACount & ","
        strSQL = strSQL & "SEACount=" & lSEACount & ","
        strSQL = strSQL & "CertifyFlag=" & lCertifyFlag & ","

        strSQL = strSQL & "HDepNo='" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        strSQL = strSQL & "HCommitDepNo='" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"

        strSQL = strSQL & "HOPType=" & lHOPType & ","
        strSQL = strSQL & "HOPResult=" & lHOPResult & ","
        strSQL = strSQL & "HBLConChar='" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        strSQL = strSQL & "TrcIssueDODate='" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcChangeDODate='" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcReleaseDate='" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcHBadNote='" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        strSQL = strSQL & "WebHBLFlag=" & lWebHBLFlag & ","
        strSQL = strSQL & "WebHBLDate='" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WebHBLPersonNo='" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        strSQL = strSQL & "TrcCustomDate='" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "HOut1ID=" & lHOut1ID & ","
        strSQL = strSQL & "HOut2ID=" & lHOut2ID & ","
        ' The last column has no trailing comma; a column added after it needs a comma here.
        strSQL = strSQL & "HOut3ID=" & lHOut3ID & ""
        ' Example: with lHBillID 42 the statement ends in "Where HBillID=42".
        strSQL = strSQL & " Where HBillID=" & lHBillID

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT for SaveToDB's New path. The column list and the Values list are matched
    ''' by position, so a column added or moved in one must be added or moved at the same place in
    ''' the other. HBillID is not listed; the key is read back by DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        ' Return string of SQL Inserting
        Dim strSQL As String

        strSQL = "Insert Into SvcHBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "OrderCargoNameID,"
        strSQL = strSQL & "OrderCustomID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "OrderCustomerID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderSubQtyID,"
        strSQL = strSQL & "OrderAirID,"
        strSQL = strSQL & "OrderShipperID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderDangerID,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderDisVslvoyageID,"
        strSQL = strSQL & "HBLType,"
        strSQL = strSQL & "MasterCode,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "ReferenceCode,"
        strSQL = strSQL & "HBarCode,"
        strSQL = strSQL & "HBillPayType,"
        strSQL = strSQL & "HTransModeType,"
        strSQL = strSQL & "HMstPayModeType,"
        strSQL = strSQL & "HSubPayModeType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "StatusHBillType,"
        strSQL = strSQL & "HBLNote,"
        strSQL = strSQL & "HBillNote,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "HBLCloseFlag,"
        strSQL = strSQL & "HBLCloseDate,"
        strSQL = strSQL & "HBLClosePersonNo,"
        strSQL = strSQL & "HBLOverFlag,"
        strSQL = strSQL & "HBLOverDate,"
        strSQL = strSQL & "HBLOverPersonNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "GrantFlag,"
        strSQL = strSQL & "GrantDate,"
        strSQL = strSQL & "GrantPersonNo,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "HBLInnerType,"
        strSQL = strSQL & "BLManageNote,"
        strSQL = strSQL & "BLSalesNo,"
        strSQL = strSQL & "HBLDestination,"
        strSQL = strSQL & "OrderHBLOpID,"
        strSQL = strSQL & "HBLDestNo,"
        strSQL = strSQL & "HBLOriCount,"
        strSQL = strSQL & "HBLCopyCount,"
        strSQL = strSQL & "HMstPayModeName,"
        strSQL = strSQL & "HBLDistributeNo,"
        strSQL = strSQL & "HBLDeliveryType,"
        strSQL = strSQL & "IssueDate,"
        strSQL = strSQL & "IssuePlaceNo,"
        strSQL = strSQL & "IssuePlaceName,"
        strSQL = strSQL & "PayAtPlace,"
        strSQL = strSQL & "OnBrdVslvoy,"
        strSQL = strSQL & "OnBrdLoading,"
        strSQL = strSQL & "OnBrdDate,"
        strSQL = strSQL & "LEACount,"
        strSQL = strSQL & "SEACount,"
        strSQL = strSQL & "CertifyFlag,"
        strSQL = strSQL & "HDepNo,"
        strSQL = strSQL & "HCommitDepNo,"
        strSQL = strSQL & "HOPType,"
        strSQL = strSQL & "HOPResult,"
        strSQL = strSQL & "HBLConChar,"
        strSQL = strSQL & "TrcIssueDODate,"
        strSQL = strSQL & "TrcChangeDODate,"
        strSQL = strSQL & "TrcReleaseDate,"
        strSQL = strSQL & "TrcHBadNote,"
        strSQL = strSQL & "WebHBLFlag,"
        strSQL = strSQL & "WebHBLDate,"
        strSQL = strSQL & "WebHBLPersonNo,"
        strSQL = strSQL & "TrcCustomDate,"
        strSQL = strSQL & "HOut1ID,"
        strSQL = strSQL & "HOut2ID,"
        strSQL = strSQL & "HOut3ID"

        ' Values follow in the same order as the names above and use the same quoting and date
        ' format as GetUpdateSQL.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lOrderCargoNameID & ","
        strSQL = strSQL & lOrderCustomID & ","
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lOrderCustomerID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderSubQtyID & ","
        strSQL = strSQL & lOrderAirID & ","
        strSQL = strSQL & lOrderShipperID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lOrderDangerID & ","
        strSQL = strSQL & lOrderStockID & ","
        strSQL = strSQL & lOrderDisVslvoyageID & ","
        strSQL = strSQL & lHBLType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        strSQL = strSQL & lHBillPayType & ","
        strSQL = strSQL & lHTransModeType & ","
        strSQL = strSQL & lHMstPayModeType & ","
        strSQL = strSQL & lHSubPayModeType & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Unlike GetUpdateSQL, the insert writes dtLatestDate and strLatestPersonNo from the
        ' fields; after ClearData these are today at midnight and an empty string.
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lStatusHBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lHBLCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        strSQL = strSQL & lHBLOverFlag & ","
        strSQL = strSQL & "'" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lGrantFlag & ","
        strSQL = strSQL & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & lHBLInnerType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        strSQL = strSQL & lOrderHBLOpID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"
        strSQL = strSQL & lHBLOriCount & ","
        strSQL = strSQL & lHBLCopyCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        strSQL = strSQL & lHBLDeliveryType & ","
        strSQL = strSQL & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        strSQL = strSQL & "'" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lLEACount & ","
        strSQL = strSQL & lSEACount & ","
        strSQL = strSQL & lCertifyFlag & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"

        strSQL = strSQL & lHOPType & ","
        strSQL = strSQL & lHOPResult & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        strSQL = strSQL & "'" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        strSQL = strSQL & lWebHBLFlag & ","
        strSQL = strSQL & "'" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lHOut1ID & ","
        strSQL = strSQL & lHOut2ID & ","
        ' Last value, no trailing comma, mirroring the column list.
        strSQL = strSQL & lHOut3ID & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a New, unsaved state. With bCopy False every data field is reset; with
    ''' bCopy True the pay and transport types, HBLType, strClassNo and strHDepNo keep their values.
    ''' strErrorMsg is left as it is on both paths, and bCopy is only read.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' clear current data, change into new status
        If bCopy = False Then
            lHBillPayType = 0
            lHTransModeType = 0
            lHMstPayModeType = 0
            lHSubPayModeType = 0
            lHBLType = 0

            strClassNo = ""
            strHDepNo = ""

            strBLSalesNo = ""
        End If

        ' Fields are assigned directly after this, so no setter logic runs during the reset.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0

        ' -1 marks no linked row; the > 0 tests in SaveToDB, PreShareAll and DeleteHBill and the
        ' <= 0 test in InsertOrderOperate rely on it.
        lHBillID = -1
        lOrderBillID = -1
        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderProfitID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderAirID = -1
        lOrderShipperID = -1
        lOrderPortID = -1
        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1

        strMasterCode = ""
        strMBLCode = ""
        strBLCode = ""
        strReferenceCode = ""
        strHBarCode = ""
        ' Today gives the date at midnight, so a bill inserted without setting these stores
        ' midnight of the current day.
        dtMakingDate = System.DateTime.Today
        strMakingPersonNo = ""
        dtLatestDate = System.DateTime.Today
        strLatestPersonNo = ""
        lStatusHBillType = 0
        strHBLNote = ""
        strHBillNote = ""
        lHBLCloseFlag = 0
        ' Unused dates get a fixed placeholder so both SQL builders always have a value to format;
        ' OverHBL treats a date on or before the same placeholder as today.
        dtHBLCloseDate = CDate("1900-01-01")
        strHBLClosePersonNo = ""
        lHBLOverFlag = 0
        dtHBLOverDate = CDate("1900-01-01")
        strHBLOverPersonNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lGrantFlag = 0
        dtGrantDate = CDate("1900-01-01")
        strGrantPersonNo = ""

        lOrderVslvoyageID = -1
        lHBLInnerType = 0
        strBLManageNote = ""
        ' Reset on both paths, so ClearData(True) does not keep the sales number.
        strBLSalesNo = ""
        strHBLDestination = ""
        lOrderHBLOpID = -1

        strHBLDestNo = ""
        lHBLOriCount = 0
        lHBLCopyCount = 0
        strHMstPayModeName = ""
        strHBLDistributeNo = ""
        lHBLDeliveryType = 0
        dtIssueDate = CDate("1900-01-01")
        strIssuePlaceNo = ""
        strIssuePlaceName = ""
        strPayAtPlace = ""
        strOnBrdVslvoy = ""
        strOnBrdLoading = ""
        dtOnBrdDate = CDate("1900-01-01")
        lLEACount = 0
        lSEACount = 0
        lCertifyFlag = 0
        lHOPType = 0
        lHOPResult = 0
        ' Reset on both paths, unlike strHDepNo.
        strHCommitDepNo = ""
        strHBLConChar = ""
        dtTrcIssueDODate = CDate("1900-01-01")
        dtTrcChangeDODate = CDate("1900-01-01")
        dtTrcReleaseDate = CDate("1900-01-01")
        strTrcHBadNote = ""
        lWebHBLFlag = 0
        dtWebHBLDate = CDate("1900-01-01")
        strWebHBLPersonNo = ""
        dtTrcCustomDate = CDate("1900-01-01")

        lHOut1ID = -1
        lHOut2ID = -1
        lHOut3ID = -1
    End Sub

    ''' <summary>
    ''' Called from the constructor; the same reset as ClearData with bCopy False.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' Set default value for New 
        ClearData()
    End Sub


    ''' <summary>
    ''' Only Original moves to Modified. New stays New, so edits before the first save still lead to
    ''' an INSERT; Modified stays Modified; Null stays Null, so SaveToDB keeps rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Change Object Status from Original to Modified
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified_2
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Original_1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified_2
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Null_3

        End Select
    End Sub


    '**********************************************************************
    'Share Function
    '**********************************************************************

    Private Function PreShareAll() As CalvoBex.SysConst.SvcHBillShareBitConstants
        ' Pre set object variables to share with the OrderBill

        PreShareAll = Val(G_objService.DB_GetSystemValue(900))

        ' Called only from SaveToDB's insert path. It starts with system value 900 as the
        ' share-bit result; when the bill has an order bill row, it copies that row's linked IDs
        ' into the fields, picks the result from system values 910 to 913 and sets the master code
        ' through SetFlowNo.
        Dim recOrder As Recordset
        Dim strSQL As String

        ' Without a parent order bill the linked IDs keep whatever the caller set and the result
        ' stays at system value 900.
        If lOrderBillID > 0 Then
            strSQL = "Select * From SvcOrderBill Where OrderBillID=" & lOrderBillID
            recOrder = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' If the order bill ID matches no row, nothing is copied and the 900 value is kept.
            If Not recOrder.EOF Then

                ' Raw Value is assigned without SB_MyVal, so a NULL in one of these columns cannot
                ' convert to Integer; the error is raised into SaveToDB's handler and no INSERT is
                ' attempted.
                lOrderPortID = recOrder.Fields("OrderPortID").Value
                lOrderDisVslvoyageID = recOrder.Fields("OrderDisVslvoyageID").Value
                lOrderCargoNameID = recOrder.Fields("OrderCargoNameID").Value
                lOrderCustomID = recOrder.Fields("OrderCustomID").Value
                lOrderProfitID = recOrder.Fields("OrderProfitID").Value
                lOrderCustomerID = recOrder.Fields("OrderCustomerID").Value
                lOrderQuantityID = recOrder.Fields("OrderQuantityID").Value
                lOrderSubQtyID = recOrder.Fields("OrderSubQtyID").Value
                lOrderAirID = recOrder.Fields("OrderAirID").Value
                lOrderShipperID = recOrder.Fields("OrderShipperID").Value
                lOrderPortID = recOrder.Fields("OrderPortID").Value
                lTruckBillID = recOrder.Fields("TruckBillID").Value
                lOrderDangerID = recOrder.Fields("OrderDangerID").Value
                lOrderStockID = recOrder.Fields("OrderStockID").Value

                lOrderVslvoyageID = recOrder.Fields("OrderVslvoyageID").Value

                ' Four cases, by the IsPartType result and whether AirSeaType equals the air
                ' constant: part and air gives 913, part otherwise 912, not part and air 911, not
                ' part otherwise 910. Example: a part order with the air constant returns Val of
                ' system value 913.
                If IsPartType(recOrder.Fields("WholePartType").Value) Then
                    If recOrder.Fields("AirSeaType").Value = CalvoBex.SysConst.SvcAirSeaTypeConstants.SysAirSeaAir_1 Then
                        PreShareAll = Val(G_objService.DB_GetSystemValue(913))
                    Else
                        PreShareAll = Val(G_objService.DB_GetSystemValue(912))
                    End If
                Else
                    If recOrder.Fields("AirSeaType").Value = CalvoBex.SysConst.SvcAirSeaTypeConstants.SysAirSeaAir_1 Then
                        PreShareAll = Val(G_objService.DB_GetSystemValue(911))
                    Else
                        PreShareAll = Val(G_objService.DB_GetSystemValue(910))
                    End If
                End If
                ' SetFlowNo runs only here, so a bill whose order bill row is not found keeps an
                ' empty master code unless the caller set one.
                Call SetFlowNo(G_objService.SB_MyVal(recOrder.Fields("AirSeaType").Value), G_objService.SB_MyVal(recOrder.Fields("ImExType").Value), G_objService.SB_MyVal(recOrder.Fields("WholePartType").Value))
            End If
            recOrder.Close()
        Else

        End If
        ' Runs for every insert, with or without an order bill.
        If strHDepNo.Length = 0 Then strHDepNo = G_objService.LG_GetParaStr(100)
    End Function

    Private Sub AftPartHBill(Optional ByVal lOrderBillIDsBitCount As Integer = -1)
        ' Un-Share Object

        Dim lNewID As Integer

        ' For each linked kind, calls CreateShareObject with the kind constant, the share bits
        ' from PreShareAll, the HBL share type and lHBillID; a positive result replaces the linked
        ' ID, and zero or below keeps the ID taken from the order bill. It needs lHBillID, so it
        ' runs only after the INSERT returned a key.
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Cargo_1, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderCargoNameID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Custom_2, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderCustomID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Customer_4, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderCustomerID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Quantity_8, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderQuantityID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SvcIDHBL_Profit_512, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderProfitID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Shipper_16, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderShipperID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Air_32, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderAirID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Danger_128, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderDangerID = lNewID
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Stock_256, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderStockID = lNewID

        ' These assignments bypass the setters, so lObjStatus does not change here.
        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_SubQty_8192, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderSubQtyID = lNewID

        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Vslvoyage_16384, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderVslvoyageID = lNewID

        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Port_64, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderPortID = lNewID


        lNewID = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_DisVslvoyage_4096, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID, 0, -1)
        If lNewID > 0 Then lOrderDisVslvoyageID = lNewID


    End Sub

    ''' <summary>
    ''' Deletes one bill and its unshared linked rows in a single batch after refusing bills that
    ''' have fee rows. It returns True only when the batch ran, and because it loads the row first,
    ''' the object's fields end up holding the deleted bill.
    ''' </summary>
    Private Function DeleteHBill(ByVal lKey As Integer) As Boolean
        Dim bRet As Boolean = True
        Dim strSQL As String
        Dim lShareBitValue As Integer
        Dim recOrder As Recordset
        ' Cleared so messages from earlier calls do not precede this delete's outcome.
        strErrorMsg = ""

        'checking OrderHBLFee
        strSQL = "Select Count(*) From SvcOrderFee " & _
                " Where HBillID= " & lKey
        ' Fee rows in SvcOrderFee pointing to this bill block the delete.
        recOrder = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' Exit Function here leaves DeleteHBill at its default False; the fee check runs before
        ' loading, so the object's fields are not replaced on this path.
        If recOrder.Fields(0).Value > 0 Then
            strErrorMsg = strErrorMsg & "分单" & lKey & "已经有费用,不可删除!" & vbCrLf
            bRet = False
            recOrder.Close()
            Exit Function
        Else
            recOrder.Close()
        End If
        '******load hbl info

        If LoadFromDB(lKey) Then

            ' LoadFromDB has just filled the fields from the row, so the linked IDs used below
            ' belong to that bill. The statements are joined with line breaks into one string and
            ' sent in a single DB_ExecUpdateSQL call.
            strSQL = "Delete SvcHBill Where HBillID= " & lKey & vbCrLf
            strSQL = strSQL & "Delete SvcPreOrder Where HBillID= " & lKey & vbCrLf

            ' Share bits for this bill; for each linked kind that SV_IsHBLShare reports as shared,
            ' the linked row is left in place.
            lShareBitValue = G_objService.SV_GetHBLShareBitValue(lKey)

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Cargo_1, lShareBitValue) Then
                ' A linked row is deleted only when it is not shared and its ID is above zero.
                ' Example: lOrderCustomID of 0 or -1 adds nothing to the batch.
                If lOrderCargoNameID > 0 Then strSQL = strSQL & "Delete SvcOrderCargoName Where OrderCargoNameID= " & lOrderCargoNameID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Custom_2, lShareBitValue) Then
                If lOrderCustomID > 0 Then strSQL = strSQL & "Delete SvcOrderCustom Where OrderCustomID= " & lOrderCustomID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Customer_4, lShareBitValue) Then
                If lOrderCustomerID > 0 Then strSQL = strSQL & "Delete SvcOrderCustomer Where OrderCustomerID= " & lOrderCustomerID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Quantity_8, lShareBitValue) Then
                If lOrderQuantityID > 0 Then strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderQuantityID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_SubQty_8192, lShareBitValue) Then
                ' The sub-quantity row sits in SvcOrderQuantity, so it is deleted by
                ' OrderQuantityID like the main quantity row.
                If lOrderSubQtyID > 0 Then strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderSubQtyID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SvcIDHBL_Profit_512, lShareBitValue) Then
                If lOrderProfitID > 0 Then strSQL = strSQL & "Delete SvcOrderProfit Where OrderProfitID= " & lOrderProfitID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Shipper_16, lShareBitValue) Then
                If lOrderShipperID > 0 Then strSQL = strSQL & "Delete SvcOrderShipper Where OrderShipperID= " & lOrderShipperID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Air_32, lShareBitValue) Then
                If lOrderAirID > 0 Then strSQL = strSQL & "Delete SvcOrderAir Where OrderAirID= " & lOrderAirID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Port_64, lShareBitValue) Then
                If lOrderPortID > 0 Then strSQL = strSQL & "Delete SvcOrderPort Where OrderPortID= " & lOrderPortID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Danger_128, lShareBitValue) Then
                If lOrderDangerID > 0 Then strSQL = strSQL & "Delete SvcOrderDanger Where OrderDangerID= " & lOrderDangerID & vbCrLf
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_Stock_256, lShareBitValue) Then
                If lOrderStockID > 0 Then strSQL = strSQL & "Delete SvcOrderStock Where OrderStockID= " & lOrderStockID & vbCrLf
            End If
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_DisVslvoyage_4096, lShareBitValue) Then
                If lOrderDisVslvoyageID > 0 Then strSQL = strSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lOrderDisVslvoyageID & vbCrLf
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.SysIDOrderBill_SubStk_2048, lShareBitValue) Then
                If lTruckBillID > 0 Then
                End If
            End If
            ' Rows in other tables that point to this bill are detached by setting their link to
            ' -1, the same none marker ClearData uses, rather than deleted.
            strSQL = strSQL & "Update SvcOrderBill Set HBillID=-1 Where HBillID= " & lKey & vbCrLf
            strSQL = strSQL & "Update StkCargoDetail Set OrderBillID=-1,HBillID=-1 Where HBillID= " & lKey & vbCrLf

            ' The deleted bill's ID is appended to each affected PriceNote.
            strSQL = strSQL & "Update PriCustomer Set HBillID=-1,PriceNote=PriceNote+' 对应分单被删除(" & lKey & ")' Where HBillID= " & lKey & vbCrLf
            ' lHBillID equals lKey here because LoadFromDB stored it.
            strSQL = strSQL & modObjectShare.GetOrderDeleteDetailSQL( _
                CalvoBex.SysConst.SvcTabShareTypeConstants.SysTabShare_HBL_1, lHBillID)
            strSQL = strSQL & "Delete SvcConDetail Where HBillID= " & lKey & vbCrLf

            ' Mode 1 of procedure 36, against mode 0 after an insert, and only for bills tied to
            ' an order bill.
            If lOrderBillID > 0 Then ExecProcedure(G_objService, 36, 1, lKey, 0, "", "")


            ' The batch holds at least the first two statements at this point.
            If Trim(strSQL) <> "" Then
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    bRet = True
                Else
                    ' Assigned, not appended, since the message was cleared at the start.
                    strErrorMsg = "删除数据错误!"
                    bRet = False
                End If
            End If
        Else
            ' LoadFromDB has already cleared the object and added its own text, which stays in
            ' front of this line.
            strErrorMsg = strErrorMsg & "分单" & lKey & "装载未成功!" & vbCrLf
            bRet = False
        End If

        DeleteHBill = bRet

    End Function


    ''' <summary>
    ''' Attaches (bAdd True) or detaches stock detail rows given as a comma list of CargoDetailID
    ''' values, then recomputes the bill's sub-quantity when system value 218 is above zero.
    ''' </summary>
    Public Function AddStkDetailToHBL(ByVal bAdd As Boolean, ByVal strStkDetails As String) As Boolean
        '删除则重新回到托单下,否则修改详细托单的分单,进仓和分单ID
        Dim lCount As Integer
        AddStkDetailToHBL = False
        ' A New object has no saved lHBillID, and AddStkDetail would write -1 links, so new
        ' objects are refused.
        If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New_0 Then
            strErrorMsg = "当前托单状态不能为新增!"
            Exit Function
        End If
        lCount = G_objService.SB_SeperateGetCount(strStkDetails, ",")
        ' An empty list is refused before any statement is built.
        If lCount < 1 Then
            strErrorMsg = "应该至少有一个进仓明细ID号!"
            Exit Function
        End If
        If bAdd Then
            AddStkDetailToHBL = AddStkDetail(strStkDetails)
        Else
            AddStkDetailToHBL = RemoveStkDetail(strStkDetails)
        End If
        ' Runs after the add or remove whatever its result; UpdateHBillSubQty checks 218 again
        ' itself and reads the bill from the database, so the bill must already be saved.
        If Val(G_objService.DB_GetSystemValue(218)) > 0 Then UpdateHBillSubQty(lHBillID)
    End Function

    ''' <summary>
    ''' Builds one UPDATE per list item that sets that detail row's stock, order bill and bill links
    ''' to -1. Example: "12,15" yields two statements, for CargoDetailID 12 and 15. Val turns a
    ''' non-numeric item into 0, so such an item targets CargoDetailID 0.
    ''' </summary>
    Private Function RemoveStkDetail(ByVal strStkDetails As String) As Boolean
        Dim strSQL As String
        Dim i As Integer
        Dim lCount As Integer
        strSQL = ""
        RemoveStkDetail = True
        lCount = G_objService.SB_SeperateGetCount(strStkDetails, ",")
        For i = 1 To lCount
            strSQL = strSQL & "Update StkCargoDetail Set OrderStockID= -1, OrderBillID= -1, HBillID= -1 Where CargoDetailID=" & Val(G_objService.SB_SeperateGetItem(strStkDetails, i, ",")) & vbCrLf
        Next
        ' With no items the method returns True without a query.
        If strSQL <> "" Then RemoveStkDetail = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function

    ''' <summary>
    ''' Same loop as RemoveStkDetail, but writes this object's lOrderStockID, lOrderBillID and
    ''' lHBillID into each listed detail row, so those fields must hold the saved values first.
    ''' </summary>
    Private Function AddStkDetail(ByVal strStkDetails As String) As Boolean
        Dim strSQL As String
        Dim i As Integer
        Dim lCount As Integer
        strSQL = ""
        AddStkDetail = True
        lCount = G_objService.SB_SeperateGetCount(strStkDetails, ",")
        For i = 1 To lCount
            strSQL = strSQL & "Update StkCargoDetail Set OrderStockID= " & lOrderStockID & _
                ", OrderBillID=" & lOrderBillID & _
                ", HBillID= " & lHBillID & _
                " Where CargoDetailID=" & Val(G_objService.SB_SeperateGetItem(strStkDetails, i, ",")) & vbCrLf
        Next
        If strSQL <> "" Then AddStkDetail = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function

    ''' <summary>
    ''' Recomputes a bill's sub-quantity by summing StkSubQuantity, StkSubWeight and StkSubVolumn
    ''' over every StkCargoDetail row for lHBLID, then saves them into the SvcOrderQuantity row
    ''' named by the bill's stored OrderSubQtyID. It reads the database, not this object's fields,
    ''' so it works for any saved bill ID.
    ''' </summary>
    Public Sub UpdateHBillSubQty(ByVal lHBLID As Integer)
        Dim recSub, recRes As Recordset
        Dim bUpdateQvm As Boolean
        Dim eAirSeaType As CalvoBex.SysConst.SvcAirSeaTypeConstants
        Dim eImExType As CalvoBex.SysConst.SvcImExTypeConstants
        Dim lSubQtyID As Integer = -1
        Dim eWholePartType As CalvoBex.SysConst.SvcWholePartConstants
        Dim objQty As New SvcOrderQuantity
        objQty.SetService(G_objService)
        ' Zero or negative IDs do nothing.
        If lHBLID > 0 Then
            ' The join and OrderBillID>0 mean a bill without a parent order bill gives no row, and
            ' lSubQtyID then stays -1.
            recSub = G_objService.DB_ExecSelectSQL("Select SvcHBill.OrderSubQtyID,AirSeaType,ImExType,WholePartType From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID>0 And SvcHBill.HBillID=" & lHBLID, False)
            If Not recSub.EOF Then
                eAirSeaType = G_objService.SB_MyVal(recSub.Fields("AirSeaType").Value)
                eImExType = G_objService.SB_MyVal(recSub.Fields("ImExType").Value)
                eWholePartType = G_objService.SB_MyVal(recSub.Fields("WholePartType").Value)
                lSubQtyID = G_objService.SB_MyVal(recSub.Fields("OrderSubQtyID").Value)
            Else
                eAirSeaType = CalvoBex.SysConst.SvcAirSeaTypeConstants.SysAirSeaAir_1
                eImExType = CalvoBex.SysConst.SvcImExTypeConstants.SysImExEx_0
            End If
            recSub.Close()
            bUpdateQvm = False
            ' System value 218 above zero switches recomputation on; otherwise the method returns
            ' after reading the bill.
            If Val(G_objService.DB_GetSystemValue(218)) > 0 Then 'auto update all
                bUpdateQvm = True
            End If
            If Not bUpdateQvm Then Exit Sub

            objQty.SetService(G_objService)
            ' And evaluates both sides, so objQty.LoadFromDB(lSubQtyID) is called even when
            ' lSubQtyID is not positive; the totals are rewritten only when the ID is positive and
            ' the load succeeds.
            If lSubQtyID > 0 And _
                objQty.LoadFromDB(lSubQtyID) Then
                ' Totals restart from zero and are rebuilt from the stock rows, so detached rows
                ' drop out. Example: two rows with quantities 3 and 5 and weights 10 and 12 give 8
                ' and 22; no rows give zeros.
                objQty.QuantityCount = 0
                objQty.WeightCount = 0
                objQty.VolumnCount = 0
                recRes = G_objService.DB_ExecSelectSQL("Select * from StkCargoDetail Where HBillID=" & lHBLID, False)
                While Not recRes.EOF
                    objQty.QuantityCount = objQty.QuantityCount + G_objService.SB_MyVal(recRes.Fields("StkSubQuantity").Value)
                    objQty.WeightCount = objQty.WeightCount + G_objService.SB_MyVal(recRes.Fields("StkSubWeight").Value)
                    objQty.VolumnCount = objQty.VolumnCount + G_objService.SB_MyVal(recRes.Fields("StkSubVolumn").Value)
                    recRes.MoveNext()
                End While
                recRes.Close()
                ' The arguments 1, lHBLID and 1 are passed through to SvcOrderQuantity.SaveToDB as
                ' they are.
                objQty.SaveToDB(1, lHBLID, 1)
            End If
        End If
    End Sub

    ' Operate

    Public Function OverHBL(ByVal lOperateType As Integer, ByVal lValue As Integer, _
                            ByVal strHBLIDs As String, _
                            Optional ByVal strOpDate As String = "1900-01-01") As Boolean

        ' Applies one operation to each bill in a comma list of IDs: 1 close, 2 over, 3 set status
        ' to lValue, 4 commit, 5 grant. The UPDATEs are joined into one batch and run once; then
        ' procedure 53 runs per ID with the operation type, and the accounting log batch runs only
        ' if the update succeeded. This object's fields are not refreshed.
        Dim bRet As Boolean
        Dim dtDate As Date
        Dim i, lHBLID, lCount As Integer

        Dim strSQL As String = ""
        Dim strAccLogSQL As String = ""
        Dim strLogString As String
        ' CDate throws on a string it cannot parse, and this method has no error handler, so the
        ' exception reaches the caller.
        dtDate = CDate(strOpDate)
        ' A date on or before the placeholder, including the default argument, is replaced by
        ' today. The close, over, commit and grant dates use dtDate; the stock out date uses the
        ' server time.
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtDate) <= 0 Then dtDate = Today

        strHBLIDs = Trim(strHBLIDs)
        ' An empty list or a type outside 1 to 5 returns False before any statement is built.
        If strHBLIDs = "" Or lOperateType < 1 Or lOperateType > 5 Then
            OverHBL = False
            strErrorMsg = "操作类型错误或者分单号不能为空!"
            Exit Function
        End If

        Select Case lOperateType
            Case 1 'Close

                ' System value 211 decides whether closing also marks the bill's stock detail rows
                ' as out; bRet serves as that switch here and is overwritten later by the batch
                ' result.
                If Val(G_objService.DB_GetSystemValue(211)) = 0 Then
                    bRet = False
                Else
                    bRet = True
                End If

                lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                For i = 1 To lCount
                    ' Each ID goes through Val, so a non-numeric item becomes 0. The Where on
                    ' HBLCloseFlag=0 below makes closing one-shot: a bill already closed keeps its
                    ' first close date and person.
                    lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                    'Update SvcHBill
                    strSQL = strSQL & "Update SvcHBill Set HBLCloseFlag=1" & _
                    ",HBLCloseDate='" & Format(dtDate, "yyyy-MM-dd HH:mm:ss") & _
                    "',HBLClosePersonNo='" & G_objService.LG_GetParaStr(101) & _
                    "' Where HBLCloseFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf

                    ' Stock rows still at StkSubStatus 0 for this bill are set to 1 with the
                    ' server time and the parameter 101 user.
                    If bRet Then
                        'Update StkCargoDetail Set StkSubStatus=1

                        strSQL = strSQL & "Update StkCargoDetail Set StkSubStatus=1" & _
                            ",StkOutDate='" & G_objService.SB_GetTimeNow & _
                            "',StkOutPersonNo='" & G_objService.LG_GetParaStr(101) & _
                        "' Where StkSubStatus=0 And (HBillID=" & lHBLID & ")" & vbCrLf
                    End If

                    ' The log text converts lValue through DB_ConstConvert list 1. The account log
                    ' entry takes its code columns from this object's fields for every listed ID,
                    ' and LG_WriteToLog is called per ID before the batch runs, so those entries
                    ' exist even if the update later fails.
                    strLogString = "HBLClose:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strAccLogSQL = strAccLogSQL & modSysLog.GetAccLogSQL(G_objService, lHBLID, 401, strLogString, strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf
                    G_objService.LG_WriteToLog(strLogString & " HBLID=" & lHBLID.ToString, lOrderBillID)

                Next
            Case 2 'Over
                lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                For i = 1 To lCount
                    lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                    ' Same one-shot Where on the flag as closing, but no stock rows change.
                    strSQL = strSQL & "Update SvcHBill Set HBLOverFlag=1" & _
                    ",HBLOverDate='" & Format(dtDate, "yyyy-MM-dd HH:mm:ss") & _
                    "',HBLOverPersonNo='" & G_objService.LG_GetParaStr(101) & _
                    "' Where HBLOverFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf
                    strLogString = "HBLOver:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strAccLogSQL = strAccLogSQL & modSysLog.GetAccLogSQL(G_objService, lHBLID, 402, strLogString, strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf
                    G_objService.LG_WriteToLog(strLogString & " HBLID=" & lHBLID.ToString, lOrderBillID)
                Next
            Case 3 'Status
                lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                For i = 1 To lCount
                    lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                    ' System value 15 above zero lets the status move to any value; otherwise the
                    ' Where only raises it. Example: stored status 3 and lValue 2 leaves 3 by
                    ' default, and sets 2 when the switch is on.
                    If Val(G_objService.DB_GetSystemValue(15)) > 0 Then
                        'restore all
                        strSQL = strSQL & "Update SvcHBill Set StatusHBillType=" & lValue & _
                        " Where (HBillID=" & lHBLID & ")" & vbCrLf
                    Else
                        strSQL = strSQL & "Update SvcHBill Set StatusHBillType=" & lValue & _
                        " Where StatusHBillType<" & lValue & " And (HBillID=" & lHBLID & ")" & vbCrLf
                    End If
                    ' Status entries convert through DB_ConstConvert list 94 and pass lValue to
                    ' GetAccLogSQL, where the other operations pass 1.
                    strLogString = "HBLStatus:" & G_objService.DB_ConstConvert(False, 94, lValue) & vbCrLf
                    strAccLogSQL = strAccLogSQL & modSysLog.GetAccLogSQL(G_objService, lHBLID, 403, strLogString, strBLCode, strMBLCode, strMasterCode, strReferenceCode, lValue, 0, "", "") & vbCrLf
                    G_objService.LG_WriteToLog(strLogString & " HBLID=" & lHBLID.ToString, lOrderBillID)
                Next

            Case 4 'Commit
                lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                For i = 1 To lCount
                    lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                    strSQL = strSQL & "Update SvcHBill Set CommitFlag=1" & _
                    ",CommitDate='" & Format(dtDate, "yyyy-MM-dd HH:mm:ss") & _
                    "',CommitPersonNo='" & G_objService.LG_GetParaStr(101) & _
                    "' Where CommitFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf
                    strLogString = "HBLCommit:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strAccLogSQL = strAccLogSQL & modSysLog.GetAccLogSQL(G_objService, lHBLID, 404, strLogString, strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf
                    G_objService.LG_WriteToLog(strLogString & " HBLID=" & lHBLID.ToString, lOrderBillID)
                Next
            Case 5 'Grant
                lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                For i = 1 To lCount
                    lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                    strSQL = strSQL & "Update SvcHBill Set GrantFlag=1" & _
                    ",GrantDate='" & Format(dtDate, "yyyy-MM-dd HH:mm:ss") & _
                    "',GrantPersonNo='" & G_objService.LG_GetParaStr(101) & _
                    "' Where GrantFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf
                    strLogString = "HBLGrant:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strAccLogSQL = strAccLogSQL & modSysLog.GetAccLogSQL(G_objService, lHBLID, 405, strLogString, strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf
                    G_objService.LG_WriteToLog(strLogString & " HBLID=" & lHBLID.ToString, lOrderBillID)
                Next
        End Select

        ' strSQL is empty only when the list yields no items.
        If strSQL <> "" Then

            ' One call runs every statement for every listed bill.
            bRet = G_objService.DB_ExecUpdateSQL(strSQL, False)
            lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            ' Procedure 53 runs for each ID whether or not the batch succeeded.
            For i = 1 To lCount
                lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                ExecProcedure(G_objService, 53, lOperateType, lHBLID, -1, "", "")
            Next

            If bRet Then
                ' The accounting log batch is written only after a successful update, and its own
                ' result is not checked.
                If strAccLogSQL <> "" Then G_objService.DB_ExecUpdateSQL(strAccLogSQL, False)
                OverHBL = bRet
            Else
                OverHBL = bRet
            End If

        Else
            OverHBL = False
        End If

    End Function

    '*******************************************************************
    ' Log system
    '*******************************************************************

    Private Function GetLogString() As String
        ' Builds the text Delete logs from the current fields: linked IDs, codes, maker, sales
        ' number, status and flags, sections split by "|" and values by commas. Example: bill 42
        ' of order bill 7 starts "(Delete HBill) -- IDs:42,7,".
        Dim strRet As String

        ' Trim on an Integer converts it to text under Option Strict Off, so unset links appear as
        ' -1.
        strRet = "(Delete HBill) -- IDs:" & _
            Trim(lHBillID) & "," & _
            Trim(lOrderBillID) & "," & _
            Trim(lOrderCargoNameID) & "," & _
            Trim(lOrderCustomID)

        strRet = strRet & "," & _
            Trim(lOrderCustomerID) & "," & _
            Trim(lOrderQuantityID) & "," & _
            Trim(lOrderSubQtyID)

        strRet = strRet & "," & _
            Trim(lOrderProfitID) & "," & _
            Trim(lOrderShipperID)


        strRet = strRet & "," & _
                    Trim(lOrderAirID) & "," & _
                    Trim(lOrderPortID)

        strRet = strRet & "," & _
                  Trim(lTruckBillID) & "," & _
                  Trim(lOrderDangerID) & "," & _
                  Trim(lOrderStockID)

        strRet = strRet & "," & _
                 Trim(lOrderDisVslvoyageID) & "," & _
                  lOrderVslvoyageID & "|"


        strRet = strRet & " HBillCode=" & Trim(strBLCode) & _
            "," & Trim(strMBLCode) & _
            "," & Trim(strMasterCode) & _
            "," & strReferenceCode & "|"
        ' dtMakingDate is converted with the current culture's date format, not the fixed pattern
        ' of the SQL builders.
        strRet = strRet & " MakingDate=" & dtMakingDate & "," & _
                   Trim(strMakingPersonNo) & "|"
        strRet = strRet & " SalesNo=" & _
                  Trim(strBLSalesNo) & "|"

        strRet = strRet & " Status=" & lStatusHBillType & _
                  "," & Trim(lHBLInnerType) & "|"

        strRet = strRet & " Flag=" & Trim(lHBLCloseFlag) & _
                "," & Trim(lHBLOverFlag) & _
                "," & lCommitFlag & _
                "," & lGrantFlag & "|"


        Return strRet
    End Function

    ''' <summary>
    ''' Creates an operation record through SvcOrderHBLOp.SaveToDB(1, lHBLID) when none is linked
    ''' and keeps its OrderHBLOpID in lOrderHBLOpID. SaveToDB calls this after the INSERT, so the
    ''' new ID is set only in memory here.
    ''' </summary>
    Private Sub InsertOrderOperate(ByVal lHBLID As Integer)
        Dim objOp As SvcOrderHBLOp
        If lOrderHBLOpID <= 0 Then
            objOp = New SvcOrderHBLOp
            objOp.SetService(G_objService)
            objOp.SaveToDB(1, lHBLID)
            lOrderHBLOpID = objOp.OrderHBLOpID
        End If
    End Sub

    ''' <summary>
    ''' Gives the bill a master code from GetBillFlowNo, using the order bill's AirSeaType, ImExType
    ''' and WholePartType values, only when strMasterCode is empty; a code set by the caller is
    ''' kept.
    ''' </summary>
    Private Sub SetFlowNo(ByVal lAirSeaType As Integer, ByVal lImExType As Integer, _
                          ByVal lWholePartType As Integer)
        If strMasterCode.Length = 0 Then strMasterCode = GetBillFlowNo(G_objService, "", 1, lAirSeaType, lImExType, lWholePartType, "")
    End Sub
    Private Function AutoFix(ByVal lFixType As Integer) As Boolean
        AutoFix = False
    End Function

End Class
