' Keeps one SvcConBill container row in memory, tracks whether it is new, unchanged or edited, and
' writes it back with INSERT or UPDATE text built from every field. A caller first attaches a
' connected service with SetService, then uses LoadFromDB or CopyFromDB, changes properties (each
' real change turns READ into EDIT through ChangeObjStatus), and calls SaveToDB, which picks the
' statement from the status. After each write, and before a delete, the class can mirror the
' container into SvcOrderContainer (when system value 165 is not zero) and calls ExecProcedure for
' the container and for its order bill. Helper methods rebuild SvcConDetail lines from house
' bills, pack a house bill into a container and recompute the container totals from its detail
' lines.
Option Strict Off
Option Explicit On
Imports ADODB
Public Class SvcConBill
    Inherits CalvoBex.SysBaseCargo

    ' Local variable(s) to hold property value(s)
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants 'local copy
    ''' <summary>
    ''' On failure paths the error text is appended with &amp;=, and no method here clears it, so
    ''' after several failed calls it holds all their messages. Read ErrorMessage right after a
    ''' False result.
    ''' </summary>
    Private strErrorMsg As String   'local copy
    ''' <summary>
    ''' Key of the row. ClearData and CopyFromDB set it to -1, meaning not stored, so only a
    ''' SaveToDB in ADD state gives it a real value, taken from DB_GetInsertID.
    ''' </summary>
    Private lConBillID As Integer   'local copy
    Private lOrderBillID As Integer 'local copy
    Private strContainerTypeNo As String    'local copy
    Private strContainerCode As String  'local copy
    Private strSealCode As String   'local copy
    Private dtPackingDate As Date   'local copy
    Private strTruckCode As String  'local copy
    Private lTotalQty As Integer    'local copy
    Private cTotalWt As Decimal 'local copy
    Private cTotalVol As Decimal    'local copy
    Private cConWt As Decimal   'local copy
    Private strConBillNote As String    'local copy
    Private lHBillID As Integer 'local copy
    Private strVessleCode As String 'local copy
    Private strCustomCode As String 'local copy
    Private lFullEmptyFlag As Integer   'local copy
    Private strConObjNo As String   'local copy
    Private strEIRCode As String    'local copy
    Private lConTruckType As Integer    'local copy
    Private lTruckBillID As Integer 'local copy
    Private strLoadingAddress As String 'local copy
    Private strConLinkMan As String 'local copy
    Private strConTel As String 'local copy
    Private strConFax As String 'local copy
    Private lOrderVslvoyageID As Integer    'local copy
    Private lOrderPortID As Integer 'local copy
    Private strTempratureF As String    'local copy
    Private strTempratureC As String    'local copy
    Private strDGClass As String    'local copy
    Private strDGIMDG As String 'local copy
    Private strDGUNNo As String 'local copy
    Private strDGFlashPoint As String   'local copy
    Private strConOPNote As String  'local copy
    Private strConTrkStatus As String   'local copy
    Private strIMOCode As String    'local copy
    Private lConOverFlag As Integer 'local copy
    Private dtConOverDate As Date   'local copy
    Private strConOverPersonNo As String    'local copy
    Private lOrderProfitID As Integer   'local copy
    Private lConBillStatus As Integer   'local copy
    Private lConMConID As Integer   'local copy
    Private lTrkCarBillID As Integer    'local copy
    ''' <summary>
    ''' The five dimension values are written as plain decimal literals by both SQL builders.
    ''' </summary>
    Private cLenFront As Decimal    'local copy
    Private cLenBack As Decimal 'local copy
    Private cLenLeft As Decimal 'local copy
    Private cLenRight As Decimal    'local copy
    Private cLenOver As Decimal 'local copy
    Private lEDIFlag As Integer 'local copy
    Private dtEDIDate As Date   'local copy
    Private strEDIPersonNo As String    'local copy
    Private lSOCFlag As Integer 'local copy
    ''' <summary>
    ''' Every instance starts as a blank new record through SetDefaultNew and ClearData: key -1,
    ''' status ADD. A SaveToDB after setting fields therefore inserts. No service is attached here,
    ''' so SetService must come before any database call.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Accepts the service only if it reports a live connection. Otherwise it returns False and
    ''' keeps the service stored before. Every load, save, delete and helper below works through
    ''' G_objService, so this call comes first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the state directly, without ChangeObjStatus, so callers can force ADD (the
    ''' next save inserts) or READ (the next save writes nothing). ReloadDetail uses this on
    ''' SvcConDetail to force inserts.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other field setters, this one does not call ChangeObjStatus. Changing the key of
    ''' a READ object leaves it READ, so SaveToDB writes nothing. Set the key and then call
    ''' LoadFromDB() with no argument to load that row.
    ''' </summary>
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal value As Integer)
            lConBillID = value
        End Set
    End Property
    ''' <summary>
    ''' All field setters below follow one pattern: assign only when the value differs, then let
    ''' ChangeObjStatus mark a READ object as EDIT. Assigning the current value, or Nothing to a
    ''' field holding "" (VB string comparison treats them as equal), leaves the status unchanged.
    ''' This key also picks the order bill that SaveToDB refreshes through ExecProcedure code 2.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ContainerTypeNo, ContainerCode and SealCode are the three values copied into
    ''' SvcOrderContainer on insert and update when that mirroring is switched on.
    ''' </summary>
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal value As String)
            If strContainerTypeNo <> value Then
                strContainerTypeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal value As String)
            If strContainerCode <> value Then
                strContainerCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SealCode() As String
        Get
            SealCode = strSealCode
        End Get
        Set(ByVal value As String)
            If strSealCode <> value Then
                strSealCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Blank records hold 1900-01-01. The SQL builders write the value as 'yyyy-MM-dd HH:mm:ss', so
    ''' the time part is stored too.
    ''' </summary>
    Public Property PackingDate() As Date
        Get
            PackingDate = dtPackingDate
        End Get
        Set(ByVal value As Date)
            If dtPackingDate <> value Then
                dtPackingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal value As String)
            If strTruckCode <> value Then
                strTruckCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' TotalQty, TotalWt and TotalVol can be set by hand, but SetConBillTotal overwrites these
    ''' fields and the stored row with sums from SvcConDetail, and does not change the status.
    ''' </summary>
    Public Property TotalQty() As Integer
        Get
            TotalQty = lTotalQty
        End Get
        Set(ByVal value As Integer)
            If lTotalQty <> value Then
                lTotalQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalWt() As Decimal
        Get
            TotalWt = cTotalWt
        End Get
        Set(ByVal value As Decimal)
            If cTotalWt <> value Then
                cTotalWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalVol() As Decimal
        Get
            TotalVol = cTotalVol
        End Get
        Set(ByVal value As Decimal)
            If cTotalVol <> value Then
                cTotalVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWt() As Decimal
        Get
            ConWt = cConWt
        End Get
        Set(ByVal value As Decimal)
            If cConWt <> value Then
                cConWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillNote() As String
        Get
            ConBillNote = strConBillNote
        End Get
        Set(ByVal value As String)
            If strConBillNote <> value Then
                strConBillNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' OrderContainerInsert copies this house bill key into the new SvcOrderContainer row.
    ''' OrderContainerUpdate copies only type, number and seal.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal value As String)
            If strVessleCode <> value Then
                strVessleCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal value As String)
            If strCustomCode <> value Then
                strCustomCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FullEmptyFlag() As Integer
        Get
            FullEmptyFlag = lFullEmptyFlag
        End Get
        Set(ByVal value As Integer)
            If lFullEmptyFlag <> value Then
                lFullEmptyFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConObjNo() As String
        Get
            ConObjNo = strConObjNo
        End Get
        Set(ByVal value As String)
            If strConObjNo <> value Then
                strConObjNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EIRCode() As String
        Get
            EIRCode = strEIRCode
        End Get
        Set(ByVal value As String)
            If strEIRCode <> value Then
                strEIRCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConTruckType() As Integer
        Get
            ConTruckType = lConTruckType
        End Get
        Set(ByVal value As Integer)
            If lConTruckType <> value Then
                lConTruckType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal value As Integer)
            If lTruckBillID <> value Then
                lTruckBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingAddress() As String
        Get
            LoadingAddress = strLoadingAddress
        End Get
        Set(ByVal value As String)
            If strLoadingAddress <> value Then
                strLoadingAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConLinkMan() As String
        Get
            ConLinkMan = strConLinkMan
        End Get
        Set(ByVal value As String)
            If strConLinkMan <> value Then
                strConLinkMan = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConTel() As String
        Get
            ConTel = strConTel
        End Get
        Set(ByVal value As String)
            If strConTel <> value Then
                strConTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConFax() As String
        Get
            ConFax = strConFax
        End Get
        Set(ByVal value As String)
            If strConFax <> value Then
                strConFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal value As Integer)
            If lOrderVslvoyageID <> value Then
                lOrderVslvoyageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal value As Integer)
            If lOrderPortID <> value Then
                lOrderPortID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TempratureF() As String
        Get
            TempratureF = strTempratureF
        End Get
        Set(ByVal value As String)
            If strTempratureF <> value Then
                strTempratureF = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TempratureC() As String
        Get
            TempratureC = strTempratureC
        End Get
        Set(ByVal value As String)
            If strTempratureC <> value Then
                strTempratureC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DGClass() As String
        Get
            DGClass = strDGClass
        End Get
        Set(ByVal value As String)
            If strDGClass <> value Then
                strDGClass = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DGIMDG() As String
        Get
            DGIMDG = strDGIMDG
        End Get
        Set(ByVal value As String)
            If strDGIMDG <> value Then
                strDGIMDG = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DGUNNo() As String
        Get
            DGUNNo = strDGUNNo
        End Get
        Set(ByVal value As String)
            If strDGUNNo <> value Then
                strDGUNNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DGFlashPoint() As String
        Get
            DGFlashPoint = strDGFlashPoint
        End Get
        Set(ByVal value As String)
            If strDGFlashPoint <> value Then
                strDGFlashPoint = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConOPNote() As String
        Get
            ConOPNote = strConOPNote
        End Get
        Set(ByVal value As String)
            If strConOPNote <> value Then
                strConOPNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConTrkStatus() As String
        Get
            ConTrkStatus = strConTrkStatus
        End Get
        Set(ByVal value As String)
            If strConTrkStatus <> value Then
                strConTrkStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IMOCode() As String
        Get
            IMOCode = strIMOCode
        End Get
        Set(ByVal value As String)
            If strIMOCode <> value Then
                strIMOCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConOverFlag() As Integer
        Get
            ConOverFlag = lConOverFlag
        End Get
        Set(ByVal value As Integer)
            If lConOverFlag <> value Then
                lConOverFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConOverDate() As Date
        Get
            ConOverDate = dtConOverDate
        End Get
        Set(ByVal value As Date)
            If dtConOverDate <> value Then
                dtConOverDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConOverPersonNo() As String
        Get
            ConOverPersonNo = strConOverPersonNo
        End Get
        Set(ByVal value As String)
            If strConOverPersonNo <> value Then
                strConOverPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal value As Integer)
            If lOrderProfitID <> value Then
                lOrderProfitID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillStatus() As Integer
        Get
            ConBillStatus = lConBillStatus
        End Get
        Set(ByVal value As Integer)
            If lConBillStatus <> value Then
                lConBillStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal value As Integer)
            If lConMConID <> value Then
                lConMConID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Delete's guard does not read this field. It queries TrkCarDetail for rows that point at the
    ''' container.
    ''' </summary>
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal value As Integer)
            If lTrkCarBillID <> value Then
                lTrkCarBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '前后左右上
    Public Property LenFront() As Decimal
        Get
            LenFront = cLenFront
        End Get
        Set(ByVal value As Decimal)
            If cLenFront <> value Then
                cLenFront = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenBack() As Decimal
        Get
            LenBack = cLenBack
        End Get
        Set(ByVal value As Decimal)
            If cLenBack <> value Then
                cLenBack = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenLeft() As Decimal
        Get
            LenLeft = cLenLeft
        End Get
        Set(ByVal value As Decimal)
            If cLenLeft <> value Then
                cLenLeft = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenRight() As Decimal
        Get
            LenRight = cLenRight
        End Get
        Set(ByVal value As Decimal)
            If cLenRight <> value Then
                cLenRight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenOver() As Decimal
        Get
            LenOver = cLenOver
        End Get
        Set(ByVal value As Decimal)
            If cLenOver <> value Then
                cLenOver = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIFlag() As Integer
        Get
            EDIFlag = lEDIFlag
        End Get
        Set(ByVal value As Integer)
            If lEDIFlag <> value Then
                lEDIFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Blank records set this date to Today, while the other two dates default to 1900-01-01.
    ''' </summary>
    Public Property EDIDate() As Date
        Get
            EDIDate = dtEDIDate
        End Get
        Set(ByVal value As Date)
            If dtEDIDate <> value Then
                dtEDIDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIPersonNo() As String
        Get
            EDIPersonNo = strEDIPersonNo
        End Get
        Set(ByVal value As String)
            If strEDIPersonNo <> value Then
                strEDIPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SOCFlag() As Integer
        Get
            SOCFlag = lSOCFlag
        End Get
        Set(ByVal value As Integer)
            If lSOCFlag <> value Then
                lSOCFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A negative argument falls back to the current key, and if that is negative too the function
    ''' returns False at once and leaves the object untouched. On success the key is stored and the
    ''' status becomes READ. Any failure (no connection, no row, or a runtime error) jumps to L1,
    ''' which resets the object with ClearData and appends error text. Example: LoadFromDB(42) with
    ''' no row 42 leaves a blank ADD object with key -1 and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lConBillID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not set the key, so it is assigned here, once the row is
                ' known to exist.
                lConBillID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set last so a freshly loaded object counts as unchanged. The first setter call with a
        ' different value then makes it EDIT.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ
        Exit Function
L1:
        ' Resetting on failure leaves no half-filled fields from an interrupted read. Callers
        ' cannot rely on earlier values surviving a failed load.
        ClearData()
        strErrorMsg &= ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Turns a stored container into an unsaved duplicate: fields come from the row, the key
    ''' becomes -1 and the status ADD, so the next SaveToDB inserts a new row. If the requested key
    ''' is already loaded and in READ state, the database is not read again. Example: after
    ''' LoadFromDB(42), CopyFromDB() reuses the fields and SaveToDB then inserts a row with a fresh
    ''' key. An EDIT object with the same key is reloaded, which drops its edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lConBillID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lConBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ Then
            lConBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lConBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Picks the statement from the status. ADD builds an INSERT and takes the new key from
    ''' DB_GetInsertID. EDIT runs an UPDATE keyed by the current ConBillID. READ returns True
    ''' without touching the database, and any other state fails. After a write it mirrors container
    ''' fields to SvcOrderContainer and calls ExecProcedure first for the container, then for its
    ''' order bill.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lSysInitCarDtl As Boolean = False) As Boolean
        On Error GoTo L1
        Dim sSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
                    sSQL = GetInsertSQL()
                    ' A key above zero is the only sign that the insert worked. Zero or a negative
                    ' value is treated as failure with a message.
                    lConBillID = G_objService.DB_GetInsertID(sSQL, False)
                    If lConBillID > 0 Then
                        ' Status and key are set before the follow-up steps because
                        ' OrderContainerInsert and ExecProcedure read lConBillID, which must
                        ' already be the new key.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ
                        OrderContainerInsert()
                        '更新装箱单的状态
                        ExecProcedure(G_objService, 30, 0, lConBillID, -1, "", "")
                        ' The order bill refresh uses code 2 with the same arguments in the EDIT
                        ' branch and in Delete.
                        ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_EDIT
                    sSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ
                        ' Only the first SvcOrderContainer row linked to this container is
                        ' changed, and only when mirroring is switched on.
                        OrderContainerUpdate()
                        '更新装箱单的状态
                        ExecProcedure(G_objService, 30, 1, lConBillID, -1, "", "")
                        ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so this counts as success
                ' without a database write.
                Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ
                    SaveToDB = True
                ' DELE or any other state is refused. The object must be reloaded or cleared
                ' before it can be saved again.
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
        strErrorMsg &= ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Removes a container row and its detail lines. It refuses when any TrkCarDetail row with a
    ''' positive TrkCarBillId points to the container. The key falls back to the loaded one, and
    ''' with none the method returns False with a prompt message. When the deleted key is the loaded
    ''' one, the object ends as a blank ADD record. Deleting another key leaves the loaded fields as
    ''' they are.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim sSQL As String
        Dim ds As ADODB.Recordset
        Dim lDelOrderBillID As Integer

        If lKey < 0 Then
            lKey = lConBillID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            '日报是否配车
            sSQL = "select * from TrkCarDetail where TrkCarBillId> 0 and ConBillid=" & lKey
            ' A row found here means the container is already assigned to a truck. The method
            ' stops before any write.
            ds = G_objService.DB_ExecSelectSQL(sSQL, False)
            If Not ds.EOF Then
                Delete = False
                strErrorMsg = "该箱子已配车!"
                Exit Function
            End If
            ' Starts from the loaded order bill, then is replaced by the value stored in the row
            ' being deleted. This matters when lKey is not the loaded container.
            lDelOrderBillID = lOrderBillID
            Dim cmdOBL As New ADODB.Command
            cmdOBL.ActiveConnection = G_objService.DBConnection
            cmdOBL.CommandText = "Select OrderBillID From SvcConBill Where ConBillID=?"
            cmdOBL.Parameters.Append(cmdOBL.CreateParameter("@ConBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            ' If the row is not found, the loaded OrderBillID stays as the target for the order
            ' bill refresh.
            ds = cmdOBL.Execute()
            If Not ds.EOF Then lDelOrderBillID = G_objService.SB_MyVal(ds.Fields("OrderBillID").Value)
            ds.Close()
            ' The three statements are sent as one batch in T-SQL form, separated by line breaks.
            ' The quantity update must come before the detail delete because it reads
            ' SvcConDetail. In the reverse order it would find no lines to subtract.
            sSQL = "Delete SvcConBill Where ConBillID= " & lKey & vbCrLf
            ' For each house bill, the container's detail quantities are summed and subtracted
            ' from ConQtyCount of the linked SvcOrderQuantity row. Example: ConQtyCount 10, with
            ' lines of 3 and 1 for that house bill in this container, becomes 10 - 4 = 6.
            sSQL &= "Update SvcOrderQuantity Set ConQtyCount=ConQtyCount-(Select Sum(D.ConQty) From SvcConDetail D Where D.HBillID=SvcHBill.HBillID And D.ConBillID=" & lKey & ") " & _
                    " From SvcConDetail,SvcHBill,SvcOrderQuantity Where SvcConDetail.HBillID=SvcHBill.HBillID And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And (SvcConDetail.ConBillID=" & lKey & ")" & vbCrLf
            sSQL &= "Delete SvcConDetail Where ConBillID= " & lKey & vbCrLf
            ' Runs before the batch, while the container and its details still exist. Its result
            ' is not checked.
            ExecProcedure(G_objService, 30, 2, lKey, -1, "", "")
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                ' Runs only after the batch succeeded. It removes the first SvcOrderContainer row
                ' linked to the deleted key when mirroring is switched on.
                OrderContainerDelete(lKey)
                '删除成功
                If lKey = lConBillID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
                ' This refreshes the order bill of the deleted container, read before the delete.
                ExecProcedure(G_objService, 2, 0, lDelOrderBillID, -1, "", "")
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
        ' After a successful delete of the loaded container, the object becomes a blank new
        ' record (key -1, status ADD).
        If lKey = lConBillID Then ClearData()
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one SvcConBill row into the fields and returns False when no row matches. Numeric
    ''' columns go through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate before
    ''' assignment. It sets neither the key nor the status; LoadFromDB handles both.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0
        Dim sSQL As String
        Dim ds As ADODB.Recordset

        sSQL = "Select * From SvcConBill Where ConBillID = " & lKey
        ds = G_objService.DB_ExecSelectSQL(sSQL, False)
        ' An empty result adds no error message here. LoadFromDB then takes its failure path and
        ' clears the object.
        If ds.EOF Then
            LoadDataFromDB = False
            ds.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' These column names must match those written by GetInsertSQL and GetUpdateSQL. A missing
        ' column raises an error here and jumps to L0.
        lOrderBillID = G_objService.SB_MyVal(ds.Fields("OrderBillID").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(ds.Fields("ContainerTypeNo").Value)
        strContainerCode = G_objService.SB_MyTrim(ds.Fields("ContainerCode").Value)
        strSealCode = G_objService.SB_MyTrim(ds.Fields("SealCode").Value)
        dtPackingDate = G_objService.DB_MyDate(ds.Fields("PackingDate").Value)
        strTruckCode = G_objService.SB_MyTrim(ds.Fields("TruckCode").Value)
        lTotalQty = G_objService.SB_MyVal(ds.Fields("TotalQty").Value)
        cTotalWt = G_objService.SB_MyVal(ds.Fields("TotalWt").Value)
        cTotalVol = G_objService.SB_MyVal(ds.Fields("TotalVol").Value)
        cConWt = G_objService.SB_MyVal(ds.Fields("ConWt").Value)
        strConBillNote = G_objService.SB_MyTrim(ds.Fields("ConBillNote").Value)
        lHBillID = G_objService.SB_MyVal(ds.Fields("HBillID").Value)
        strVessleCode = G_objService.SB_MyTrim(ds.Fields("VessleCode").Value)
        strCustomCode = G_objService.SB_MyTrim(ds.Fields("CustomCode").Value)
        lFullEmptyFlag = G_objService.SB_MyVal(ds.Fields("FullEmptyFlag").Value)
        strConObjNo = G_objService.SB_MyTrim(ds.Fields("ConObjNo").Value)
        strEIRCode = G_objService.SB_MyTrim(ds.Fields("EIRCode").Value)
        lConTruckType = G_objService.SB_MyVal(ds.Fields("ConTruckType").Value)
        lTruckBillID = G_objService.SB_MyVal(ds.Fields("TruckBillID").Value)
        strLoadingAddress = G_objService.SB_MyTrim(ds.Fields("LoadingAddress").Value)
        strConLinkMan = G_objService.SB_MyTrim(ds.Fields("ConLinkMan").Value)
        strConTel = G_objService.SB_MyTrim(ds.Fields("ConTel").Value)
        strConFax = G_objService.SB_MyTrim(ds.Fields("ConFax").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(ds.Fields("OrderVslvoyageID").Value)
        lOrderPortID = G_objService.SB_MyVal(ds.Fields("OrderPortID").Value)
        strTempratureF = G_objService.SB_MyTrim(ds.Fields("TempratureF").Value)
        strTempratureC = G_objService.SB_MyTrim(ds.Fields("TempratureC").Value)
        strDGClass = G_objService.SB_MyTrim(ds.Fields("DGClass").Value)
        strDGIMDG = G_objService.SB_MyTrim(ds.Fields("DGIMDG").Value)
        strDGUNNo = G_objService.SB_MyTrim(ds.Fields("DGUNNo").Value)
        strDGFlashPoint = G_objService.SB_MyTrim(ds.Fields("DGFlashPoint").Value)
        strConOPNote = G_objService.SB_MyTrim(ds.Fields("ConOPNote").Value)
        strConTrkStatus = G_objService.SB_MyTrim(ds.Fields("ConTrkStatus").Value)
        strIMOCode = G_objService.SB_MyTrim(ds.Fields("IMOCode").Value)
        lConOverFlag = G_objService.SB_MyVal(ds.Fields("ConOverFlag").Value)
        dtConOverDate = G_objService.DB_MyDate(ds.Fields("ConOverDate").Value)
        strConOverPersonNo = G_objService.SB_MyTrim(ds.Fields("ConOverPersonNo").Value)
        lOrderProfitID = G_objService.SB_MyVal(ds.Fields("OrderProfitID").Value)
        lConBillStatus = G_objService.SB_MyVal(ds.Fields("ConBillStatus").Value)
        lConMConID = G_objService.SB_MyVal(ds.Fields("ConMConID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(ds.Fields("TrkCarBillID").Value)
        cLenFront = G_objService.SB_MyVal(ds.Fields("LenFront").Value)
        cLenBack = G_objService.SB_MyVal(ds.Fields("LenBack").Value)
        cLenLeft = G_objService.SB_MyVal(ds.Fields("LenLeft").Value)
        cLenRight = G_objService.SB_MyVal(ds.Fields("LenRight").Value)
        cLenOver = G_objService.SB_MyVal(ds.Fields("LenOver").Value)
        lEDIFlag = G_objService.SB_MyVal(ds.Fields("EDIFlag").Value)
        dtEDIDate = G_objService.DB_MyDate(ds.Fields("EDIDate").Value)
        strEDIPersonNo = G_objService.SB_MyTrim(ds.Fields("EDIPersonNo").Value)
        lSOCFlag = G_objService.SB_MyVal(ds.Fields("SOCFlag").Value)
        ds.Close()
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' The recordset may be unassigned or already closed when the error occurs, so both checks
        ' are needed before closing it.
        If Not ds Is Nothing AndAlso ds.State <> ObjectStateEnum.adStateClosed Then ds.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every field back, not only the changed ones, keyed by the
    ''' current ConBillID. Text goes through SB_FormatSQLString inside single quotes, dates are
    ''' written as 'yyyy-MM-dd HH:mm:ss', and numbers are appended as VB converts them to strings.
    ''' Example: TotalWt 12.5 and key 42 give "...TotalWt=12.5,... Where ConBillID=42".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim sSQL As String
        sSQL = "Update SvcConBill Set "
        sSQL &= "OrderBillID=" & lOrderBillID & ","
        sSQL &= "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        sSQL &= "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        sSQL &= "SealCode='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        sSQL &= "PackingDate='" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL &= "TruckCode='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        sSQL &= "TotalQty=" & lTotalQty & ","
        sSQL &= "TotalWt=" & cTotalWt & ","
        sSQL &= "TotalVol=" & cTotalVol & ","
        sSQL &= "ConWt=" & cConWt & ","
        sSQL &= "ConBillNote='" & G_objService.SB_FormatSQLString(strConBillNote) & "',"
        sSQL &= "HBillID=" & lHBillID & ","
        sSQL &= "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        sSQL &= "CustomCode='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        sSQL &= "FullEmptyFlag=" & lFullEmptyFlag & ","
        sSQL &= "ConObjNo='" & G_objService.SB_FormatSQLString(strConObjNo) & "',"
        sSQL &= "EIRCode='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        sSQL &= "ConTruckType=" & lConTruckType & ","
        sSQL &= "TruckBillID=" & lTruckBillID & ","
        sSQL &= "LoadingAddress='" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        sSQL &= "ConLinkMan='" & G_objService.SB_FormatSQLString(strConLinkMan) & "',"
        sSQL &= "ConTel='" & G_objService.SB_FormatSQLString(strConTel) & "',"
        sSQL &= "ConFax='" & G_objService.SB_FormatSQLString(strConFax) & "',"
        sSQL &= "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        sSQL &= "OrderPortID=" & lOrderPortID & ","
        sSQL &= "TempratureF='" & G_objService.SB_FormatSQLString(strTempratureF) & "',"
        sSQL &= "TempratureC='" & G_objService.SB_FormatSQLString(strTempratureC) & "',"
        sSQL &= "DGClass='" & G_objService.SB_FormatSQLString(strDGClass) & "',"
        sSQL &= "DGIMDG='" & G_objService.SB_FormatSQLString(strDGIMDG) & "',"
        sSQL &= "DGUNNo='" & G_objService.SB_FormatSQLString(strDGUNNo) & "',"
        sSQL &= "DGFlashPoint='" & G_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        sSQL &= "ConOPNote='" & G_objService.SB_FormatSQLString(strConOPNote) & "',"
        sSQL &= "ConTrkStatus='" & G_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        sSQL &= "IMOCode='" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        sSQL &= "ConOverFlag=" & lConOverFlag & ","
        sSQL &= "ConOverDate='" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL &= "ConOverPersonNo='" & G_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        sSQL &= "OrderProfitID=" & lOrderProfitID & ","
        sSQL &= "ConBillStatus=" & lConBillStatus & ","
        sSQL &= "ConMConID=" & lConMConID & ","
        sSQL &= "TrkCarBillID=" & lTrkCarBillID & ","
        sSQL &= "LenFront=" & cLenFront & ","
        sSQL &= "LenBack=" & cLenBack & ","
        sSQL &= "LenLeft=" & cLenLeft & ","
        sSQL &= "LenRight=" & cLenRight & ","
        sSQL &= "LenOver=" & cLenOver & ","
        sSQL &= "EDIFlag=" & lEDIFlag & ","
        sSQL &= "EDIDate='" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL &= "EDIPersonNo='" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        ' The last assignment has no trailing comma, so the WHERE clause follows directly.
        sSQL &= "SOCFlag=" & lSOCFlag & ""
        sSQL &= " Where ConBillID=" & lConBillID
        GetUpdateSQL = sSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT for 50 data columns. ConBillID is not listed; SaveToDB gets the key back
    ''' from DB_GetInsertID. The column list and the value list are built in the same order and must
    ''' stay aligned. A new field needs an entry at the same position in both halves, with quotes
    ''' for text and dates.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim sSQL As String
        sSQL = "Insert Into SvcConBill ("
        sSQL = sSQL & "OrderBillID,"
        sSQL = sSQL & "ContainerTypeNo,"
        sSQL = sSQL & "ContainerCode,"
        sSQL = sSQL & "SealCode,"
        sSQL = sSQL & "PackingDate,"
        sSQL = sSQL & "TruckCode,"
        sSQL = sSQL & "TotalQty,"
        sSQL = sSQL & "TotalWt,"
        sSQL = sSQL & "TotalVol,"
        sSQL = sSQL & "ConWt,"
        sSQL = sSQL & "ConBillNote,"
        sSQL = sSQL & "HBillID,"
        sSQL = sSQL & "VessleCode,"
        sSQL = sSQL & "CustomCode,"
        sSQL = sSQL & "FullEmptyFlag,"
        sSQL = sSQL & "ConObjNo,"
        sSQL = sSQL & "EIRCode,"
        sSQL = sSQL & "ConTruckType,"
        sSQL = sSQL & "TruckBillID,"
        sSQL = sSQL & "LoadingAddress,"
        sSQL = sSQL & "ConLinkMan,"
        sSQL = sSQL & "ConTel,"
        sSQL = sSQL & "ConFax,"
        sSQL = sSQL & "OrderVslvoyageID,"
        sSQL = sSQL & "OrderPortID,"
        sSQL = sSQL & "TempratureF,"
        sSQL = sSQL & "TempratureC,"
        sSQL = sSQL & "DGClass,"
        sSQL = sSQL & "DGIMDG,"
        sSQL = sSQL & "DGUNNo,"
        sSQL = sSQL & "DGFlashPoint,"
        sSQL = sSQL & "ConOPNote,"
        sSQL = sSQL & "ConTrkStatus,"
        sSQL = sSQL & "IMOCode,"
        sSQL = sSQL & "ConOverFlag,"
        sSQL = sSQL & "ConOverDate,"
        sSQL = sSQL & "ConOverPersonNo,"
        sSQL = sSQL & "OrderProfitID,"
        sSQL = sSQL & "ConBillStatus,"
        sSQL = sSQL & "ConMConID,"
        sSQL = sSQL & "TrkCarBillID,"
        sSQL = sSQL & "LenFront,"
        sSQL = sSQL & "LenBack,"
        sSQL = sSQL & "LenLeft,"
        sSQL = sSQL & "LenRight,"
        sSQL = sSQL & "LenOver,"
        sSQL = sSQL & "EDIFlag,"
        sSQL = sSQL & "EDIDate,"
        sSQL = sSQL & "EDIPersonNo,"
        sSQL = sSQL & "SOCFlag"
        ' From here the values follow exactly the order of the column names above.
        sSQL = sSQL & ") Values("
        sSQL = sSQL & lOrderBillID & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        sSQL = sSQL & "'" & Format(dtPackingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        sSQL = sSQL & lTotalQty & ","
        sSQL = sSQL & cTotalWt & ","
        sSQL = sSQL & cTotalVol & ","
        sSQL = sSQL & cConWt & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConBillNote) & "',"
        sSQL = sSQL & lHBillID & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        sSQL = sSQL & lFullEmptyFlag & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConObjNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        sSQL = sSQL & lConTruckType & ","
        sSQL = sSQL & lTruckBillID & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConLinkMan) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConTel) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConFax) & "',"
        sSQL = sSQL & lOrderVslvoyageID & ","
        sSQL = sSQL & lOrderPortID & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strTempratureF) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strTempratureC) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDGClass) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDGIMDG) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDGUNNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDGFlashPoint) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConOPNote) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConTrkStatus) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        sSQL = sSQL & lConOverFlag & ","
        sSQL = sSQL & "'" & Format(dtConOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strConOverPersonNo) & "',"
        sSQL = sSQL & lOrderProfitID & ","
        sSQL = sSQL & lConBillStatus & ","
        sSQL = sSQL & lConMConID & ","
        sSQL = sSQL & lTrkCarBillID & ","
        sSQL = sSQL & cLenFront & ","
        sSQL = sSQL & cLenBack & ","
        sSQL = sSQL & cLenLeft & ","
        sSQL = sSQL & cLenRight & ","
        sSQL = sSQL & cLenOver & ","
        sSQL = sSQL & lEDIFlag & ","
        sSQL = sSQL & "'" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        sSQL = sSQL & lSOCFlag & ""
        sSQL = sSQL & ")"
        GetInsertSQL = sSQL
    End Function

    ''' <summary>
    ''' Resets the object to a blank new record. The status becomes ADD, key fields -1, counts,
    ''' flags and measures 0, and text "". PackingDate and ConOverDate become 1900-01-01 (a string
    ''' converted to Date under Option Strict Off), and EDIDate becomes today. A following SaveToDB
    ''' therefore inserts. Called by the constructor, by LoadFromDB on failure and by Delete.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
        lConBillID = -1
        ' Key fields use -1 for "none", while counts and flags use 0.
        lOrderBillID = -1
        strContainerTypeNo = ""
        strContainerCode = ""
        strSealCode = ""
        dtPackingDate = "1900-01-01"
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
        dtConOverDate = "1900-01-01"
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
        dtEDIDate = Today
        strEDIPersonNo = ""
        lSOCFlag = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by setters only when a value really changes. Only READ moves, to EDIT. ADD stays ADD
    ''' so an unsaved record still inserts, EDIT stays EDIT, and DELE stays DELE so SaveToDB still
    ''' refuses it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case (lObjStatus)
            Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD, CalvoBex.SysConst.SysObjStatusConstants.OSTATP_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_READ
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.OSTATP_DELE
        End Select
    End Sub

    '装箱以后，计算装箱主单的信息
    Public Function SetConBillTotal(ByVal lConBLID As Integer) As Boolean
        Dim sSQL As String
        Dim ds As ADODB.Recordset
        Dim bRet As Boolean
        bRet = False
        If lConBLID > 0 Then
            '计算SvcConBill的相关信息
            sSQL = "Select sum(ConQty),sum(ConWt),sum(ConVol) From SvcConDetail Where ConBillID=" & lConBLID
            ds = G_objService.DB_ExecSelectSQL(sSQL, False)
            ' An aggregate without GROUP BY returns one row even when there are no lines. In that
            ' case the sums are NULL and pass through SB_MyVal.
            If Not ds.EOF Then
                lTotalQty = G_objService.SB_MyVal(ds.Fields(0).Value)
                cTotalWt = G_objService.SB_MyVal(ds.Fields(1).Value)
                cTotalVol = G_objService.SB_MyVal(ds.Fields(2).Value)
            End If
            sSQL = "Update SvcConBill Set "
            sSQL = sSQL & "TotalQty=" & lTotalQty & ","
            sSQL = sSQL & "TotalWt=" & cTotalWt & ","
            sSQL = sSQL & "TotalVol=" & cTotalVol & ""
            sSQL = sSQL & " Where ConBillID=" & lConBLID
            G_objService.DB_ExecSelectSQL(sSQL, False)
            ' True means the update was sent. Its outcome is not checked.
            bRet = True
        End If
        SetConBillTotal = bRet
    End Function
    '重新加载分单
    Public Function ReloadDetail(Optional ByVal lKey As Integer = -1) As Boolean
        ' Rebuilds the detail lines of a container from scratch. It deletes its SvcConDetail rows,
        ' then adds one line for each house bill of the container's order bill. Negative keys
        ' return False; 0 passes the guard. At the end lKey becomes the loaded key and the totals
        ' are recomputed. Example: an order bill with three house bills gives three new lines,
        ' passed running counts 1, 2 and 3.
        Dim ds As New ADODB.Recordset
        Dim dtlCon As New SvcConDetail
        Dim i As Integer

        If lKey < 0 Then
            ReloadDetail = False
            Exit Function
        Else
            dtlCon.SetService(G_objService)
            ' Existing lines for this container are removed first, whatever created them.
            G_objService.DB_ExecSelectSQL("Delete SvcConDetail Where ConBillID=" & lKey, False)
            ' The join goes from the container to its order bill and on to every house bill of
            ' that order. It is read with a static, read-only cursor.
            G_objService.DB_GetRecordSet(ds, "Select SvcHBill.HBillID from SvcHBill,SvcConBill,SvcOrderBill Where SvcConBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And ConBillID=" & lKey, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            i = 0

            While Not ds.EOF
                ' One SvcConDetail instance is reused. ClearData plus a forced ADD status make
                ' each first save insert a new row instead of updating the previous one.
                dtlCon.ClearData()
                dtlCon.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSTATP_ADD
                dtlCon.ConBillID = lKey
                ' This first save produces ConDetailID, which LoadDefault needs together with the
                ' house bill key and the running count.
                dtlCon.SaveToDB()
                i = i + 1
                dtlCon.LoadDefault(dtlCon.ConDetailID, CInt(ds.Fields("HBillID").Value), i)
                ' The second save stores the values LoadDefault has set on the object.
                dtlCon.SaveToDB()
                ds.MoveNext()
            End While
            ds.Close()

            ' Only the key changes here. The other fields and the status keep their earlier
            ' values, except the three totals, which SetConBillTotal overwrites.
            lConBillID = lKey
            SetConBillTotal(lKey)
            ReloadDetail = True
        End If

    End Function
    '装箱
    Public Function VanAddHBill(ByVal lConBLID As Integer, ByVal bVanWhole As Boolean, ByVal lHBillID As Integer, ByVal lQty As Integer, ByVal dWT As Decimal, ByVal dVOL As Decimal) As Boolean
        ' Packs a house bill into container lConBLID by adding one SvcConDetail line and raising
        ' the house bill's packed quantity. Whole mode takes everything not yet packed. Partial
        ' mode uses the caller's quantity, weight and volume. Returns False if the house bill
        ' cannot be loaded (no message set here) or has no order bill. Otherwise it returns True
        ' after recomputing the container totals.
        Dim objCBDtl As New SvcConDetail
        Dim objHBill As New SvcCBPartBill
        objHBill.SetService(G_objService)
        objCBDtl.SetService(G_objService)

        Dim bRet As Boolean
        bRet = False
        If objHBill.LoadFromDB(lHBillID) Then
            If objHBill.Obj_HBill.OrderBillID <= 0 Then
                strErrorMsg = "分单未配主单,不能装箱!"
            Else
                If bVanWhole Then
                    '整票装箱
                    Dim ds As ADODB.Recordset
                    ' Sums the weight and volume already packed for this house bill across all
                    ' containers. With no lines, the sums are NULL and pass through SB_MyVal.
                    ds = G_objService.DB_ExecSelectSQL("Select Sum(ConWt) As ConWT,Sum(ConVol) AS ConVol From SvcConDetail Where HBillID=" & lHBillID, False)
                    If Not ds.EOF Then
                        ' Remaining = house bill total minus what is already packed. Example:
                        ' WeightCount 1000 with 400 packed gives ConWt 600; VolumnCount 8 with 3
                        ' packed gives ConVol 5.
                        objCBDtl.ConWt = (objHBill.Obj_Quantity.WeightCount - G_objService.SB_MyVal(ds.Fields("ConWT").Value))
                        objCBDtl.ConVol = (objHBill.Obj_Quantity.VolumnCount - G_objService.SB_MyVal(ds.Fields("ConVol").Value))
                    Else
                        objCBDtl.ConWt = objHBill.Obj_Quantity.WeightCount
                        objCBDtl.ConVol = objHBill.Obj_Quantity.VolumnCount
                    End If

                    objCBDtl.ConBillID = lConBLID
                    objCBDtl.OrderBillID = objHBill.Obj_HBill.OrderBillID
                    objCBDtl.HBillID = objHBill.Obj_HBill.HBillID
                    objCBDtl.ConPackage = objHBill.Obj_Quantity.Package
                    ' The remaining quantity comes from the counters on the quantity record, not
                    ' from the detail sums. Example: QuantityCount 50 with ConQtyCount 20 gives
                    ' ConQty 30, and ConQtyCount is then set to 50.
                    objCBDtl.ConQty = objHBill.Obj_Quantity.QuantityCount - objHBill.Obj_Quantity.ConQtyCount

                    objCBDtl.SaveToDB()
                    objHBill.Obj_Quantity.ConQtyCount = objHBill.Obj_Quantity.QuantityCount
                    objHBill.SaveToDB()
                Else
                    objCBDtl.ConBillID = lConBLID
                    objCBDtl.OrderBillID = objHBill.Obj_HBill.OrderBillID
                    objCBDtl.HBillID = objHBill.Obj_HBill.HBillID
                    objCBDtl.ConPackage = objHBill.Obj_Quantity.Package
                    objCBDtl.ConQty = lQty
                    objCBDtl.ConWt = dWT
                    objCBDtl.ConVol = dVOL

                    ' The counter grows by the requested quantity: lQty 5 on ConQtyCount 20 gives
                    ' 25.
                    objHBill.Obj_Quantity.ConQtyCount = objHBill.Obj_Quantity.ConQtyCount + lQty
                    objCBDtl.SaveToDB()
                    objHBill.SaveToDB()
                End If
                ' Recomputes from all detail lines of the container, so this object's total fields
                ' are overwritten too.
                SetConBillTotal(lConBLID)
                bRet = True
            End If
        End If
        VanAddHBill = bRet
    End Function
    '插入集装箱
    Private Sub OrderContainerInsert()
        ' Mirroring is switched by system value 165: when it evaluates to 0, no SvcOrderContainer
        ' row is made. Otherwise one row with count 1 takes this container's type, number and
        ' seal, plus the container, house bill and order bill keys. It runs after the insert, so
        ' ConBillID is already the new key.
        If Val(G_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        Dim objContainer As New SvcOrderContainer
        objContainer.SetService(G_objService)
        objContainer.ContainerTypeNo = strContainerTypeNo
        objContainer.ContainerCount = 1
        objContainer.ContainerCode = strContainerCode
        objContainer.SealCode = strSealCode
        objContainer.ConBillID = lConBillID
        objContainer.HBillID = lHBillID
        objContainer.OrderBillID = lOrderBillID
        objContainer.SaveToDB()

    End Sub
    '更新集装箱
    Private Sub OrderContainerUpdate()
        ' Uses the same switch. Only the first SvcOrderContainer row linked to this container is
        ' loaded, and only type, number and seal are copied. If no row exists, nothing is created.
        If Val(G_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        Dim ds As ADODB.Recordset
        ds = G_objService.DB_ExecSelectSQL("Select OrderContainerID From SvcOrderContainer Where ConBillID=" & lConBillID.ToString, False)
        If Not ds.EOF Then
            Dim objContainer As New SvcOrderContainer
            objContainer.SetService(G_objService)
            If objContainer.LoadFromDB(CInt(ds.Fields("OrderContainerID").Value)) Then
                objContainer.ContainerTypeNo = strContainerTypeNo
                objContainer.ContainerCode = strContainerCode
                objContainer.SealCode = strSealCode
                objContainer.SaveToDB()
            End If
        End If

    End Sub
    '删除集装箱
    Private Sub OrderContainerDelete(ByVal lConBLID As Integer)
        ' Uses the same switch and first-row lookup, but by the key passed in rather than the
        ' loaded one, because Delete may remove a container other than the loaded one.
        If Val(G_objService.DB_GetSystemValue(165)) = 0 Then Exit Sub
        Dim ds As ADODB.Recordset
        ds = G_objService.DB_ExecSelectSQL("Select OrderContainerID From SvcOrderContainer Where ConBillID=" & lConBLID.ToString, False)
        If Not ds.EOF Then
            Dim objContainer As New SvcOrderContainer
            objContainer.SetService(G_objService)
            objContainer.Delete(CInt(ds.Fields("OrderContainerID").Value))
        End If
    End Sub


End Class
