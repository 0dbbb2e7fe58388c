' Represents one container-bill row of table SvcConBill as private fields, and loads, inserts,
' updates and deletes it through the service object stored by SetService. Each property setter
' that stores a different value calls ChangeObjStatus, so an object read by LoadFromDB becomes
' Changed, and SaveToDB uses that status to choose between an INSERT, an UPDATE or no write.
' Saving and deleting also keep related data in step: an order-container record when system value
' 165 is non-zero, numbered stored-procedure calls, a profit record, a container-detail row and,
' on request, a truck car-detail row. Helper functions rebuild or add container-detail rows for
' house bills and recompute the container totals from those rows. SetService must succeed with a
' connected service before any database method runs, because every query goes through
' g_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.BasicConst
Imports CalvoBex.ModCargo
Imports CalvoBex.SysConst

Public Class SvcConBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that drives SaveToDB: Default means the row is not yet inserted, Load means
    ''' the fields match the database, and Chgd means a setter changed a field after the load.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths set a local message here and then jump to a handler, which appends
    ''' ErrorToString(), so the text reads as that message followed by the runtime error
    ''' description.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. -1 means no database row; ClearData and CopyFromDB set it to -1.
    ''' </summary>
    Private lConBillID As Integer
    Private lOrderBillID As Integer
    Private strContainerTypeNo As String
    Private strContainerCode As String
    Private strSealCode As String
    ''' <summary>
    ''' Like the other dates except the EDI date, this holds 1900-01-01 after ClearData, and that
    ''' value is written as a literal on insert.
    ''' </summary>
    Private dtPackingDate As Date
    Private strTruckCode As String
    Private lTotalQty As Integer
    Private cTotalWt As Decimal
    Private cTotalVol As Decimal
    Private cConWt As Decimal
    Private strConBillNote As String
    Private lHBillID As Integer
    Private strVessleCode As String
    Private strCustomCode As String
    Private lFullEmptyFlag As Integer
    Private strConObjNo As String
    Private strEIRCode As String
    Private lConTruckType As Integer
    Private lTruckBillID As Integer
    Private strLoadingAddress As String
    Private strConLinkMan As String
    Private strConTel As String
    Private strConFax As String
    Private lOrderVslvoyageID As Integer
    Private lOrderPortID As Integer
    Private strTempratureF As String
    Private strTempratureC As String
    Private strDGClass As String
    Private strDGIMDG As String
    Private strDGUNNo As String
    Private strDGFlashPoint As String
    Private strConOPNote As String
    Private strConTrkStatus As String
    Private strIMOCode As String
    Private lConOverFlag As Integer
    Private dtConOverDate As Date
    Private strConOverPersonNo As String
    ''' <summary>
    ''' After an insert, SaveToDB writes the new profit ID only to the database column; this field
    ''' keeps its value until the row is loaded again.
    ''' </summary>
    Private lOrderProfitID As Integer
    Private lConBillStatus As Integer
    Private lConMConID As Integer
    Private lTrkCarBillID As Integer
    Private cLenFront As Decimal
    Private cLenBack As Decimal
    Private cLenLeft As Decimal
    Private cLenRight As Decimal
    Private cLenOver As Decimal
    Private lEDIFlag As Integer
    Private dtEDIDate As Date
    Private strEDIPersonNo As String
    Private lSOCFlag As Integer

    ''' <summary>
    ''' Starts every new object through ClearData, so it has ID -1 and Default status and its first
    ''' SaveToDB performs an insert.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a connection; on False the previously stored service
    ''' is kept. Every database method in the class uses the stored service.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            g_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    ''' <summary>
    ''' The setter assigns without any check. Setting Default makes the next SaveToDB insert a new
    ''' row even when ConBillID holds a real key, and setting Chgd forces an update.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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
    ''' Unlike the other setters this one does not call ChangeObjStatus, so changing only the key
    ''' leaves the status alone. Set it and then call LoadFromDB() with no argument to read that
    ''' row.
    ''' </summary>
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set (value As Integer)
            lConBillID = value
        End Set
    End Property
    ''' <summary>
    ''' Pattern shared by all the setters below: the inequality guard means that assigning the same
    ''' value leaves the status untouched, while a new value on a Loaded object makes it Chgd.
    ''' </summary>
    Public Property OrderBillID() As Integer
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
    ''' <summary>
    ''' VB string comparison treats Nothing and an empty string as equal, so replacing one with the
    ''' other does not mark the object changed.
    ''' </summary>
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode <> Value Then
                strContainerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SealCode() As String
        Get
            SealCode = strSealCode
        End Get
        Set(ByVal Value As String)
            If strSealCode <> Value Then
                strSealCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates are compared as whole Date values, so a change in the time of day alone still marks
    ''' the object changed.
    ''' </summary>
    Public Property PackingDate() As Date
        Get
            PackingDate = dtPackingDate
        End Get
        Set(ByVal Value As Date)
            If dtPackingDate <> Value Then
                dtPackingDate = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SetConBillTotal also overwrites this total, along with weight and volume, by writing the
    ''' fields directly; that path does not change the status.
    ''' </summary>
    Public Property TotalQty() As Integer
        Get
            TotalQty = lTotalQty
        End Get
        Set(ByVal Value As Integer)
            If lTotalQty <> Value Then
                lTotalQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TotalWt() As Decimal
        Get
            TotalWt = cTotalWt
        End Get
        Set(ByVal Value As Decimal)
            If cTotalWt <> Value Then
                cTotalWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TotalVol() As Decimal
        Get
            TotalVol = cTotalVol
        End Get
        Set(ByVal Value As Decimal)
            If cTotalVol <> Value Then
                cTotalVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConWt() As Decimal
        Get
            ConWt = cConWt
        End Get
        Set(ByVal Value As Decimal)
            If cConWt <> Value Then
                cConWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConBillNote() As String
        Get
            ConBillNote = strConBillNote
        End Get
        Set(ByVal Value As String)
            If strConBillNote <> Value Then
                strConBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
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
    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal Value As String)
            If strVessleCode <> Value Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FullEmptyFlag() As Integer
        Get
            FullEmptyFlag = lFullEmptyFlag
        End Get
        Set(ByVal Value As Integer)
            If lFullEmptyFlag <> Value Then
                lFullEmptyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConObjNo() As String
        Get
            ConObjNo = strConObjNo
        End Get
        Set(ByVal Value As String)
            If strConObjNo <> Value Then
                strConObjNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EIRCode() As String
        Get
            EIRCode = strEIRCode
        End Get
        Set(ByVal Value As String)
            If strEIRCode <> Value Then
                strEIRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConTruckType() As Integer
        Get
            ConTruckType = lConTruckType
        End Get
        Set(ByVal Value As Integer)
            If lConTruckType <> Value Then
                lConTruckType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConLinkMan() As String
        Get
            ConLinkMan = strConLinkMan
        End Get
        Set(ByVal Value As String)
            If strConLinkMan <> Value Then
                strConLinkMan = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConTel() As String
        Get
            ConTel = strConTel
        End Get
        Set(ByVal Value As String)
            If strConTel <> Value Then
                strConTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConFax() As String
        Get
            ConFax = strConFax
        End Get
        Set(ByVal Value As String)
            If strConFax <> Value Then
                strConFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TempratureF() As String
        Get
            TempratureF = strTempratureF
        End Get
        Set(ByVal Value As String)
            If strTempratureF <> Value Then
                strTempratureF = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TempratureC() As String
        Get
            TempratureC = strTempratureC
        End Get
        Set(ByVal Value As String)
            If strTempratureC <> Value Then
                strTempratureC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DGClass() As String
        Get
            DGClass = strDGClass
        End Get
        Set(ByVal Value As String)
            If strDGClass <> Value Then
                strDGClass = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DGIMDG() As String
        Get
            DGIMDG = strDGIMDG
        End Get
        Set(ByVal Value As String)
            If strDGIMDG <> Value Then
                strDGIMDG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DGUNNo() As String
        Get
            DGUNNo = strDGUNNo
        End Get
        Set(ByVal Value As String)
            If strDGUNNo <> Value Then
                strDGUNNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DGFlashPoint() As String
        Get
            DGFlashPoint = strDGFlashPoint
        End Get
        Set(ByVal Value As String)
            If strDGFlashPoint <> Value Then
                strDGFlashPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConOPNote() As String
        Get
            ConOPNote = strConOPNote
        End Get
        Set(ByVal Value As String)
            If strConOPNote <> Value Then
                strConOPNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConTrkStatus() As String
        Get
            ConTrkStatus = strConTrkStatus
        End Get
        Set(ByVal Value As String)
            If strConTrkStatus <> Value Then
                strConTrkStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IMOCode() As String
        Get
            IMOCode = strIMOCode
        End Get
        Set(ByVal Value As String)
            If strIMOCode <> Value Then
                strIMOCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConOverFlag() As Integer
        Get
            ConOverFlag = lConOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lConOverFlag <> Value Then
                lConOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConOverDate() As Date
        Get
            ConOverDate = dtConOverDate
        End Get
        Set(ByVal Value As Date)
            If dtConOverDate <> Value Then
                dtConOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConOverPersonNo() As String
        Get
            ConOverPersonNo = strConOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strConOverPersonNo <> Value Then
                strConOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal Value As Integer)
            If lOrderProfitID <> Value Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConBillStatus() As Integer
        Get
            ConBillStatus = lConBillStatus
        End Get
        Set(ByVal Value As Integer)
            If lConBillStatus <> Value Then
                lConBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            If lConMConID <> Value Then
                lConMConID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LenFront() As Decimal
        Get
            LenFront = cLenFront
        End Get
        Set(ByVal Value As Decimal)
            If cLenFront <> Value Then
                cLenFront = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LenBack() As Decimal
        Get
            LenBack = cLenBack
        End Get
        Set(ByVal Value As Decimal)
            If cLenBack <> Value Then
                cLenBack = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LenLeft() As Decimal
        Get
            LenLeft = cLenLeft
        End Get
        Set(ByVal Value As Decimal)
            If cLenLeft <> Value Then
                cLenLeft = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LenRight() As Decimal
        Get
            LenRight = cLenRight
        End Get
        Set(ByVal Value As Decimal)
            If cLenRight <> Value Then
                cLenRight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LenOver() As Decimal
        Get
            LenOver = cLenOver
        End Get
        Set(ByVal Value As Decimal)
            If cLenOver <> Value Then
                cLenOver = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EDIFlag() As Integer
        Get
            EDIFlag = lEDIFlag
        End Get
        Set(ByVal Value As Integer)
            If lEDIFlag <> Value Then
                lEDIFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EDIDate() As Date
        Get
            EDIDate = dtEDIDate
        End Get
        Set(ByVal Value As Date)
            If dtEDIDate <> Value Then
                dtEDIDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EDIPersonNo() As String
        Get
            EDIPersonNo = strEDIPersonNo
        End Get
        Set(ByVal Value As String)
            If strEDIPersonNo <> Value Then
                strEDIPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SOCFlag() As Integer
        Get
            SOCFlag = lSOCFlag
        End Get
        Set(ByVal Value As Integer)
            If lSOCFlag <> Value Then
                lSOCFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no argument it loads the row whose key is in ConBillID. A non-negative key goes to
    ''' LoadDataFromDB, and on success the key is stored and the status becomes Load. Any failure,
    ''' including a missing row, clears the whole object. Example: an object with ConBillID 57 calls
    ''' LoadFromDB(); lKey becomes 57, and if no row 57 exists the handler runs ClearData and the
    ''' object ends with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo lErrorHandle
        Dim bResult As Boolean
        If lKey < 0 Then
            lKey = lConBillID
        End If
        ' A still-negative key returns the default False without setting any error text. Key 0
        ' passes this check and is queried.
        If lKey < 0 Then Exit Function
        bResult = False
        If g_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lConBillID = lKey
                bResult = True
            Else
                ' A missing row reaches the handler with no local message, so only the
                ' ErrorToString() text is appended.
                GoTo lErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If
        ' LoadDataFromDB writes the fields directly and bypasses the setters, so the status has to
        ' be set here; without this line it would keep whatever value it had before the load.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
        LoadFromDB = bResult
        Exit Function
lErrorHandle:
        ' Resets the ID to -1 and the status to Default, so after a failed load a call to SaveToDB
        ' would insert the defaults as a new row.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns the object into a template for a new row. It loads the source row, or reuses the
    ''' fields already in memory, then sets the ID to -1 and the status to Default so that the next
    ''' SaveToDB inserts a copy with a new key. Example: with row 57 loaded and unchanged,
    ''' CopyFromDB(57) skips the read and only resets the ID and status.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean
        If lKey < 0 Then lKey = lConBillID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lConBillID And lObjStatus = SysObjStatusConstants.SysObjStatusLoad Then
            lConBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusDefault
            CopyFromDB = True
        Else
            bFlag = LoadFromDB(lKey)
            If bFlag Then
                lConBillID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusDefault
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Writes the object according to its status. Default inserts the row and creates the linked
    ''' records, Chgd updates every column, and Load writes nothing and succeeds. Despite its name,
    ''' the parameter is a Boolean; when True, an insert also creates a truck car-detail row for the
    ''' order's truck bill.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lSysInitCarDtl As Boolean = False) As Boolean
        On Error GoTo lErrorHandle
        Dim bResult As Boolean
        Dim strSQL As String
        If g_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusDefault
                    strSQL = GetInsertSQL()
                    ' The service returns the key of the inserted row, and any value above 0
                    ' counts as success. Follow-up steps such as OrderContainerInsert read
                    ' lConBillID, so they must run after this assignment.
                    lConBillID = g_objService.DB_GetInsertID(strSQL, False)
                    If lConBillID > 0 Then
                        ' The status becomes Load before the follow-up steps run. If one of them
                        ' raises an error, the method returns False but the row already exists,
                        ' and calling SaveToDB again does nothing because the status is Load.
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                        Call OrderContainerInsert()
                        ' Procedure 30 is called with mode 0 after an insert, 1 after an update
                        ' and 2 before a delete, always with the container key. Procedure 2
                        ' follows on each path with the order bill ID.
                        Call ExecProcedure(g_objService, 30, 0, lConBillID, -1, "", "")

                        Call ExecProcedure(g_objService, 2, 0, lOrderBillID, -1, "", "")
                        ' A new profit record is saved with both arguments -1, and the ID it
                        ' receives is then written into this row's OrderProfitID column.
                        Dim objOrderProfit As SvcOrderProfit = New SvcOrderProfit()
                        objOrderProfit.SetService(g_objService)
                        objOrderProfit.SaveToDB(-1, -1)
                        strSQL = "Update SvcConBill Set OrderProfitID = " & objOrderProfit.OrderProfitID & " where ConBillID= " & lConBillID

                        g_objService.DB_ExecUpdateSQL(strSQL, False)
                        ' Creates one container-detail row linked to the new container and its
                        ' order. All its other values come from SvcConDetail's own defaults.
                        Dim objConDtl As SvcConDetail = New SvcConDetail()
                        objConDtl.SetService(g_objService)
                        objConDtl.ConBillID = lConBillID
                        objConDtl.OrderBillID = lOrderBillID
                        objConDtl.SaveToDB()
                        strSQL = "Update SvcConBill Set OrderProfitID = " & objOrderProfit.OrderProfitID & " where ConBillID= " & lConBillID
                        g_objService.DB_ExecUpdateSQL(strSQL, False)
                        ' This step runs only when the caller asks for it. If the whole bill for
                        ' the order cannot be loaded, the car detail is skipped and the save still
                        ' returns True.
                        If lSysInitCarDtl Then
                            Dim objOWB As SvcCBWholeBill = New SvcCBWholeBill
                            Dim objTrkCarDtl As Fennoza.AWTruckMain.TrkCarDetail = New Fennoza.AWTruckMain.TrkCarDetail
                            objOWB.SetService(g_objService)
                            objTrkCarDtl.SetService(g_objService)
                            If objOWB.LoadFromDB(lOrderBillID) Then
                                objTrkCarDtl.TruckBillID = objOWB.Obj_OrderBill.TruckBillID
                                objTrkCarDtl.ConBillID = lConBillID
                                objTrkCarDtl.CarDtlStatus = 0
                                objTrkCarDtl.MakingDate = Now
                                ' The making person comes from service parameter 101, and the
                                ' car-detail status starts at 0.
                                objTrkCarDtl.MakingPersonNo = g_objService.LG_GetParaStr(101)
                                objTrkCarDtl.SaveToDB()
                            End If
                        End If
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo lErrorHandle
                    End If
                ' GetUpdateSQL rewrites every column, not only the ones that changed, so all
                ' fields must hold current values before an update.
                Case SysObjStatusConstants.SysObjStatusChgd
                    strSQL = GetUpdateSQL()
                    If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                        Call OrderContainerUpdate()
                        Call ExecProcedure(g_objService, 30, 1, lConBillID, -1, "", "")
                        Call ExecProcedure(g_objService, 2, 0, lOrderBillID, -1, "", "")
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo lErrorHandle
                    End If
                ' An unchanged loaded object has nothing to write, so saving it succeeds without
                ' touching the database.
                Case SysObjStatusConstants.SysObjStatusLoad
                    bResult = True
                ' Any other status, such as Deleted, is rejected with an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo lErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If
        SaveToDB = bResult
        Exit Function
lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes a container by key, or the loaded container when no key is given. It refuses when
    ''' any truck car-detail row for the container has a positive TrkCarBillId. Otherwise it returns
    ''' the packed quantities to the order-quantity rows, deletes the header and its detail rows,
    ''' removes the linked order-container record and refreshes the order through procedure 2.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo lErrorHandle
        Dim bResult As Boolean
        Dim rsTmp As Recordset
        Dim strSQL As String
        Dim lDelOrderBillID As Integer

        If lKey < 0 Then lKey = lConBillID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If g_objService.DB_IsConnect Then
            strSQL = "select * from TrkCarDetail where TrkCarBillId> 0 and ConBillid=" & lKey
            rsTmp = g_objService.DB_ExecSelectSQL(strSQL, False)
            ' A matching row means the container is already assigned to a truck car bill, so
            ' nothing is deleted.
            If Not rsTmp.EOF Then
                Delete = False
                strErrorMsg = "该箱子已配车!"
                Exit Function
            End If
            ' Falls back to the in-memory order ID when the key has no row, for example when
            ' deleting a key that is not loaded in this object.
            lDelOrderBillID = lOrderBillID
            Dim cmdOBL As New ADODB.Command
            cmdOBL.ActiveConnection = g_objService.DBConnection
            cmdOBL.CommandText = "Select OrderBillID From SvcConBill Where ConBillID=?"
            cmdOBL.Parameters.Append(cmdOBL.CreateParameter("@ConBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            rsTmp = cmdOBL.Execute()
            ' The order ID is read from the row itself before the delete, because lKey may differ
            ' from the container held in this object.
            If Not rsTmp.EOF Then lDelOrderBillID = g_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
            rsTmp.Close()
            ' The statements are joined with line breaks and sent as one batch by
            ' DB_ExecUpdateSQL.
            strSQL = "Delete SvcConBill Where ConBillID= " & lKey & vbCrLf
            ' Subtracts, for each house bill, the sum of ConQty packed into this container from
            ' its order-quantity row. Example: container 88 holds two detail rows for house bill 5
            ' with ConQty 3 and 4, so that quantity row's ConQtyCount drops by 7. This statement
            ' reads SvcConDetail, so it must come before the detail rows are deleted.
            strSQL = strSQL & "Update SvcOrderQuantity Set ConQtyCount=ConQtyCount-(Select Sum(D.ConQty) From SvcConDetail D Where D.HBillID=SvcHBill.HBillID And D.ConBillID=" & lKey & ") " & _
                " From SvcConDetail,SvcHBill,SvcOrderQuantity Where SvcConDetail.HBillID=SvcHBill.HBillID And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And (SvcConDetail.ConBillID=" & lKey & ")" & vbCrLf
            strSQL = strSQL & "Delete SvcConDetail Where ConBillID= " & lKey & vbCrLf
            ' Procedure 30 in mode 2 runs before the batch, while the rows still exist, and it
            ' runs whether or not the batch succeeds.
            Call ExecProcedure(g_objService, 30, 2, lKey, -1, "", "")
            If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Call OrderContainerDelete(lKey)
                ' Only deleting this object's own row resets its status; deleting another key
                ' leaves this object as it was.
                If lKey = lConBillID Then lObjStatus = SysObjStatusConstants.SysObjStatusDefault
                ' Uses the order looked up from lKey before the delete, so the deleted
                ' container's order is the one refreshed.
                Call ExecProcedure(g_objService, 2, 0, lDelOrderBillID, -1, "", "")
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo lErrorHandle
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If
        ' After a successful delete of the loaded container the object is reset to an empty,
        ' insertable state with ID -1.
        If lKey = lConBillID Then ClearData()
        Delete = bResult
        Exit Function
lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads the row with the given key and fills every field directly, so the status is not
    ''' changed here. It returns False when no row exists and leaves the fields as they were. If an
    ''' error occurs partway through, the fields are partly overwritten and False is returned;
    ''' LoadFromDB then clears them all.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo lErrorHandle
        Dim rsTmp As Recordset
        rsTmp = g_objService.DB_ExecSelectSQL("Select * From SvcConBill Where ConBillID = " & lKey, False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column named here must exist in SvcConBill, or Fields() raises an error and control
        ' goes to the handler. The SB_MyVal, SB_MyTrim and DB_MyDate service helpers convert the
        ' values.
        lOrderBillID = g_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        strContainerTypeNo = g_objService.SB_MyTrim(rsTmp.Fields("ContainerTypeNo").Value)
        strContainerCode = g_objService.SB_MyTrim(rsTmp.Fields("ContainerCode").Value)
        strSealCode = g_objService.SB_MyTrim(rsTmp.Fields("SealCode").Value)
        dtPackingDate = g_objService.DB_MyDate(rsTmp.Fields("PackingDate").Value)
        strTruckCode = g_objService.SB_MyTrim(rsTmp.Fields("TruckCode").Value)
        lTotalQty = g_objService.SB_MyVal(rsTmp.Fields("TotalQty").Value)
        cTotalWt = g_objService.SB_MyVal(rsTmp.Fields("TotalWt").Value)
        cTotalVol = g_objService.SB_MyVal(rsTmp.Fields("TotalVol").Value)
        cConWt = g_objService.SB_MyVal(rsTmp.Fields("ConWt").Value)
        strConBillNote = g_objService.SB_MyTrim(rsTmp.Fields("ConBillNote").Value)
        lHBillID = g_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
        strVessleCode = g_objService.SB_MyTrim(rsTmp.Fields("VessleCode").Value)
        strCustomCode = g_objService.SB_MyTrim(rsTmp.Fields("CustomCode").Value)
        lFullEmptyFlag = g_objService.SB_MyVal(rsTmp.Fields("FullEmptyFlag").Value)
        strConObjNo = g_objService.SB_MyTrim(rsTmp.Fields("ConObjNo").Value)
        strEIRCode = g_objService.SB_MyTrim(rsTmp.Fields("EIRCode").Value)
        lConTruckType = g_objService.SB_MyVal(rsTmp.Fields("ConTruckType").Value)
        lTruckBillID = g_objService.SB_MyVal(rsTmp.Fields("TruckBillID").Value)
        strLoadingAddress = g_objService.SB_MyTrim(rsTmp.Fields("LoadingAddress").Value)
        strConLinkMan = g_objService.SB_MyTrim(rsTmp.Fields("ConLinkMan").Value)
        strConTel = g_objService.SB_MyTrim(rsTmp.Fields("ConTel").Value)
        strConFax = g_objService.SB_MyTrim(rsTmp.Fields("ConFax").Value)
        lOrderVslvoyageID = g_objService.SB_MyVal(rsTmp.Fields("OrderVslvoyageID").Value)
        lOrderPortID = g_objService.SB_MyVal(rsTmp.Fields("OrderPortID").Value)
        strTempratureF = g_objService.SB_MyTrim(rsTmp.Fields("TempratureF").Value)
        strTempratureC = g_objService.SB_MyTrim(rsTmp.Fields("TempratureC").Value)
        strDGClass = g_objService.SB_MyTrim(rsTmp.Fields("DGClass").Value)
        strDGIMDG = g_objService.SB_MyTrim(rsTmp.Fields("DGIMDG").Value)
        strDGUNNo = g_objService.SB_MyTrim(rsTmp.Fields("DGUNNo").Value)
        strDGFlashPoint = g_objService.SB_MyTrim(rsTmp.Fields("DGFlashPoint").Value)
        strConOPNote = g_objService.SB_MyTrim(rsTmp.Fields("ConOPNote").Value)
        strConTrkStatus = g_objService.SB_MyTrim(rsTmp.Fields("ConTrkStatus").Value)
        strIMOCode = g_objService.SB_MyTrim(rsTmp.Fields("IMOCode").Value)
        lConOverFlag = g_objService.SB_MyVal(rsTmp.Fields("ConOverFlag").Value)
        dtConOverDate = g_objService.DB_MyDate(rsTmp.Fields("ConOverDate").Value)
        strConOverPersonNo = g_objService.SB_MyTrim(rsTmp.Fields("ConOverPersonNo").Value)
        lOrderProfitID = g_objService.SB_MyVal(rsTmp.Fields("OrderProfitID").Value)
        lConBillStatus = g_objService.SB_MyVal(rsTmp.Fields("ConBillStatus").Value)
        lConMConID = g_objService.SB_MyVal(rsTmp.Fields("ConMConID").Value)
        lTrkCarBillID = g_objService.SB_MyVal(rsTmp.Fields("TrkCarBillID").Value)
        cLenFront = g_objService.SB_MyVal(rsTmp.Fields("LenFront").Value)
        cLenBack = g_objService.SB_MyVal(rsTmp.Fields("LenBack").Value)
        cLenLeft = g_objService.SB_MyVal(rsTmp.Fields("LenLeft").Value)
        cLenRight = g_objService.SB_MyVal(rsTmp.Fields("LenRight").Value)
        cLenOver = g_objService.SB_MyVal(rsTmp.Fields("LenOver").Value)
        lEDIFlag = g_objService.SB_MyVal(rsTmp.Fields("EDIFlag").Value)
        dtEDIDate = g_objService.DB_MyDate(rsTmp.Fields("EDIDate").Value)
        strEDIPersonNo = g_objService.SB_MyTrim(rsTmp.Fields("EDIPersonNo").Value)
        lSOCFlag = g_objService.SB_MyVal(rsTmp.Fields("SOCFlag").Value)
        rsTmp.Close()

        Exit Function
lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only when it exists and is still open, because the error may occur
        ' before or after the normal Close.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds an UPDATE that writes every field, using the current lConBillID as the key. Strings
    ''' are quoted after SB_FormatSQLString, numbers are joined in directly and dates are formatted
    ''' as quoted yyyy-MM-dd HH:mm:ss text. To add a column, change this method, GetInsertSQL,
    ''' LoadDataFromDB, ClearData, the field and its property together.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcConBill Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "ContainerTypeNo='" & g_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "ContainerCode='" & g_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "SealCode='" & g_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & "PackingDate='" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TruckCode='" & g_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "TotalQty=" & lTotalQty & ","
        strSQL = strSQL & "TotalWt=" & cTotalWt & ","
        strSQL = strSQL & "TotalVol=" & cTotalVol & ","
        strSQL = strSQL & "ConWt=" & cConWt & ","
        strSQL = strSQL & "ConBillNote='" & g_objService.SB_FormatSQLString(strConBillNote) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "VessleCode='" & g_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "CustomCode='" & g_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & "FullEmptyFlag=" & lFullEmptyFlag & ","
        strSQL = strSQL & "ConObjNo='" & g_objService.SB_FormatSQLString(strConObjNo) & "',"
        strSQL = strSQL & "EIRCode='" & g_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & "ConTruckType=" & lConTruckType & ","
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        strSQL = strSQL & "LoadingAddress='" & g_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "ConLinkMan='" & g_objService.SB_FormatSQLString(strConLinkMan) & "',"
        strSQL = strSQL & "ConTel='" & g_objService.SB_FormatSQLString(strConTel) & "',"
        strSQL = strSQL & "ConFax='" & g_objService.SB_FormatSQLString(strConFax) & "',"
        strSQL = strSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strSQL = strSQL & "OrderPortID=" & lOrderPortID & ","
        strSQL = strSQL & "TempratureF='" & g_objService.SB_FormatSQLString(strTempratureF) & "',"
        strSQL = strSQL & "TempratureC='" & g_objService.SB_FormatSQLString(strTempratureC) & "',"
        strSQL = strSQL & "DGClass='" & g_objService.SB_FormatSQLString(strDGClass) & "',"
        strSQL = strSQL & "DGIMDG='" & g_objService.SB_FormatSQLString(strDGIMDG) & "',"
        strSQL = strSQL & "DGUNNo='" & g_objService.SB_FormatSQLString(strDGUNNo) & "',"
        strSQL = strSQL & "DGFlashPoint='" & g_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        strSQL = strSQL & "ConOPNote='" & g_objService.SB_FormatSQLString(strConOPNote) & "',"
        strSQL = strSQL & "ConTrkStatus='" & g_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        strSQL = strSQL & "IMOCode='" & g_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & "ConOverFlag=" & lConOverFlag & ","
        strSQL = strSQL & "ConOverDate='" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConOverPersonNo='" & g_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        strSQL = strSQL & "OrderProfitID=" & lOrderProfitID & ","
        strSQL = strSQL & "ConBillStatus=" & lConBillStatus & ","
        strSQL = strSQL & "ConMConID=" & lConMConID & ","
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strSQL = strSQL & "LenFront=" & cLenFront & ","
        strSQL = strSQL & "LenBack=" & cLenBack & ","
        strSQL = strSQL & "LenLeft=" & cLenLeft & ","
        strSQL = strSQL & "LenRight=" & cLenRight & ","
        strSQL = strSQL & "LenOver=" & cLenOver & ","
        strSQL = strSQL & "EDIFlag=" & lEDIFlag & ","
        strSQL = strSQL & "EDIDate='" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "EDIPersonNo='" & g_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows. Example: key
        ' 57 gives "...SOCFlag=0 Where ConBillID=57".
        strSQL = strSQL & "SOCFlag=" & lSOCFlag & ""
        strSQL = strSQL & " Where ConBillID=" & lConBillID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT whose column list and value list must stay in the same order. ConBillID is
    ''' left out because the database assigns it, and SaveToDB reads it back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcConBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "SealCode,"
        strSQL = strSQL & "PackingDate,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "TotalQty,"
        strSQL = strSQL & "TotalWt,"
        strSQL = strSQL & "TotalVol,"
        strSQL = strSQL & "ConWt,"
        strSQL = strSQL & "ConBillNote,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "CustomCode,"
        strSQL = strSQL & "FullEmptyFlag,"
        strSQL = strSQL & "ConObjNo,"
        strSQL = strSQL & "EIRCode,"
        strSQL = strSQL & "ConTruckType,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "LoadingAddress,"
        strSQL = strSQL & "ConLinkMan,"
        strSQL = strSQL & "ConTel,"
        strSQL = strSQL & "ConFax,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TempratureF,"
        strSQL = strSQL & "TempratureC,"
        strSQL = strSQL & "DGClass,"
        strSQL = strSQL & "DGIMDG,"
        strSQL = strSQL & "DGUNNo,"
        strSQL = strSQL & "DGFlashPoint,"
        strSQL = strSQL & "ConOPNote,"
        strSQL = strSQL & "ConTrkStatus,"
        strSQL = strSQL & "IMOCode,"
        strSQL = strSQL & "ConOverFlag,"
        strSQL = strSQL & "ConOverDate,"
        strSQL = strSQL & "ConOverPersonNo,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "ConBillStatus,"
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "LenFront,"
        strSQL = strSQL & "LenBack,"
        strSQL = strSQL & "LenLeft,"
        strSQL = strSQL & "LenRight,"
        strSQL = strSQL & "LenOver,"
        strSQL = strSQL & "EDIFlag,"
        strSQL = strSQL & "EDIDate,"
        strSQL = strSQL & "EDIPersonNo,"
        ' Last column, with no comma, to match the last value, which also has none.
        strSQL = strSQL & "SOCFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strSealCode) & "',"
        ' The 1900-01-01 default from ClearData is written here as '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & lTotalQty & ","
        strSQL = strSQL & cTotalWt & ","
        strSQL = strSQL & cTotalVol & ","
        strSQL = strSQL & cConWt & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConBillNote) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & lFullEmptyFlag & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConObjNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & lConTruckType & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConLinkMan) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConTel) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConFax) & "',"
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strTempratureF) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strTempratureC) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strDGClass) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strDGIMDG) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strDGUNNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConOPNote) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & lConOverFlag & ","
        strSQL = strSQL & "'" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lConBillStatus & ","
        strSQL = strSQL & lConMConID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & cLenFront & ","
        strSQL = strSQL & cLenBack & ","
        strSQL = strSQL & cLenLeft & ","
        strSQL = strSQL & cLenRight & ","
        strSQL = strSQL & cLenOver & ","
        strSQL = strSQL & lEDIFlag & ","
        strSQL = strSQL & "'" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        strSQL = strSQL & lSOCFlag & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Returns every field to its empty state: keys and foreign IDs -1, counters and flags 0,
    ''' strings empty, dates 1900-01-01 except the EDI date, and status Default. The object is then
    ''' ready to be filled and inserted.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusDefault
        lConBillID = -1
        lOrderBillID = -1
        strContainerTypeNo = ""
        strContainerCode = ""
        strSealCode = ""
        dtPackingDate = CDate("1900-01-01")
        strTruckCode = ""
        lTotalQty = 0
        cTotalWt = 0
        cTotalVol = 0
        cConWt = 0
        strConBillNote = ""
        lHBillID = -1
        strVessleCode = ""
        strCustomCode = ""
        lFullEmptyFlag = 0
        strConObjNo = ""
        strEIRCode = ""
        lConTruckType = 0
        lTruckBillID = -1
        strLoadingAddress = ""
        strConLinkMan = ""
        strConTel = ""
        strConFax = ""
        lOrderVslvoyageID = -1
        lOrderPortID = -1
        strTempratureF = ""
        strTempratureC = ""
        strDGClass = ""
        strDGIMDG = ""
        strDGUNNo = ""
        strDGFlashPoint = ""
        strConOPNote = ""
        strConTrkStatus = ""
        strIMOCode = ""
        lConOverFlag = 0
        dtConOverDate = CDate("1900-01-01")
        strConOverPersonNo = ""
        lOrderProfitID = -1
        lConBillStatus = 0
        lConMConID = -1
        lTrkCarBillID = -1
        cLenFront = 0
        cLenBack = 0
        cLenLeft = 0
        cLenRight = 0
        cLenOver = 0
        lEDIFlag = 0
        ' Unlike the other dates, the EDI date defaults to the current date with no time part.
        dtEDIDate = Today
        strEDIPersonNo = ""
        lSOCFlag = 0
    End Sub
    ''' <summary>
    ''' The constructor's only initialisation, so a new object and a cleared object start in the
    ''' same state.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Only a Loaded object becomes Chgd. A Default object stays Default so that it is still
    ''' inserted, a Chgd object stays Chgd, and a Deleted object keeps that status when its fields
    ''' are edited.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusDefault
            Case SysObjStatusConstants.SysObjStatusChgd
            Case SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = SysObjStatusConstants.SysObjStatusChgd
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
    ''' <summary>
    ''' Sums ConQty, ConWt and ConVol over the detail rows of the given container, stores the
    ''' results in this object's total fields and writes them to that container's row. Example:
    ''' details with quantities 10 and 5 and weights 100.5 and 20 give TotalQty 15 and TotalWt
    ''' 120.5. The totals are written into these fields whatever key is passed, and the status is
    ''' not changed.
    ''' </summary>
    Public Function SetConBillTotal(ByVal lConBLID As Integer) As Boolean
        Dim rsTemp As Recordset
        Dim strSQL As String

        SetConBillTotal = False
        ' A key of 0 or less returns False without running any query.
        If lConBLID > 0 Then
            strSQL = "Select sum(ConQty),sum(ConWt),sum(ConVol) From SvcConDetail Where ConBillID=" & lConBLID
            rsTemp = g_objService.DB_ExecSelectSQL(strSQL, False)
            If Not rsTemp.EOF Then
                lTotalQty = g_objService.SB_MyVal(rsTemp.Fields(0).Value)
                cTotalWt = g_objService.SB_MyVal(rsTemp.Fields(1).Value)
                cTotalVol = g_objService.SB_MyVal(rsTemp.Fields(2).Value)
            End If
            strSQL = "Update SvcConBill Set "
            strSQL = strSQL & "TotalQty=" & lTotalQty & ","
            strSQL = strSQL & "TotalWt=" & cTotalWt & ","
            strSQL = strSQL & "TotalVol=" & cTotalVol & ""
            strSQL = strSQL & " Where ConBillID=" & lConBLID
            g_objService.DB_ExecSelectSQL(strSQL, False)
            SetConBillTotal = True
        End If

    End Function
    ''' <summary>
    ''' Rebuilds the container's detail rows. It deletes the existing rows, then adds one new row
    ''' for each house bill of the order the container belongs to, numbered from 1. It then sets
    ''' this object's key to lKey without reloading its other fields, and recomputes the totals.
    ''' Example: an order with three house bills ends with three details numbered 1, 2 and 3. Unlike
    ''' Delete, it does not adjust the order-quantity counts.
    ''' </summary>
    Public Function ReloadDetail(Optional ByVal lKey As Integer = -1) As Boolean
        Dim lCount As Integer
        Dim rsTemp As Recordset
        Dim objDtl As SvcConDetail
        rsTemp = New Recordset
        objDtl = New SvcConDetail
        ReloadDetail = False

        ' A negative key returns False before any database work.
        If lKey < 0 Then
            Exit Function
        End If

        Call objDtl.SetService(g_objService)
        ' The old rows are removed first, so the rebuilt set replaces them rather than adding to
        ' them.
        Call g_objService.DB_ExecSelectSQL("Delete SvcConDetail Where ConBillID=" & lKey, False)
        Call g_objService.DB_GetRecordSet(rsTemp, "Select SvcHBill.HBillID from SvcHBill,SvcConBill,SvcOrderBill Where SvcConBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And ConBillID=" & lKey, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        lCount = 0
        Do While Not rsTemp.EOF
            ' A single detail object is reused. Clearing it and forcing Default makes each
            ' SaveToDB insert a new row instead of updating the row from the previous pass.
            Call objDtl.ClearData()
            objDtl.ObjStatus = SysObjStatusConstants.SysObjStatusDefault
            objDtl.ConBillID = lKey
            ' The first save inserts an empty row so that ConDetailID exists. LoadDefault then
            ' fills the row from the house bill and sequence number, and the second save writes
            ' those values.
            Call objDtl.SaveToDB()

            ' The counter is incremented before use, so the first detail gets sequence 1.
            lCount = lCount + 1
            Call objDtl.LoadDefault(objDtl.ConDetailID, CInt(rsTemp.Fields("HBillID").Value), lCount)
            Call objDtl.SaveToDB()
            rsTemp.MoveNext()
        Loop
        rsTemp.Close()

        lConBillID = lKey
        Call SetConBillTotal(lKey)
        ReloadDetail = True

    End Function

    ''' <summary>
    ''' Packs a house bill's goods into a container. When bVanWhole is set it packs whatever remains
    ''' unpacked and ignores lQty, dWT and dVOL; otherwise it packs the given amounts. It then saves
    ''' the detail row and the house bill's updated packed count, and recomputes the container
    ''' totals. It fails if the house bill does not load, or if the house bill has no order.
    ''' </summary>
    Public Function VanAddHBill(ByVal lConBLID As Integer, ByVal bVanWhole As Boolean, ByVal lHBillID As Integer, ByVal lQty As Integer, ByVal dWT As Decimal, ByVal dVOL As Decimal) As Boolean
        Dim objConDtl As New SvcConDetail
        Dim objCBPB As New SvcCBPartBill
        Dim rsTemp As Recordset

        Call objCBPB.SetService(g_objService)
        Call objConDtl.SetService(g_objService)
        VanAddHBill = False

        ' A failed load returns False without setting an error message.
        If Not objCBPB.LoadFromDB(lHBillID) Then
            Exit Function
        End If

        If objCBPB.Obj_HBill.OrderBillID <= 0 Then
            strErrorMsg = "分单未配主单,不能装箱!"
            Exit Function
        End If
        If bVanWhole Then
            ' The remaining weight and volume are the house bill's totals minus what is already
            ' packed into any container. Example: WeightCount 1000 with 600 already packed gives a
            ' detail ConWt of 400.
            rsTemp = g_objService.DB_ExecSelectSQL("Select Sum(ConWt) As ConWT,Sum(ConVol) AS ConVol From SvcConDetail Where HBillID=" & lHBillID, False)
            If Not rsTemp.EOF Then
                objConDtl.ConWt = CDbl(objCBPB.Obj_Quantity.WeightCount) - g_objService.SB_MyVal(rsTemp.Fields("ConWT").Value)
                objConDtl.ConVol = CDbl(objCBPB.Obj_Quantity.VolumnCount) - g_objService.SB_MyVal(rsTemp.Fields("ConVol").Value)
            Else
                objConDtl.ConWt = objCBPB.Obj_Quantity.WeightCount
                objConDtl.ConVol = objCBPB.Obj_Quantity.VolumnCount
            End If
            objConDtl.ConBillID = lConBLID
            objConDtl.OrderBillID = objCBPB.Obj_HBill.OrderBillID
            objConDtl.HBillID = objCBPB.Obj_HBill.HBillID
            objConDtl.ConPackage = objCBPB.Obj_Quantity.Package
            ' Remaining quantity. Example: QuantityCount 100 with ConQtyCount 60 packs 40.
            objConDtl.ConQty = objCBPB.Obj_Quantity.QuantityCount - objCBPB.Obj_Quantity.ConQtyCount
            objConDtl.SaveToDB()

            ' After a whole packing the house bill counts as fully packed, so its packed count
            ' equals its total quantity.
            objCBPB.Obj_Quantity.ConQtyCount = objCBPB.Obj_Quantity.QuantityCount

            objCBPB.SaveToDB()
        Else
            objConDtl.ConBillID = lConBLID
            objConDtl.OrderBillID = objCBPB.Obj_HBill.OrderBillID
            objConDtl.HBillID = objCBPB.Obj_HBill.HBillID
            objConDtl.ConPackage = objCBPB.Obj_Quantity.Package
            objConDtl.ConQty = lQty
            objConDtl.ConWt = dWT
            objConDtl.ConVol = dVOL
            ' The packed count grows by the given quantity. Example: 60 plus lQty 10 gives 70.
            objCBPB.Obj_Quantity.ConQtyCount = objCBPB.Obj_Quantity.ConQtyCount + lQty
            objConDtl.SaveToDB()

            objCBPB.SaveToDB()
        End If

        Call SetConBillTotal(lConBLID)
        VanAddHBill = True
    End Function

    ''' <summary>
    ''' Creates an order-container record that mirrors this container's type, code and seal with a
    ''' count of 1, and links it to the container, house bill and order. Nothing is done when system
    ''' value 165 gives 0 through Val; non-numeric text also gives 0.
    ''' </summary>
    Private Sub OrderContainerInsert()
        Dim objContainer As SvcOrderContainer
        If Val(g_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        objContainer = New SvcOrderContainer
        objContainer.SetService(g_objService)

        objContainer.ContainerTypeNo = strContainerTypeNo
        objContainer.ContainerCount = 1
        objContainer.ContainerCode = strContainerCode
        objContainer.SealCode = strSealCode
        objContainer.ConBillID = lConBillID
        objContainer.HBillID = lHBillID
        objContainer.OrderBillID = lOrderBillID
        objContainer.SaveToDB()
    End Sub

    ''' <summary>
    ''' Copies the type, code and seal to the order-container record linked to this container, using
    ''' the first one the query returns. The links to the house bill and order are not changed, and
    ''' no record is created when none exists.
    ''' </summary>
    Private Sub OrderContainerUpdate()
        Dim objContainer As SvcOrderContainer
        Dim rsTmp As Recordset
        If Val(g_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        rsTmp = g_objService.DB_ExecSelectSQL("Select OrderContainerID From SvcOrderContainer Where ConBillID=" & lConBillID.ToString(), False)
        If Not rsTmp.EOF Then
            objContainer = New SvcOrderContainer
            objContainer.SetService(g_objService)
            If objContainer.LoadFromDB(CInt(rsTmp.Fields("OrderContainerID").Value)) Then
                objContainer.ContainerTypeNo = strContainerTypeNo
                objContainer.ContainerCode = strContainerCode
                objContainer.SealCode = strSealCode
                objContainer.SaveToDB()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the first order-container record linked to the given key. The key is passed in
    ''' because Delete may remove a container other than the one loaded in this object.
    ''' </summary>
    Private Sub OrderContainerDelete(ByVal lConBLID As Integer)
        Dim objContainer As SvcOrderContainer
        Dim rsTmp As Recordset

        If Val(g_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        rsTmp = g_objService.DB_ExecSelectSQL("Select OrderContainerID From SvcOrderContainer Where ConBillID=" & lConBLID.ToString(), False)
        If Not rsTmp.EOF Then
            objContainer = New SvcOrderContainer
            objContainer.SetService(g_objService)
            objContainer.Delete(CInt(rsTmp.Fields("OrderContainerID").Value))
        End If
    End Sub
End Class
