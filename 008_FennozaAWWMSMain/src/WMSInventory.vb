' Holds one stock-count header row from table WMSInventory in memory, tracks whether it is new,
' unchanged or edited, and writes it back through the shared G_objService connection using SQL
' built as text. Callers set the service with SetService, then use LoadFromDB, the property
' setters and SaveToDB. Any setter that changes a value moves a loaded (Origin) object to Change,
' and SaveToDB picks insert, update or nothing from that state. Delete removes the count's item
' lines, pallet lines and pallets before the header, and it refuses a finished count. The Make*
' methods build the count's child rows (count pallets, pallet lines and item lines), reusing any
' row already made for the same count and source record. MakeInventCheck, MakeInventOver and
' MakeInventOverCancel sort the lines into discrepancy codes and close or reopen the count.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.ModuleWS
Imports ADODB

''' <summary>
''' Every database method here goes through G_objService, which SetService assigns after checking
''' the connection, so set the service before calling LoadFromDB, SaveToDB, Delete or any Make*
''' method.
''' </summary>
Public Class WMSInventory
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that drives SaveToDB: New inserts, Change updates, Origin means the fields
    ''' match the row. The constructor, ClearData, CopyFromDB and Delete set New; a successful load
    ''' or save sets Origin; ChangeObjStatus moves Origin to Change.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Text exposed through ErrorMessage. Failure paths append ErrorToString() to it, and only the
    ''' constructor empties it (ClearData does not), so messages from several failed calls pile up
    ''' in one string.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key. -1 after ClearData means the object has no row yet. SaveToDB fills it from the
    ''' inserted identity, and unlike the other fields its setter does not touch lObjStatus.
    ''' </summary>
    Private lInventoryID As Integer
    Private strInventoryPersonNo As String
    Private dtInventoryDate As Date
    Private strCustomerNo As String
    Private strDepartmentNo As String
    Private strNote As String
    Private strWareHouseNo As String
    Private strInventoryCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' A value above 0 marks the count as finished. SubCheckDelete then blocks deletion and
    ''' MakeInventOver blocks a second close, while MakeInventOverCancel needs it to be at least 1.
    ''' </summary>
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    ''' <summary>
    ''' ClearData sets this link and the next two to -1 rather than 0, and both SQL builders write
    ''' them as bare numbers.
    ''' </summary>
    Private lInMainID As Integer
    Private lOutMainID As Integer
    Private lOutPreMainID As Integer
    Private lInventoryType As Integer
    Private strInventoryBarCode As String
    Private lStkChangeFlag As Integer
    Private dtStkChangeDate As Date
    Private strStkChangePersonNo As String
    Private strWMSAddress As String
    Private lCooperationMode As Integer
    Private lStatusFlag As Integer
    Private strWHManager As String
    Private strWMSCoPerson As String
    Private strPersonPhone As String
    Private strCurrentWH As String
    Private strWHRating As String
    Private dtInvtyTime As Date
    Private strDepartment As String
    Private strInvtyPsn As String
    Private strPeerPsn As String
    Private lInvtyMethod As Integer
    Private strMainVarieties As String
    Private lLMS As Integer
    Private lInvtyType As Integer
    Private lStorageCapacity As Integer
    Private lCargoPlacement As Integer
    Private lSiteCleanliness As Integer
    Private lCargoStackCard As Integer
    Private lInOutRecord As Integer
    Private strPrincipal As String
    Private lEvaluation As Integer
    Private strProblem As String
    Private strSuggest As String
    Private strRectify As String
    Private strActualAddress As String
    Private strItemName As String
    Private strViewMetrics As String
    Private strUpstreamCustomer As String
    Private lInventoryQuantity As Integer
    Private strWMSContactWay As String
    Private strFAX As String
    Private lWMSSumCapacity As Integer
    ''' <summary>
    ''' Although it has the l prefix, this field and lOtherSKURatio are Decimal. On load they come
    ''' from SB_MyVal, GetUpdateSQL writes them inside quotes and GetInsertSQL writes them bare.
    ''' </summary>
    Private lSaturationRatio As Decimal
    Private strAvgShipments As String
    Private lTransferMode As Integer
    Private strOtherSKU As String
    Private lOtherSKURatio As Decimal
    Private strLocationManage As String
    Private strPlanningLate As String
    Private strGoodsPladge As String
    Private lSafetyManage As Integer
    Private lDangerUnit As Integer
    Private lSafetyState As Integer
    Private strPartnerMain As String
    Private lPicture As Integer
    Private lLocationWMS As Integer
    Private strQQ As String

    ''' <summary>
    ''' Starts as New with empty error text and then resets every field through SetDefaultNew, so an
    ''' object that was never loaded has ID -1 and the defaults ClearData assigns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        lObjStatus = SysObjStatusConstants.ObjectNew

        strErrorMsg = ""

        SetDefaultNew()
    End Sub

    Private _scanInventByPallet As Boolean

    Public Property ScanInventByPallet(ByVal lInventoryID As Integer, ByVal strBarCode1 As String, ByVal strBarCode2 As String, p4 As String) As Boolean
        Get
            Return _scanInventByPallet
        End Get
        Set(value As Boolean)
            _scanInventByPallet = value
        End Set
    End Property

    ''' <summary>
    ''' Adopts the service only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before, so later calls use that earlier service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' Lets callers force the state directly. For example, setting Change makes the next SaveToDB
    ''' issue an UPDATE, and setting New makes it insert the current fields as a new row.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Plain setter: assigning an ID loads nothing and does not mark the object changed.
    ''' LoadFromDB, CopyFromDB and Delete called with no argument then act on this ID.
    ''' </summary>
    Public Property InventoryID() As Integer
        Get
            Return lInventoryID
        End Get
        Set(ByVal Value As Integer)
            lInventoryID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every setter from here on follows this pattern. The value is stored and ChangeObjStatus
    ''' called only when it differs, so writing back an identical value leaves an Origin object
    ''' Origin and SaveToDB sends nothing.
    ''' </summary>
    Public Property InventoryPersonNo() As String
        Get
            Return strInventoryPersonNo
        End Get
        Set(ByVal Value As String)
            If strInventoryPersonNo <> Value Then
                strInventoryPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The comparison here is exact, but both SQL builders store dates only to the second, so a
    ''' value differing only in milliseconds marks the object changed yet reloads as the truncated
    ''' time.
    ''' </summary>
    Public Property InventoryDate() As Date
        Get
            Return dtInventoryDate
        End Get
        Set(ByVal Value As Date)
            If dtInventoryDate <> Value Then
                dtInventoryDate = Value
                ChangeObjStatus()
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

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    ''' <summary>
    ''' If this is still blank when a New object is saved, SubSetFlowNo generates it. A non-blank
    ''' value set here is inserted exactly as given.
    ''' </summary>
    Public Property InventoryCode() As String
        Get
            Return strInventoryCode
        End Get
        Set(ByVal Value As String)
            If strInventoryCode <> Value Then
                strInventoryCode = Value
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

    ''' <summary>
    ''' Setting this changes only this object. MakeInventOver and MakeInventOverCancel write the
    ''' column directly through a separate object, so an instance already loaded keeps its old value
    ''' until it is reloaded.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both SQL builders always write this column, so an open count stores the sentinel date
    ''' ClearData assigns rather than an empty value.
    ''' </summary>
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 through ClearData; the value is written unquoted in both the UPDATE and the
    ''' INSERT text.
    ''' </summary>
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InventoryType() As Integer
        Get
            Return lInventoryType
        End Get
        Set(ByVal Value As Integer)
            If lInventoryType <> Value Then
                lInventoryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like InventoryCode, a blank value is filled by SubSetFlowNo at insert, and a value set here
    ''' is kept.
    ''' </summary>
    Public Property InventoryBarCode() As String
        Get
            Return strInventoryBarCode
        End Get
        Set(ByVal Value As String)
            If strInventoryBarCode <> Value Then
                strInventoryBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' In GetUpdateSQL this is the first integer column written as a quoted literal such as '0',
    ''' while GetInsertSQL writes the same value unquoted.
    ''' </summary>
    Public Property StkChangeFlag() As Integer
        Get
            Return lStkChangeFlag
        End Get
        Set(ByVal Value As Integer)
            If lStkChangeFlag <> Value Then
                lStkChangeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkChangeDate() As Date
        Get
            Return dtStkChangeDate
        End Get
        Set(ByVal Value As Date)
            If dtStkChangeDate <> Value Then
                dtStkChangeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkChangePersonNo() As String
        Get
            Return strStkChangePersonNo
        End Get
        Set(ByVal Value As String)
            If strStkChangePersonNo <> Value Then
                strStkChangePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSAddress() As String
        Get
            Return strWMSAddress
        End Get
        Set(ByVal Value As String)
            If strWMSAddress <> Value Then
                strWMSAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CooperationMode() As Integer
        Get
            Return lCooperationMode
        End Get
        Set(ByVal Value As Integer)
            If lCooperationMode <> Value Then
                lCooperationMode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusFlag() As Integer
        Get
            Return lStatusFlag
        End Get
        Set(ByVal Value As Integer)
            If lStatusFlag <> Value Then
                lStatusFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WHManager() As String
        Get
            Return strWHManager
        End Get
        Set(ByVal Value As String)
            If strWHManager <> Value Then
                strWHManager = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSCoPerson() As String
        Get
            Return strWMSCoPerson
        End Get
        Set(ByVal Value As String)
            If strWMSCoPerson <> Value Then
                strWMSCoPerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PersonPhone() As String
        Get
            Return strPersonPhone
        End Get
        Set(ByVal Value As String)
            If strPersonPhone <> Value Then
                strPersonPhone = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrentWH() As String
        Get
            Return strCurrentWH
        End Get
        Set(ByVal Value As String)
            If strCurrentWH <> Value Then
                strCurrentWH = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WHRating() As String
        Get
            Return strWHRating
        End Get
        Set(ByVal Value As String)
            If strWHRating <> Value Then
                strWHRating = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvtyTime() As Date
        Get
            Return dtInvtyTime
        End Get
        Set(ByVal Value As Date)
            If dtInvtyTime <> Value Then
                dtInvtyTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Department() As String
        Get
            Return strDepartment
        End Get
        Set(ByVal Value As String)
            If strDepartment <> Value Then
                strDepartment = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvtyPsn() As String
        Get
            Return strInvtyPsn
        End Get
        Set(ByVal Value As String)
            If strInvtyPsn <> Value Then
                strInvtyPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PeerPsn() As String
        Get
            Return strPeerPsn
        End Get
        Set(ByVal Value As String)
            If strPeerPsn <> Value Then
                strPeerPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvtyMethod() As Integer
        Get
            Return lInvtyMethod
        End Get
        Set(ByVal Value As Integer)
            If lInvtyMethod <> Value Then
                lInvtyMethod = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainVarieties() As String
        Get
            Return strMainVarieties
        End Get
        Set(ByVal Value As String)
            If strMainVarieties <> Value Then
                strMainVarieties = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LMS() As Integer
        Get
            Return lLMS
        End Get
        Set(ByVal Value As Integer)
            If lLMS <> Value Then
                lLMS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvtyType() As Integer
        Get
            Return lInvtyType
        End Get
        Set(ByVal Value As Integer)
            If lInvtyType <> Value Then
                lInvtyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StorageCapacity() As Integer
        Get
            Return lStorageCapacity
        End Get
        Set(ByVal Value As Integer)
            If lStorageCapacity <> Value Then
                lStorageCapacity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoPlacement() As Integer
        Get
            Return lCargoPlacement
        End Get
        Set(ByVal Value As Integer)
            If lCargoPlacement <> Value Then
                lCargoPlacement = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SiteCleanliness() As Integer
        Get
            Return lSiteCleanliness
        End Get
        Set(ByVal Value As Integer)
            If lSiteCleanliness <> Value Then
                lSiteCleanliness = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoStackCard() As Integer
        Get
            Return lCargoStackCard
        End Get
        Set(ByVal Value As Integer)
            If lCargoStackCard <> Value Then
                lCargoStackCard = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InOutRecord() As Integer
        Get
            Return lInOutRecord
        End Get
        Set(ByVal Value As Integer)
            If lInOutRecord <> Value Then
                lInOutRecord = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Principal() As String
        Get
            Return strPrincipal
        End Get
        Set(ByVal Value As String)
            If strPrincipal <> Value Then
                strPrincipal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Evaluation() As Integer
        Get
            Return lEvaluation
        End Get
        Set(ByVal Value As Integer)
            If lEvaluation <> Value Then
                lEvaluation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Problem() As String
        Get
            Return strProblem
        End Get
        Set(ByVal Value As String)
            If strProblem <> Value Then
                strProblem = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Suggest() As String
        Get
            Return strSuggest
        End Get
        Set(ByVal Value As String)
            If strSuggest <> Value Then
                strSuggest = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Rectify() As String
        Get
            Return strRectify
        End Get
        Set(ByVal Value As String)
            If strRectify <> Value Then
                strRectify = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActualAddress() As String
        Get
            Return strActualAddress
        End Get
        Set(ByVal Value As String)
            If strActualAddress <> Value Then
                strActualAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemName() As String
        Get
            Return strItemName
        End Get
        Set(ByVal Value As String)
            If strItemName <> Value Then
                strItemName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ViewMetrics() As String
        Get
            Return strViewMetrics
        End Get
        Set(ByVal Value As String)
            If strViewMetrics <> Value Then
                strViewMetrics = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpstreamCustomer() As String
        Get
            Return strUpstreamCustomer
        End Get
        Set(ByVal Value As String)
            If strUpstreamCustomer <> Value Then
                strUpstreamCustomer = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InventoryQuantity() As Integer
        Get
            Return lInventoryQuantity
        End Get
        Set(ByVal Value As Integer)
            If lInventoryQuantity <> Value Then
                lInventoryQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSContactWay() As String
        Get
            Return strWMSContactWay
        End Get
        Set(ByVal Value As String)
            If strWMSContactWay <> Value Then
                strWMSContactWay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FAX() As String
        Get
            Return strFAX
        End Get
        Set(ByVal Value As String)
            If strFAX <> Value Then
                strFAX = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSSumCapacity() As Integer
        Get
            Return lWMSSumCapacity
        End Get
        Set(ByVal Value As Integer)
            If lWMSSumCapacity <> Value Then
                lWMSSumCapacity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal value. Its text in the SQL comes from VB's string conversion of the number, for
    ''' example 0.75 gives 0.75 under a culture that uses a point.
    ''' </summary>
    Public Property SaturationRatio() As Decimal
        Get
            Return lSaturationRatio
        End Get
        Set(ByVal Value As Decimal)
            If lSaturationRatio <> Value Then
                lSaturationRatio = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AvgShipments() As String
        Get
            Return strAvgShipments
        End Get
        Set(ByVal Value As String)
            If strAvgShipments <> Value Then
                strAvgShipments = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransferMode() As Integer
        Get
            Return lTransferMode
        End Get
        Set(ByVal Value As Integer)
            If lTransferMode <> Value Then
                lTransferMode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OtherSKU() As String
        Get
            Return strOtherSKU
        End Get
        Set(ByVal Value As String)
            If strOtherSKU <> Value Then
                strOtherSKU = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OtherSKURatio() As Decimal
        Get
            Return lOtherSKURatio
        End Get
        Set(ByVal Value As Decimal)
            If lOtherSKURatio <> Value Then
                lOtherSKURatio = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationManage() As String
        Get
            Return strLocationManage
        End Get
        Set(ByVal Value As String)
            If strLocationManage <> Value Then
                strLocationManage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PlanningLate() As String
        Get
            Return strPlanningLate
        End Get
        Set(ByVal Value As String)
            If strPlanningLate <> Value Then
                strPlanningLate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodsPladge() As String
        Get
            Return strGoodsPladge
        End Get
        Set(ByVal Value As String)
            If strGoodsPladge <> Value Then
                strGoodsPladge = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SafetyManage() As Integer
        Get
            Return lSafetyManage
        End Get
        Set(ByVal Value As Integer)
            If lSafetyManage <> Value Then
                lSafetyManage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerUnit() As Integer
        Get
            Return lDangerUnit
        End Get
        Set(ByVal Value As Integer)
            If lDangerUnit <> Value Then
                lDangerUnit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SafetyState() As Integer
        Get
            Return lSafetyState
        End Get
        Set(ByVal Value As Integer)
            If lSafetyState <> Value Then
                lSafetyState = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PartnerMain() As String
        Get
            Return strPartnerMain
        End Get
        Set(ByVal Value As String)
            If strPartnerMain <> Value Then
                strPartnerMain = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Picture() As Integer
        Get
            Return lPicture
        End Get
        Set(ByVal Value As Integer)
            If lPicture <> Value Then
                lPicture = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationWMS() As Integer
        Get
            Return lLocationWMS
        End Get
        Set(ByVal Value As Integer)
            If lLocationWMS <> Value Then
                lLocationWMS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' QQ is the last column in both SQL builders, so any column added later must be placed with
    ''' its comma before it.
    ''' </summary>
    Public Property QQ() As String
        Get
            Return strQQ
        End Get
        Set(ByVal Value As String)
            If strQQ <> Value Then
                strQQ = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads row lKey into the fields, defaulting to the current ID. A negative key fails at once
    ''' without touching state or the error text. On success it records the key and sets Origin. Any
    ''' other failure (no connection, no row or a runtime error) jumps to L1, which wipes the fields
    ''' through ClearData, leaving ID -1 and state New, and appends ErrorToString().
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' Example: LoadFromDB() on an object holding ID 42 reloads row 42. On a cleared object (ID
        ' -1) both checks fail and it returns False with no message.
        If lKey < 0 Then lKey = lInventoryID
        If lKey < 0 Then Return False
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lInventoryID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success: the fields now mirror the row, so setters start from Origin.
        lObjStatus = SysObjStatusConstants.ObjectOrigin

        Exit Function
L1:
        ' Clearing on failure means a failed load never leaves part of an earlier or half-read
        ' record in the fields. The ID becomes -1 and the state New.
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved duplicate of row lKey. The fields keep the loaded values,
    ''' but the ID becomes -1 and the state New, so the next SaveToDB inserts a new row.
    ''' InventoryCode and InventoryBarCode are carried over, so SubSetFlowNo will not generate fresh
    ''' ones for the copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInventoryID
        ' With no argument on a cleared object (ID -1), this returns False without setting a
        ' message.
        If lKey < 0 Then Return False
        ' When the record is already loaded and unchanged, no reload is needed. The ID is dropped
        ' to -1 until SaveToDB sets the inserted ID.
        If lKey = lInventoryID And lObjStatus = SysObjStatusConstants.ObjectOrigin Then
            lInventoryID = -1
            lObjStatus = SysObjStatusConstants.ObjectNew
            Return True
        End If

        ' A failed load has already cleared the object through LoadFromDB's error path, so the
        ' caller gets False and an empty object.
        If LoadFromDB(lKey) = True Then
            lInventoryID = -1
            lObjStatus = SysObjStatusConstants.ObjectNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement from lObjStatus. New fills missing codes, INSERTs and takes the new
    ''' identity; Change UPDATEs by lInventoryID; Origin returns True with no database work; any
    ''' other state fails. Every success ends in Origin. On failure the state stays as it was,
    ''' ErrorToString() is appended, and codes SubSetFlowNo already generated remain in the fields,
    ''' so a retry reuses them.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjectNew
                    ' Must run before GetInsertSQL so the generated codes become part of the
                    ' inserted row.
                    SubSetFlowNo()

                    strSQL = GetInsertSQL
                    lInventoryID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only an ID above 0 counts as success. A returned 0 or -1 stays in
                    ' lInventoryID and the object remains New.
                    If lInventoryID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjectOrigin
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.ObjectChange
                    ' The UPDATE is keyed solely on lInventoryID, so that ID must belong to the
                    ' row these fields came from.
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjectOrigin
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Unchanged object: nothing is sent. This is also what a second SaveToDB right
                ' after a successful one does.
                Case SysObjStatusConstants.ObjectOrigin
                    SaveToDB = True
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
        Return False
    End Function

    ''' <summary>
    ''' Deletes one count and its child rows by key, defaulting to the current ID. A negative key
    ''' fails with a prompt message before any check. SubCheckDelete then rejects IDs of 0 or below,
    ''' loads the row into this object if needed, and refuses a finished count. The children go in
    ''' one parameterised batch, then the header in a separate call, so if the header delete fails
    ''' the child rows are already gone. On success ClearData empties the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strSQL As String

        If lKey < 0 Then lKey = lInventoryID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' Exits with Delete still False and the reason in strErrorMsg; nothing has been
            ' deleted yet, but SubCheckDelete may have replaced this object's fields with row
            ' lKey.
            If SubCheckDelete(lKey) = False Then Exit Function

            ' The count rows (item lines, pallet lines, pallets) go before the header.
            If Not SubParaExec(G_objService, "Delete From WMSInventoryItemDtl Where InventoryID=?" & vbCrLf & "Delete From WMSInventoryPalletDtl Where InventoryID=?" & vbCrLf & "Delete From WMSInventoryPallet Where InventoryID=?", lKey, lKey, lKey) Then
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            ' The header goes last, after its pallets and lines, so child rows never point at a
            ' missing header.
            strSQL = "Delete From WMSInventory Where InventoryID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.ObjectNew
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

        ' Reached only on success. It resets the fields so the object no longer holds the deleted
        ' record, and it sets ID -1.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with key lKey and copies every column into the fields. Strings go through
    ''' SB_MyTrim, numbers through SB_MyVal and dates through DB_MyDate. lInventoryID and lObjStatus
    ''' are left for LoadFromDB to set. It returns False when there is no row or on any runtime
    ''' error, closing the recordset if it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset

        ' Columns are read by name below, so a column renamed or dropped in the table raises an
        ' error here that lands in L0.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSInventory Where InventoryID = " & lKey, False)

        ' No row returns False without setting strErrorMsg; LoadFromDB then clears the object.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        ' The return value is set before copying. If a field read fails midway, L0 returns False
        ' with the fields part-filled until LoadFromDB clears them.
        LoadDataFromDB = True

        strInventoryCode = G_objService.SB_MyTrim(rsTemp.Fields("InventoryCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        strInventoryPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("InventoryPersonNo").Value)
        dtInventoryDate = G_objService.DB_MyDate(rsTemp.Fields("InventoryDate").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        lOverFlag = G_objService.SB_MyVal(rsTemp.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsTemp.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OverPersonNo").Value)
        lInMainID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
        lOutMainID = G_objService.SB_MyVal(rsTemp.Fields("OutMainID").Value)
        lOutPreMainID = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainID").Value)
        lInventoryType = G_objService.SB_MyVal(rsTemp.Fields("InventoryType").Value)
        strInventoryBarCode = G_objService.SB_MyTrim(rsTemp.Fields("InventoryBarCode").Value)
        lStkChangeFlag = G_objService.SB_MyVal(rsTemp.Fields("StkChangeFlag").Value)
        dtStkChangeDate = G_objService.DB_MyDate(rsTemp.Fields("StkChangeDate").Value)
        strStkChangePersonNo = G_objService.SB_MyTrim(rsTemp.Fields("StkChangePersonNo").Value)
        strWMSAddress = G_objService.SB_MyTrim(rsTemp.Fields("WMSAddress").Value)
        lCooperationMode = G_objService.SB_MyVal(rsTemp.Fields("CooperationMode").Value)
        lStatusFlag = G_objService.SB_MyVal(rsTemp.Fields("StatusFlag").Value)
        strWHManager = G_objService.SB_MyTrim(rsTemp.Fields("WHManager").Value)
        strWMSCoPerson = G_objService.SB_MyTrim(rsTemp.Fields("WMSCoPerson").Value)
        strPersonPhone = G_objService.SB_MyTrim(rsTemp.Fields("PersonPhone").Value)
        strCurrentWH = G_objService.SB_MyTrim(rsTemp.Fields("CurrentWH").Value)
        strWHRating = G_objService.SB_MyTrim(rsTemp.Fields("WHRating").Value)
        dtInvtyTime = G_objService.DB_MyDate(rsTemp.Fields("InvtyTime").Value)
        strDepartment = G_objService.SB_MyTrim(rsTemp.Fields("Department").Value)
        strInvtyPsn = G_objService.SB_MyTrim(rsTemp.Fields("InvtyPsn").Value)
        strPeerPsn = G_objService.SB_MyTrim(rsTemp.Fields("PeerPsn").Value)
        lInvtyMethod = G_objService.SB_MyVal(rsTemp.Fields("InvtyMethod").Value)
        strMainVarieties = G_objService.SB_MyTrim(rsTemp.Fields("MainVarieties").Value)
        lLMS = G_objService.SB_MyVal(rsTemp.Fields("LMS").Value)
        lInvtyType = G_objService.SB_MyVal(rsTemp.Fields("InvtyType").Value)
        lStorageCapacity = G_objService.SB_MyVal(rsTemp.Fields("StorageCapacity").Value)
        lCargoPlacement = G_objService.SB_MyVal(rsTemp.Fields("CargoPlacement").Value)
        lSiteCleanliness = G_objService.SB_MyVal(rsTemp.Fields("SiteCleanliness").Value)
        lCargoStackCard = G_objService.SB_MyVal(rsTemp.Fields("CargoStackCard").Value)
        lInOutRecord = G_objService.SB_MyVal(rsTemp.Fields("InOutRecord").Value)
        strPrincipal = G_objService.SB_MyTrim(rsTemp.Fields("Principal").Value)
        lEvaluation = G_objService.SB_MyVal(rsTemp.Fields("Evaluation").Value)
        strProblem = G_objService.SB_MyTrim(rsTemp.Fields("Problem").Value)
        strSuggest = G_objService.SB_MyTrim(rsTemp.Fields("Suggest").Value)
        strRectify = G_objService.SB_MyTrim(rsTemp.Fields("Rectify").Value)
        strActualAddress = G_objService.SB_MyTrim(rsTemp.Fields("ActualAddress").Value)
        strItemName = G_objService.SB_MyTrim(rsTemp.Fields("ItemName").Value)
        strViewMetrics = G_objService.SB_MyTrim(rsTemp.Fields("ViewMetrics").Value)
        strUpstreamCustomer = G_objService.SB_MyTrim(rsTemp.Fields("UpstreamCustomer").Value)
        lInventoryQuantity = G_objService.SB_MyVal(rsTemp.Fields("InventoryQuantity").Value)
        strWMSContactWay = G_objService.SB_MyTrim(rsTemp.Fields("WMSContactWay").Value)
        strFAX = G_objService.SB_MyTrim(rsTemp.Fields("FAX").Value)
        lWMSSumCapacity = G_objService.SB_MyVal(rsTemp.Fields("WMSSumCapacity").Value)
        ' SB_MyVal's result is stored into a Decimal field through the implicit conversion Option
        ' Strict Off allows; lOtherSKURatio below works the same way.
        lSaturationRatio = G_objService.SB_MyVal(rsTemp.Fields("SaturationRatio").Value)
        strAvgShipments = G_objService.SB_MyTrim(rsTemp.Fields("AvgShipments").Value)
        lTransferMode = G_objService.SB_MyVal(rsTemp.Fields("TransferMode").Value)
        strOtherSKU = G_objService.SB_MyTrim(rsTemp.Fields("OtherSKU").Value)
        lOtherSKURatio = G_objService.SB_MyVal(rsTemp.Fields("OtherSKURatio").Value)
        strLocationManage = G_objService.SB_MyTrim(rsTemp.Fields("LocationManage").Value)
        strPlanningLate = G_objService.SB_MyTrim(rsTemp.Fields("PlanningLate").Value)
        strGoodsPladge = G_objService.SB_MyTrim(rsTemp.Fields("GoodsPladge").Value)
        lSafetyManage = G_objService.SB_MyVal(rsTemp.Fields("SafetyManage").Value)
        lDangerUnit = G_objService.SB_MyVal(rsTemp.Fields("DangerUnit").Value)
        lSafetyState = G_objService.SB_MyVal(rsTemp.Fields("SafetyState").Value)
        strPartnerMain = G_objService.SB_MyTrim(rsTemp.Fields("PartnerMain").Value)
        lPicture = G_objService.SB_MyVal(rsTemp.Fields("Picture").Value)
        lLocationWMS = G_objService.SB_MyVal(rsTemp.Fields("LocationWMS").Value)
        strQQ = G_objService.SB_MyTrim(rsTemp.Fields("QQ").Value)
        rsTemp.Close()


        Return LoadDataFromDB
L0:
        ' rsTemp is Nothing when the SELECT itself threw, so it is tested before the state check
        ' and Close.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column from the fields, keyed on lInventoryID. Strings
    ''' pass through SB_FormatSQLString inside single quotes, and dates are formatted yyyy-MM-dd
    ''' HH:mm:ss. The first integer columns are written bare, and from StkChangeFlag on they are
    ''' quoted. The SET list covers the same columns LoadDataFromDB reads, so adding a column means
    ''' editing both, plus GetInsertSQL.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSInventory Set "
        strSQL = strSQL & "InventoryCode='" & G_objService.SB_FormatSQLString(strInventoryCode) & "',"
        ' 24-hour clock with no fraction. A time of 2:05:09.250 PM is written as 14:05:09, so the
        ' stored value loses the 250 ms.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InventoryPersonNo='" & G_objService.SB_FormatSQLString(strInventoryPersonNo) & "',"
        strSQL = strSQL & "InventoryDate='" & Format(dtInventoryDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","

        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "InventoryType=" & lInventoryType & ","
        strSQL = strSQL & "InventoryBarCode='" & G_objService.SB_FormatSQLString(strInventoryBarCode) & "',"
        ' From here on, integer and Decimal columns are written as quoted literals such as '0',
        ' leaving the conversion to the database; GetInsertSQL writes the same values unquoted.
        strSQL = strSQL & "StkChangeFlag='" & lStkChangeFlag & "',"
        strSQL = strSQL & "StkChangeDate='" & Format(dtStkChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkChangePersonNo='" & G_objService.SB_FormatSQLString(strStkChangePersonNo) & "',"
        strSQL = strSQL & "WMSAddress='" & G_objService.SB_FormatSQLString(strWMSAddress) & "',"
        strSQL = strSQL & "CooperationMode='" & lCooperationMode & "',"
        strSQL = strSQL & "StatusFlag='" & lStatusFlag & "',"
        strSQL = strSQL & "WHManager='" & G_objService.SB_FormatSQLString(strWHManager) & "',"
        strSQL = strSQL & "WMSCoPerson='" & G_objService.SB_FormatSQLString(strWMSCoPerson) & "',"
        strSQL = strSQL & "PersonPhone='" & G_objService.SB_FormatSQLString(strPersonPhone) & "',"
        strSQL = strSQL & "CurrentWH='" & G_objService.SB_FormatSQLString(strCurrentWH) & "',"
        strSQL = strSQL & "WHRating='" & G_objService.SB_FormatSQLString(strWHRating) & "',"
        strSQL = strSQL & "InvtyTime='" & Format(dtInvtyTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Department='" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        strSQL = strSQL & "InvtyPsn='" & G_objService.SB_FormatSQLString(strInvtyPsn) & "',"
        strSQL = strSQL & "PeerPsn='" & G_objService.SB_FormatSQLString(strPeerPsn) & "',"
        strSQL = strSQL & "InvtyMethod='" & lInvtyMethod & "',"
        strSQL = strSQL & "MainVarieties='" & G_objService.SB_FormatSQLString(strMainVarieties) & "',"
        strSQL = strSQL & "LMS='" & lLMS & "',"
        strSQL = strSQL & "InvtyType='" & lInvtyType & "',"
        strSQL = strSQL & "StorageCapacity='" & lStorageCapacity & "',"
        strSQL = strSQL & "CargoPlacement='" & lCargoPlacement & "',"
        strSQL = strSQL & "SiteCleanliness='" & lSiteCleanliness & "',"
        strSQL = strSQL & "CargoStackCard='" & lCargoStackCard & "',"
        strSQL = strSQL & "InOutRecord='" & lInOutRecord & "',"
        strSQL = strSQL & "Principal='" & G_objService.SB_FormatSQLString(strPrincipal) & "',"
        strSQL = strSQL & "Evaluation='" & lEvaluation & "',"
        strSQL = strSQL & "Problem='" & G_objService.SB_FormatSQLString(strProblem) & "',"
        strSQL = strSQL & "Suggest='" & G_objService.SB_FormatSQLString(strSuggest) & "',"
        strSQL = strSQL & "Rectify='" & G_objService.SB_FormatSQLString(strRectify) & "',"
        strSQL = strSQL & "ActualAddress='" & G_objService.SB_FormatSQLString(strActualAddress) & "',"
        strSQL = strSQL & "ItemName='" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "ViewMetrics='" & G_objService.SB_FormatSQLString(strViewMetrics) & "',"
        strSQL = strSQL & "UpstreamCustomer='" & G_objService.SB_FormatSQLString(strUpstreamCustomer) & "',"
        strSQL = strSQL & "InventoryQuantity='" & lInventoryQuantity & "',"
        strSQL = strSQL & "WMSContactWay='" & G_objService.SB_FormatSQLString(strWMSContactWay) & "',"
        strSQL = strSQL & "FAX='" & G_objService.SB_FormatSQLString(strFAX) & "',"
        strSQL = strSQL & "WMSSumCapacity='" & lWMSSumCapacity & "',"
        strSQL = strSQL & "SaturationRatio='" & lSaturationRatio & "',"
        strSQL = strSQL & "AvgShipments='" & G_objService.SB_FormatSQLString(strAvgShipments) & "',"
        strSQL = strSQL & "TransferMode='" & lTransferMode & "',"
        strSQL = strSQL & "OtherSKU='" & G_objService.SB_FormatSQLString(strOtherSKU) & "',"
        strSQL = strSQL & "OtherSKURatio='" & lOtherSKURatio & "',"
        strSQL = strSQL & "LocationManage='" & G_objService.SB_FormatSQLString(strLocationManage) & "',"
        strSQL = strSQL & "PlanningLate='" & G_objService.SB_FormatSQLString(strPlanningLate) & "',"
        strSQL = strSQL & "GoodsPladge='" & G_objService.SB_FormatSQLString(strGoodsPladge) & "',"
        strSQL = strSQL & "SafetyManage='" & lSafetyManage & "',"
        strSQL = strSQL & "DangerUnit='" & lDangerUnit & "',"
        strSQL = strSQL & "SafetyState='" & lSafetyState & "',"
        strSQL = strSQL & "PartnerMain='" & G_objService.SB_FormatSQLString(strPartnerMain) & "',"
        strSQL = strSQL & "Picture='" & lPicture & "',"
        strSQL = strSQL & "LocationWMS='" & lLocationWMS & "',"
        ' The final column has no trailing comma before the WHERE clause, so a new column line
        ' must go above this one and end with a comma.
        strSQL = strSQL & "QQ='" & G_objService.SB_FormatSQLString(strQQ) & "'"
        ' With lInventoryID at -1 the statement matches no row, which is why SaveToDB only builds
        ' it in the Change state.
        strSQL = strSQL & " Where InventoryID=" & lInventoryID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT naming every column except the key, followed by a VALUES list in the same
    ''' order. lInventoryID is left out so the database supplies it, and SaveToDB reads it back
    ''' through DB_GetInsertID. Column lines and value lines are paired only by position, so adding
    ''' a column needs a line in both halves at matching places.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSInventory ("
        strSQL = strSQL & "InventoryCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InventoryPersonNo,"
        strSQL = strSQL & "InventoryDate,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "DepartmentNo,"

        strSQL = strSQL & "Note,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "InventoryType,"
        strSQL = strSQL & "InventoryBarCode,"
        strSQL = strSQL & "StkChangeFlag,"
        strSQL = strSQL & "StkChangeDate,"
        strSQL = strSQL & "StkChangePersonNo,"
        strSQL = strSQL & "WMSAddress,"
        strSQL = strSQL & "CooperationMode,"
        strSQL = strSQL & "StatusFlag,"
        strSQL = strSQL & "WHManager,"
        strSQL = strSQL & "WMSCoPerson,"
        strSQL = strSQL & "PersonPhone,"
        strSQL = strSQL & "CurrentWH,"
        strSQL = strSQL & "WHRating,"
        strSQL = strSQL & "InvtyTime,"
        strSQL = strSQL & "Department,"
        strSQL = strSQL & "InvtyPsn,"
        strSQL = strSQL & "PeerPsn,"
        strSQL = strSQL & "InvtyMethod,"
        strSQL = strSQL & "MainVarieties,"
        strSQL = strSQL & "LMS,"
        strSQL = strSQL & "InvtyType,"
        strSQL = strSQL & "StorageCapacity,"
        strSQL = strSQL & "CargoPlacement,"
        strSQL = strSQL & "SiteCleanliness,"
        strSQL = strSQL & "CargoStackCard,"
        strSQL = strSQL & "InOutRecord,"
        strSQL = strSQL & "Principal,"
        strSQL = strSQL & "Evaluation,"
        strSQL = strSQL & "Problem,"
        strSQL = strSQL & "Suggest,"
        strSQL = strSQL & "Rectify,"
        strSQL = strSQL & "ActualAddress,"
        strSQL = strSQL & "ItemName,"
        strSQL = strSQL & "ViewMetrics,"
        strSQL = strSQL & "UpstreamCustomer,"
        strSQL = strSQL & "InventoryQuantity,"
        strSQL = strSQL & "WMSContactWay,"
        strSQL = strSQL & "FAX,"
        strSQL = strSQL & "WMSSumCapacity,"
        strSQL = strSQL & "SaturationRatio,"
        strSQL = strSQL & "AvgShipments,"
        strSQL = strSQL & "TransferMode,"
        strSQL = strSQL & "OtherSKU,"
        strSQL = strSQL & "OtherSKURatio,"
        strSQL = strSQL & "LocationManage,"
        strSQL = strSQL & "PlanningLate,"
        strSQL = strSQL & "GoodsPladge,"
        strSQL = strSQL & "SafetyManage,"
        strSQL = strSQL & "DangerUnit,"
        strSQL = strSQL & "SafetyState,"
        strSQL = strSQL & "PartnerMain,"
        strSQL = strSQL & "Picture,"
        strSQL = strSQL & "LocationWMS,"
        strSQL = strSQL & "QQ"
        ' Values begin here, and each line must match the column at the same position in the list
        ' above.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtInventoryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        ' Integer values are concatenated unquoted throughout this list; for example lOverFlag 0
        ' contributes 0 followed by a comma.
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lInventoryType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryBarCode) & "',"
        strSQL = strSQL & lStkChangeFlag & ","
        strSQL = strSQL & "'" & Format(dtStkChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Reads through the StkChangePersonNo property, whose getter returns strStkChangePersonNo,
        ' so the inserted value is the field's.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(StkChangePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSAddress) & "',"
        strSQL = strSQL & lCooperationMode & ","
        strSQL = strSQL & lStatusFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWHManager) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSCoPerson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPersonPhone) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCurrentWH) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWHRating) & "',"
        strSQL = strSQL & "'" & Format(dtInvtyTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvtyPsn) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPeerPsn) & "',"
        strSQL = strSQL & lInvtyMethod & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainVarieties) & "',"
        strSQL = strSQL & lLMS & ","
        strSQL = strSQL & lInvtyType & ","
        strSQL = strSQL & lStorageCapacity & ","
        strSQL = strSQL & lCargoPlacement & ","
        strSQL = strSQL & lSiteCleanliness & ","
        strSQL = strSQL & lCargoStackCard & ","
        strSQL = strSQL & lInOutRecord & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrincipal) & "',"
        strSQL = strSQL & lEvaluation & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProblem) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSuggest) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRectify) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActualAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strViewMetrics) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpstreamCustomer) & "',"
        strSQL = strSQL & lInventoryQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSContactWay) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFAX) & "',"
        strSQL = strSQL & lWMSSumCapacity & ","
        ' The Decimal is written unquoted here, in the text VB's conversion produces, while
        ' GetUpdateSQL writes the same value in quotes.
        strSQL = strSQL & lSaturationRatio & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAvgShipments) & "',"
        strSQL = strSQL & lTransferMode & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherSKU) & "',"
        strSQL = strSQL & lOtherSKURatio & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationManage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPlanningLate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsPladge) & "',"
        strSQL = strSQL & lSafetyManage & ","
        strSQL = strSQL & lDangerUnit & ","
        strSQL = strSQL & lSafetyState & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPartnerMain) & "',"
        strSQL = strSQL & lPicture & ","
        strSQL = strSQL & lLocationWMS & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQQ) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets to an empty new record: ID -1, state New, strings empty, numbers 0, dates the
    ''' sentinel date, and the three linked main IDs -1. strErrorMsg is not reset. LoadFromDB and
    ''' Delete call it after failure or deletion, and the constructor calls it through
    ''' SetDefaultNew.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjectNew

        lInventoryID = -1

        strInventoryCode = ""
        ' The string literal becomes a Date through implicit conversion under Option Strict Off.
        ' Both SQL builders write this sentinel back as-is, so an unset date is stored as that
        ' value.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strInventoryPersonNo = ""
        dtInventoryDate = "1900-01-01"
        strCustomerNo = ""
        strDepartmentNo = ""
        strNote = ""
        strWareHouseNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        ' The linked main IDs default to -1 rather than 0, unlike the other integers in this
        ' reset.
        lInMainID = -1
        lOutMainID = -1
        lOutPreMainID = -1
        lInventoryType = 0
        strInventoryBarCode = ""
        lStkChangeFlag = 0
        dtStkChangeDate = "1900-01-01"
        strStkChangePersonNo = ""
        strWMSAddress = ""
        lCooperationMode = 0
        lStatusFlag = 0
        strWHManager = ""
        strWMSCoPerson = ""
        strPersonPhone = ""
        strCurrentWH = ""
        strWHRating = ""
        dtInvtyTime = "1900-01-01"
        strDepartment = ""
        strInvtyPsn = ""
        strPeerPsn = ""
        lInvtyMethod = 0
        strMainVarieties = ""
        lLMS = 0
        lInvtyType = 0
        lStorageCapacity = 0
        lCargoPlacement = 0
        lSiteCleanliness = 0
        lCargoStackCard = 0
        lInOutRecord = 0
        strPrincipal = ""
        lEvaluation = 0
        strProblem = ""
        strSuggest = ""
        strRectify = ""
        strActualAddress = ""
        strItemName = ""
        strViewMetrics = ""
        strUpstreamCustomer = ""
        lInventoryQuantity = 0
        strWMSContactWay = ""
        strFAX = ""
        lWMSSumCapacity = 0
        lSaturationRatio = 0
        strAvgShipments = ""
        lTransferMode = 0
        strOtherSKU = ""
        lOtherSKURatio = 0
        strLocationManage = ""
        strPlanningLate = ""
        strGoodsPladge = ""
        lSafetyManage = 0
        lDangerUnit = 0
        lSafetyState = 0
        strPartnerMain = ""
        lPicture = 0
        lLocationWMS = 0
        strQQ = ""

    End Sub

    ''' <summary>
    ''' Only delegates to ClearData, so a new object gets exactly the defaults of a reset.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Origin moves to Change. New stays New so an unsaved record is still inserted, and None
    ''' and Change stay as they are. Example: load (Origin), set Note (Change), SaveToDB (UPDATE,
    ''' back to Origin).
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjectNone
            Case SysObjStatusConstants.ObjectNew
            Case SysObjStatusConstants.ObjectOrigin
                lObjStatus = SysObjStatusConstants.ObjectChange
            Case SysObjStatusConstants.ObjectChange
        End Select
    End Sub

    ''' <summary>
    ''' Checks a deletion before Delete runs. It rejects keys of 0 or below, and it confirms lKey
    ''' exists by loading it unless this object already holds that row unchanged. It then reads
    ''' OverFlag afresh from the table and refuses a finished count. Loading replaces this object's
    ''' fields with row lKey, and a failed load clears them.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim rsMyDtl As ADODB.Recordset
        If lKey <= 0 Then
            strErrorMsg = "lInventoryID错误!"
            Return False
        End If

        If Not (lObjStatus = SysObjStatusConstants.ObjectOrigin And lKey = lInventoryID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lInventoryID装载数据错误!"
                Return False
            End If
        End If

        ' OverFlag is read from the table rather than the field, so a close written since this
        ' object loaded, such as by MakeInventOver on another instance, still blocks the delete.
        rsMyDtl = G_objService.DB_ExecSelectSQL("Select OverFlag from WMSInventory Where InventoryID=" & lKey, False)
        ' OverFlag of 1 or more blocks deletion; 0 or below lets Delete go on to remove the rows.
        If Not rsMyDtl.EOF And rsMyDtl.Fields("OverFlag").Value > 0 Then
            rsMyDtl.Close()
            strErrorMsg = "此盘点已完成,不可删除!!"
            Return False
        End If

        rsMyDtl.Close()
        Return True
    End Function


    ''' <summary>
    ''' Fills InventoryCode and InventoryBarCode from FL_GenerateFlowNo only when they are blank,
    ''' using the series code passed in each call. Codes set by the caller or carried over by
    ''' CopyFromDB are kept. SaveToDB calls it only for New objects, so an update never renumbers a
    ''' record.
    ''' </summary>
    Private Sub SubSetFlowNo()

        If strInventoryCode.Length = 0 Then
            strInventoryCode = G_objService.FL_GenerateFlowNo(1004, "")
        End If

        If strInventoryBarCode.Length = 0 Then
            strInventoryBarCode = G_objService.FL_GenerateFlowNo(1009, "")
        End If
    End Sub

    Public Sub CheckTotal()

    End Sub

    ''' <summary>
    ''' Adds one pallet to count lInventID and, if asked, all its pallet lines and their item lines.
    ''' SubMakeInvePallet returns the existing count pallet or creates one. Only for a positive ID
    ''' are the pallet's WMSPalletDtl rows walked, each passed to MakeInventPalletDtl with the same
    ''' location and flags. It returns the count pallet ID or -1, and failures of single lines do
    ''' not change that result.
    ''' </summary>
    Public Function MakeInventPallet(ByVal lFromType As Integer, ByVal lInventID As Integer, ByVal lPalletID As Integer, ByVal bMakePltDtl As Boolean, ByVal bMakeItemDtl As Boolean, ByVal strRealLocationNo As String) As Integer
        Dim lInventPalletID As Integer
        Dim rsPltDtl As ADODB.Recordset
        Dim strSQL As String

        ' Real quantity 0 and op type 0 are passed; within this class only MakeMovePalletDtl
        ' passes op type 1.
        lInventPalletID = SubMakeInvePallet(lFromType, lInventID, lPalletID, strRealLocationNo, 0, 0)

        If lInventPalletID > 0 Then
            If bMakePltDtl Then
                '生成库存托盘明细
                strSQL = "Select PalletDtlID From WMSPalletDtl Where PalletID=" & lPalletID
                rsPltDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' Each line call looks up the same count pallet again and finds it, so no
                ' duplicate pallet row appears. With a non-empty location, each call also rewrites
                ' that pallet's real location.
                While Not rsPltDtl.EOF
                    MakeInventPalletDtl(lFromType, lInventID, G_objService.SB_MyVal(rsPltDtl.Fields("PalletDtlID").Value), bMakeItemDtl, strRealLocationNo)
                    rsPltDtl.MoveNext()
                End While
            End If
        End If

        MakeInventPallet = lInventPalletID
    End Function

    ''' <summary>
    ''' Adds one pallet line to a count, creating its count pallet first if needed. The steps are:
    ''' find the line's pallet, get or make the count pallet, take the location from that pallet
    ''' when none is given, get or make the count line, then optionally add every WMSInItemDtl item
    ''' tied to the line. It returns the count line ID. If the count pallet fails it returns -1 with
    ''' a message; if the line itself fails it returns -1 without one.
    ''' </summary>
    Public Function MakeInventPalletDtl(ByVal lFromType As Integer, ByVal lInventID As Integer, ByVal lPalletDtlID As Integer,
                                        ByVal bMakeItemDtl As Boolean, ByVal strRealLocationNo As String) As Integer
        Dim lInventPalletID As Integer
        Dim lInventPltDtlID As Integer
        Dim rsPltDtl As ADODB.Recordset
        Dim objPallet As WMSInventoryPallet
        Dim strSQL As String

        strSQL = "Select PalletID from WMSPalletDtl Where PalletDtlID=" & lPalletDtlID
        rsPltDtl = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' The first row is read directly, so lPalletDtlID must exist in WMSPalletDtl.
        lInventPalletID = SubMakeInvePallet(lFromType, lInventID, G_objService.SB_MyVal(rsPltDtl.Fields("PalletID").Value), strRealLocationNo, 0, 0)

        If lInventPalletID > 0 Then
            ' A blank location means using the one stored on the count pallet, so the line starts
            ' at its pallet's recorded real location.
            If strRealLocationNo.Length = 0 Then
                objPallet = New WMSInventoryPallet
                objPallet.SetService(G_objService)
                If objPallet.LoadFromDB(lInventPalletID) Then strRealLocationNo = objPallet.PltRealLoctionNo
            End If

            ' With bCopyQty False, the line's real quantity is prefilled only when the system
            ' value SubMakeInvePalletDtl reads is above 0.
            lInventPltDtlID = SubMakeInvePalletDtl(lFromType, lInventID, lInventPalletID, lPalletDtlID, strRealLocationNo, False)

            If lInventPltDtlID > 0 Then
                If bMakeItemDtl Then
                    '生成库存托盘物料明细
                    strSQL = "Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lPalletDtlID
                    rsPltDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
                    While Not rsPltDtl.EOF
                        ' The known count pallet and line IDs are passed, so MakeInventInItemDtl
                        ' skips its own pallet lookup.
                        MakeInventInItemDtl(lFromType, lInventID, lInventPalletID, lInventPltDtlID, G_objService.SB_MyVal(rsPltDtl.Fields("ItemDtlID").Value))
                        rsPltDtl.MoveNext()
                    End While
                End If
            End If

            MakeInventPalletDtl = lInventPltDtlID
        Else
            strErrorMsg = "产生盘点托盘信息错误!"
            MakeInventPalletDtl = -1
        End If
    End Function

    ''' <summary>
    ''' Undoes a scanned result on one count line. Only lines with CheckFlag 1 are reset: flag 0,
    ''' check date back to the sentinel, checker, error text and type, real location and real
    ''' quantity cleared, then saved. Any other flag value returns False with a not-scanned message,
    ''' and a load failure returns False with a load message. Otherwise the result is SaveToDB's.
    ''' </summary>
    Public Function MakeInventPalletDtlCancel(ByVal lInvenPalletDtlID As Integer) As Boolean
        Dim bResult As Boolean
        Dim objInventoryPalletDtl As WMSInventoryPalletDtl

        objInventoryPalletDtl = New WMSInventoryPalletDtl
        objInventoryPalletDtl.SetService(G_objService)

        If objInventoryPalletDtl.LoadFromDB(lInvenPalletDtlID) = True Then
            If objInventoryPalletDtl.CheckFlag = 1 Then
                objInventoryPalletDtl.CheckFlag = 0
                objInventoryPalletDtl.CheckDate = "1900-01-01"
                objInventoryPalletDtl.CheckPerSonNo = ""
                objInventoryPalletDtl.PltDtlError = ""
                objInventoryPalletDtl.PltDtlErrorType = 0
                objInventoryPalletDtl.PltDtlRealLoctionNo = ""
                objInventoryPalletDtl.PltDtlRealQty = 0
                bResult = objInventoryPalletDtl.SaveToDB
            Else
                strErrorMsg = "未手持机扫描，不可操作!"
                bResult = False
            End If
        Else
            strErrorMsg = "装载盘点数据错误!"
            bResult = False
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Adds one item line to a count. When the count pallet ID is below 1, it looks up the item's
    ''' pallet and pallet line in WMSInItemDtl, gets or makes the count pallet, and makes the count
    ''' line too if that ID is also below 1. A pallet ID given without a line ID passes the line ID
    ''' on as given. Example: (t, c, 0, 0, 55) resolves item 55's pallet and line first, while (t,
    ''' c, 8, 20, 55) goes straight to the item row.
    ''' </summary>
    Public Function MakeInventInItemDtl(ByVal lFromType As Integer, ByVal lInventID As Integer, ByVal lInventPalletID As Integer, ByVal lInventPalletDtlID As Integer, ByVal lInItemDtlID As Integer) As Integer
        Dim lResult As Integer
        Dim rsItemDtlPalVerify As ADODB.Recordset
        Dim strSQL As String = ""

        If lInventPalletID < 1 Then
            strSQL = "Select PalletID,PalletDtlID from WMSInItemDtl Where ItemDtlID=" & lInItemDtlID
            rsItemDtlPalVerify = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' An empty location, zero quantity and op type 0 mean an existing count pallet keeps
            ' its recorded location.
            lInventPalletID = SubMakeInvePallet(lFromType, lInventID, G_objService.SB_MyVal(rsItemDtlPalVerify.Fields("PalletID").Value), "", 0, 0)

            If lInventPalletDtlID < 1 Then
                lInventPalletDtlID = SubMakeInvePalletDtl(lFromType, lInventID, lInventPalletID, G_objService.SB_MyVal(rsItemDtlPalVerify.Fields("PalletDtlID").Value), "", False)
            End If
        End If

        lResult = SubMakeInveItemDtl(lFromType, lInventID, lInventPalletID, lInventPalletDtlID, lInItemDtlID)

        Return lResult

    End Function

    ''' <summary>
    ''' Gets or creates the count pallet for a (count, pallet) pair. If none exists it copies
    ''' location, barcode and pallet ID from WMSPallet, sets the remaining quantity, stores the
    ''' given real location, quantity, source type and op type, stamps Now and LG_GetParaStr(101) as
    ''' maker, and saves. It returns the new ID, or -1 if the pallet load or the save fails. If one
    ''' exists it returns that ID, first overwriting its real location when a non-empty one is
    ''' given.
    ''' </summary>
    Private Function SubMakeInvePallet(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lPalletID As Integer, ByVal strRealLocationNo As String, ByVal dRealQty As Decimal, ByVal lOpType As Integer) As Integer
        Dim rsPallet As ADODB.Recordset
        Dim strSQL As String
        Dim objInventPallet As New WMSInventoryPallet
        Dim objPallet As WMSPallet

        objInventPallet.SetService(G_objService)

        ' The pair InventoryID and PalletID identifies the count pallet, which is how repeated
        ' calls find the earlier row instead of adding another; only the first match is used.
        strSQL = "Select InventoryPalletID from WMSInventoryPallet Where InventoryID=" & lInvenID & " And PalletID=" & lPalletID
        rsPallet = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsPallet.EOF Then      '未生成盘点托盘
            objPallet = New WMSPallet
            objPallet.SetService(G_objService)
            If objPallet.LoadFromDB(lPalletID) = True Then
                objInventPallet.InventoryID = lInvenID
                objInventPallet.MakingDate = Now
                objInventPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)

                objInventPallet.LocationNo = objPallet.LocationNo
                objInventPallet.PalletBarCode = objPallet.PalletBarCode

                objInventPallet.PalletID = objPallet.PalletID
                ' Remaining quantity is pieces minus shipped pieces; for example a PalletPcsQty of
                ' 40 and an OutPcsQty of 15 give 25.
                objInventPallet.PalletRestQty = objPallet.PalletPcsQty - objPallet.OutPcsQty
                objInventPallet.PltRealLoctionNo = strRealLocationNo
                objInventPallet.PltRealQty = dRealQty

                objInventPallet.PltFromType = lFromType
                objInventPallet.PltOpType = lOpType

                If objInventPallet.SaveToDB Then
                    SubMakeInvePallet = objInventPallet.InventoryPalletID
                Else
                    SubMakeInvePallet = -1
                End If
            Else
                SubMakeInvePallet = -1
            End If
        Else
            If strRealLocationNo.Length > 0 Then        '盘移可实时更新位置信息
                ' The existing ID below is returned whatever the outcome of this load and save.
                objInventPallet.LoadFromDB(G_objService.SB_MyVal(rsPallet.Fields("InventoryPalletID").Value))
                objInventPallet.PltRealLoctionNo = strRealLocationNo
                objInventPallet.SaveToDB()
            End If
            SubMakeInvePallet = G_objService.SB_MyVal(rsPallet.Fields("InventoryPalletID").Value)
        End If

    End Function

    ''' <summary>
    ''' Gets or creates the count line for a (count, pallet line) pair. A new line gets the
    ''' remaining quantity PalletInCount minus OutPcsQty, the real location (taken from the count
    ''' pallet when blank) and the source type. Its real quantity is prefilled with the remaining
    ''' quantity when DB_GetSystemValue(22010) is above 0 or bCopyQty is True. It returns the new or
    ''' existing ID, or -1 when the pallet line load or the save fails.
    ''' </summary>
    Private Function SubMakeInvePalletDtl(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lInvenPalletID As Integer, ByVal lPalletDtlID As Integer, ByVal strRealLocationNo As String, ByVal bCopyQty As Boolean) As Integer
        Dim rsPalletDtl As ADODB.Recordset
        Dim strSQL As String
        Dim objInventPalletDtl As WMSInventoryPalletDtl
        Dim objPalletDtl As WMSPalletDtl
        Dim objInventoryPallet As WMSInventoryPallet

        ' The match is on count and source pallet line only; the count pallet ID is not part of
        ' the lookup.
        strSQL = "Select InventoryPalletDtlID from WMSInventoryPalletDtl Where InventoryID=" & lInvenID & " And PalletDtlID=" & lPalletDtlID
        rsPalletDtl = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsPalletDtl.EOF Then      '未生成盘点托盘
            objPalletDtl = New WMSPalletDtl
            objInventPalletDtl = New WMSInventoryPalletDtl
            objPalletDtl.SetService(G_objService)
            objInventPalletDtl.SetService(G_objService)

            '应由上个调度调入，但为了保证顺序 将此处位置信息设置到与调入列表相同，不重复查询数据库 PltRealLoctionNo
            If strRealLocationNo.Length = 0 Then
                objInventoryPallet = New WMSInventoryPallet
                objInventoryPallet.SetService(G_objService)
                If objInventoryPallet.LoadFromDB(lInvenPalletID) Then strRealLocationNo = objInventoryPallet.PltRealLoctionNo
            End If

            If objPalletDtl.LoadFromDB(lPalletDtlID) = True Then
                objInventPalletDtl.InventoryID = lInvenID
                objInventPalletDtl.InventoryPalletID = lInvenPalletID
                objInventPalletDtl.PalletDtlID = lPalletDtlID
                objInventPalletDtl.MakingDate = Now
                objInventPalletDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objInventPalletDtl.PalletDtlRestQty = objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty
                objInventPalletDtl.PltDtlRealLoctionNo = strRealLocationNo
                ' Example: PalletInCount 30 and OutPcsQty 12 give a remaining quantity of 18. With
                ' the setting above 0, PltDtlRealQty also becomes 18, so MakeInventCheck will find
                ' the quantity matching.
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(22010)) > 0 Then objInventPalletDtl.PltDtlRealQty = objInventPalletDtl.PalletDtlRestQty
                ' Within this class only MakeMovePalletDtl passes True, so a moved line always
                ' starts with its full remaining quantity, whatever the system setting.
                If bCopyQty Then
                    objInventPalletDtl.PltDtlRealQty = objInventPalletDtl.PalletDtlRestQty
                End If
                objInventPalletDtl.PltDtlFromType = lFromType

                If objInventPalletDtl.SaveToDB Then
                    SubMakeInvePalletDtl = objInventPalletDtl.InventoryPalletDtlID
                Else
                    SubMakeInvePalletDtl = -1
                End If
            Else
                SubMakeInvePalletDtl = -1
            End If
        Else
            ' An existing line is returned untouched even when a new real location is supplied;
            ' unlike SubMakeInvePallet, no location update happens here.
            SubMakeInvePalletDtl = G_objService.SB_MyVal(rsPalletDtl.Fields("InventoryPalletDtlID").Value)
        End If

    End Function

    ''' <summary>
    ''' Gets or creates the count item row for a (count, incoming item line) pair. A new row records
    ''' the count, count pallet and count line IDs, the source item line, Now, the maker and the
    ''' source type, and it is saved only after the WMSInItemDtl row loads. It returns the new or
    ''' existing ID, or -1. An existing row keeps its pallet links even if different IDs are passed.
    ''' </summary>
    Private Function SubMakeInveItemDtl(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lInvenPalletID As Integer, ByVal lInvenPalletDtlID As Integer, ByVal lInItemDtlID As Integer) As Integer
        Dim rsInItemDtl As ADODB.Recordset
        Dim strSQL As String
        Dim objInItemDtl As WMSInItemDtl
        Dim objInventoryItemDtl As WMSInventoryItemDtl


        ' Lookup by count and source item line, so calling twice for the same item returns the
        ' first row.
        strSQL = "Select InventoryItemDtlID from WMSInventoryItemDtl Where InventoryID=" & lInvenID & " And InItemDtlID=" & lInItemDtlID
        rsInItemDtl = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsInItemDtl.EOF Then
            objInItemDtl = New WMSInItemDtl
            objInventoryItemDtl = New WMSInventoryItemDtl
            objInItemDtl.SetService(G_objService)
            objInventoryItemDtl.SetService(G_objService)

            If objInItemDtl.LoadFromDB(lInItemDtlID) = True Then
                objInventoryItemDtl.InventoryID = lInvenID '盘点记录ID
                objInventoryItemDtl.InventoryPalletID = lInvenPalletID
                objInventoryItemDtl.InventoryPalletDtlID = lInvenPalletDtlID
                objInventoryItemDtl.InItemDtlID = lInItemDtlID
                objInventoryItemDtl.MakingDate = Now '制作日期
                objInventoryItemDtl.MakingPersonNo = G_objService.LG_GetParaStr(101) '制作人编号
                objInventoryItemDtl.InItemDtlFromType = lFromType

                If objInventoryItemDtl.SaveToDB Then
                    SubMakeInveItemDtl = objInventoryItemDtl.InventoryItemDtlID
                Else
                    SubMakeInveItemDtl = -1
                End If
            Else
                SubMakeInveItemDtl = -1
            End If
        Else
            SubMakeInveItemDtl = G_objService.SB_MyVal(rsInItemDtl.Fields("InventoryItemDtlID").Value)
        End If

    End Function

    ''' <summary>
    ''' Sorts every pallet line of count lMyInventID into a PltDtlErrorType code, clearing the error
    ''' text along the way. First all codes reset to 0. Then one batch runs in order: 10 for equal
    ''' quantity and a real location equal to the pallet's LocationNo, 1 for more than remaining, 2
    ''' for less, and 3 for lines still at 0 whose location differs. Example: remaining 18 gives 10
    ''' for real 18 in place, 1 for 20, 2 for 15 elsewhere, and 3 for 18 elsewhere. The return value
    ''' is True in all cases.
    ''' </summary>
    Public Function MakeInventCheck(ByVal lMyInventID As Integer, ByVal lOpType As Integer) As Boolean
        Dim strSQL As String

        ' Run on its own first so lines matching no rule end at 0, and so rule 3 can rely on
        ' PltDtlErrorType=0 to mean neither quantity rule nor rule 10 applied.
        strSQL = "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=0 Where InventoryID=" & lMyInventID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        strSQL = "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=10 From WMSInventoryPalletDtl,WMSInventoryPallet Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID And PltDtlRealQty=PalletDtlRestQty" &
                 " And PltDtlRealLoctionNo=WMSInventoryPallet.LocationNo And WMSInventoryPalletDtl.InventoryID=" & lMyInventID & ";"

        ' Quantity codes ignore location, so a line that is both short and in the wrong place gets
        ' 2, not 3.
        strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=1 Where PltDtlRealQty>PalletDtlRestQty" &
                 " And InventoryID=" & lMyInventID & ";"

        strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=2 Where PalletDtlRestQty>PltDtlRealQty" &
                 " And InventoryID=" & lMyInventID & ";"

        ' The != test skips lines whose real or recorded location is NULL, so such lines can stay
        ' at 0.
        strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=3 From WMSInventoryPalletDtl,WMSInventoryPallet Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID And PltDtlErrorType=0" &
                 " And PltDtlRealLoctionNo!=WMSInventoryPallet.LocationNo And WMSInventoryPalletDtl.InventoryID=" & lMyInventID & ";"


        G_objService.DB_ExecUpdateSQL(strSQL, False)

        MakeInventCheck = True
    End Function

    ''' <summary>
    ''' Closes a count. It loads the count into a separate WMSInventory, so this object's fields are
    ''' untouched, and refuses if OverFlag is already above 0. It then re-runs MakeInventCheck,
    ''' writes a log entry, and sets OverFlag 1, the server's GetDate() and the LG_GetParaStr(101)
    ''' value in one UPDATE. It returns that UPDATE's result. A load failure returns False with a
    ''' message; the helper object's own error text is not copied here.
    ''' </summary>
    Public Function MakeInventOver(ByVal lMyInventID As Integer) As Boolean
        Dim strSQL As String
        Dim objInventory As WMSInventory = New WMSInventory
        objInventory.SetService(G_objService)

        If objInventory.LoadFromDB(lMyInventID) Then
            If objInventory.OverFlag > 0 Then
                strErrorMsg = "盘点已完成，不可操作!"
                Return False
            End If
            '改变全部明细的状态
            Call MakeInventCheck(lMyInventID, 0)
            ' The log entry is written before the UPDATE, so it is recorded even if the close
            ' itself then fails.
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, "盘点完成", -1, -1, -1, -1, -1, -1, lMyInventID, -1, -1, -1, -1, "", "", "")
            strSQL = "Update WMSInventory Set OverFlag=1,OverDate=GetDate(),OverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where InventoryID=" & lMyInventID
            Return G_objService.DB_ExecUpdateSQL(strSQL, False)
        Else
            strErrorMsg = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reopens a finished count. It refuses when OverFlag is below 1, logs, then resets OverFlag to
    ''' 0, OverDate to the sentinel date and OverPersonNo to empty. The discrepancy codes
    ''' MakeInventCheck wrote stay as they were until the next check or close.
    ''' </summary>
    Public Function MakeInventOverCancel(ByVal lMyInventID As Integer) As Boolean
        Dim strSQL As String
        Dim objInventory As WMSInventory = New WMSInventory
        objInventory.SetService(G_objService)

        If objInventory.LoadFromDB(lMyInventID) Then
            If objInventory.OverFlag < 1 Then
                strErrorMsg = "盘点未完成，不可取消!"
                Return False
            End If
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, "盘点取消", -1, -1, -1, -1, -1, -1, lMyInventID, -1, -1, -1, -1, "", "", "")
            strSQL = "Update WMSInventory Set OverFlag=0,OverDate='1900-01-01',OverPersonNo='' Where InventoryID=" & lMyInventID
            Return G_objService.DB_ExecUpdateSQL(strSQL, False)
        Else
            strErrorMsg = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Records a whole-pallet move in count lInventID by getting or creating the count pallet with
    ''' source type 0 and op type 0, storing or updating its real location. It returns that ID or
    ''' -1. Op type 0 is what MakeMovePalletDtl refuses to add single lines to.
    ''' </summary>
    Public Function MakeMovePallet(ByVal lInventID As Integer, ByVal lPalletID As Integer, ByVal strRealLocationNo As String) As Integer
        Dim lInvenPalletID As Integer
        lInvenPalletID = SubMakeInvePallet(0, lInventID, lPalletID, strRealLocationNo, 0, 0)
        Return lInvenPalletID
    End Function

    ''' <summary>
    ''' Records a move of one pallet line. If the count already has a pallet for this line's pallet
    ''' with op type 0, it returns -1 with a message. Otherwise it reuses that count pallet or
    ''' creates one with op type 1, fills the location from the count pallet when blank, and makes
    ''' the count line with bCopyQty True so the real quantity equals the remaining quantity. It
    ''' returns the count line ID or -1.
    ''' </summary>
    Public Function MakeMovePalletDtl(ByVal lInventID As Integer, ByVal lPalletDtlID As Integer, ByVal strRealLocationNo As String) As Integer
        Dim lInvenPalletID As Integer = -1
        Dim lInvenPalletDtlID As Integer
        Dim rsPalletDtl As ADODB.Recordset
        Dim strSQL As String
        Dim objInventoryPallet As WMSInventoryPallet
        strSQL = "Select InventoryPalletID,WMSPalletDtl.PalletID,WMSInventoryPallet.PltOpType from WMSInventoryPallet,WMSPalletDtl Where WMSInventoryPallet.PalletID=WMSPalletDtl.PalletID And InventoryID=" & lInventID & " And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
        rsPalletDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF means the count has no pallet yet for this line's pallet; lInvenPalletID stays -1
        ' and one is made below.
        If Not rsPalletDtl.EOF Then
            If G_objService.SB_MyVal(rsPalletDtl.Fields("PltOpType").Value) = 0 Then
                strErrorMsg = "此托盘已有整托移位，不可重复操作!"
                Return -1
            End If
            lInvenPalletID = G_objService.SB_MyVal(rsPalletDtl.Fields("InventoryPalletID").Value)
        End If

        If lInvenPalletID < 1 Then
            ' Parameterised lookup; the first row is read directly, so the line must exist in
            ' WMSPalletDtl.
            rsPalletDtl = SubParaSQL(G_objService, "Select PalletID from WMSPalletDtl Where PalletDtlID=?", lPalletDtlID)
            ' Op type 1 marks a pallet created by a line move, which lets further line moves on
            ' the same pallet pass the check above.
            lInvenPalletID = SubMakeInvePallet(0, lInventID, G_objService.SB_MyVal(rsPalletDtl.Fields("PalletID").Value), strRealLocationNo, 0, 1)
        End If
        If lInvenPalletID > 0 Then
            If strRealLocationNo.Length = 0 Then
                objInventoryPallet = New WMSInventoryPallet
                objInventoryPallet.SetService(G_objService)
                If objInventoryPallet.LoadFromDB(lInvenPalletID) Then strRealLocationNo = objInventoryPallet.PltRealLoctionNo
            End If

            ' An existing count line is returned as it is, so moving the same line twice keeps the
            ' location from the first move.
            lInvenPalletDtlID = SubMakeInvePalletDtl(0, lInventID, lInvenPalletID, lPalletDtlID, strRealLocationNo, True)
        Else
            strErrorMsg = "产生移位托盘明细信息错误!"
            lInvenPalletDtlID = -1
        End If

        Return lInvenPalletDtlID
    End Function

End Class
