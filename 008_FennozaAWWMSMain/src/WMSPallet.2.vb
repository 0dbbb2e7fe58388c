''' <summary>
''' Represents one WMSPallet row and the pallet operations built around it and its WMSPalletDtl
''' details. Property setters move an objLoaded object to objModified through ChangeObjStatus;
''' SaveToDB inserts or updates according to that status, and LoadFromDB fills the fields and marks
''' the object objLoaded. The operations (building, shelving and moving pallets, details or serial
''' pieces, and changing a detail's goods, status or freeze flag) mostly use fresh helper instances,
''' split details, re-point WMSInItemDtl rows and finish with CheckTotal. Every database call goes
''' through G_objService, so SetService must succeed first. Failures return False and leave their
''' text in ErrorMessage.
''' </summary>
Public Class WMSPallet
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Load/edit state that SaveToDB switches on. It starts at 0 here and ClearData puts it back to
    ''' 0. ChangeObjStatus moves it only from objLoaded to objModified, while LoadFromDB, SaveToDB,
    ''' CopyFromDB and Delete set it directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Text of the last failure, read through ErrorMessage. ClearData leaves it alone, and the
    ''' error exits that use += (LoadFromDB, SaveToDB, Delete, LoadDataFromDB) append ErrorToString
    ''' to whatever text is already there, so it can hold text from more than one call.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Key of the row this object stands for; -1 after ClearData means no row. LoadFromDB and
    ''' Delete fall back to it when handed a negative key, SaveToDB fills it from the inserted row,
    ''' and GetUpdateSQL uses it in the Where clause.
    ''' </summary>
    Private lPalletID As Integer
    Private lInPreMainID As Integer
    Private lInMainID As Integer
    Private strPalletCode As String
    Private strPalletBarCode As String
    Private strLocationNo As String
    Private lClearFlag As Integer
    Private dtClearDate As Date
    Private strClearPersonNo As String
    Private strPalletFlowCode As String
    ''' <summary>
    ''' Held as Decimal despite the l prefix, matching the UseCount property; LoadDataFromDB fills
    ''' it through SB_MyVal and the SQL builders write it with CStr.
    ''' </summary>
    Private lUseCount As Decimal
    Private lAddType As Integer
    Private cPalletPkgQty As Decimal
    Private cPalletPcsQty As Decimal
    Private strPalletCargoNos As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strPalletCargoNames As String
    Private cOutPcsQty As Decimal
    Private cOutPkgQty As Decimal
    Private lPltLockType As Integer
    Private dtPltLockDate As Date
    Private dtChangeDate As Date
    Private strPltLockPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lCheckFlag As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    Private strUpLCPersonNo As String
    Private dtUpLCDate As Date
    Private cPalletWTQty As Decimal
    Private cPalletVolQty As Decimal
    Private cPalletOwnWTQty As Decimal
    Private lPltFreezeFlag As Integer
    ''' <summary>
    ''' ID of the detail produced by the latest split in MakeMovePallet or MakeMovePalletDtl,
    ''' exposed as PalletDtlID. ClearData does not reset it, so it keeps its value across loads;
    ''' MakeMoveInItemDtl reads it from the instance it used for the move.
    ''' </summary>
    Private lPalletDtlID As Integer = -1

    ''' <summary>
    ''' Every instance starts in the cleared state of ClearData: IDs -1, numbers and flags 0,
    ''' strings empty, dates 1900-01-01 and status 0.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

#Region "对象外部属性"
    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a live connection; otherwise it returns
    ''' False and leaves G_objService as it was. Every load, save and operation in this class calls
    ''' through G_objService, which is why the operation methods call SetService on each helper
    ''' object they create before using it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the status directly, without ChangeObjStatus, so a caller can force objNew
    ''' to make the next SaveToDB insert, or objLoaded to make it write nothing.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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
    ''' Unlike the other column setters, this one does not call ChangeObjStatus, so changing only
    ''' the key does not mark the object modified. GetUpdateSQL targets lPalletID, so a later update
    ''' goes to whichever row the key names at that moment.
    ''' </summary>
    Public Property PalletID() As Integer
        Get
            PalletID = lPalletID
        End Get
        Set(ByVal Value As Integer)
            lPalletID = Value
        End Set
    End Property
    ''' <summary>
    ''' Pattern shared by the column properties below: the field changes and ChangeObjStatus runs
    ''' only when the new value differs, so assigning an equal value leaves objLoaded in place and
    ''' SaveToDB writes nothing. VB string comparison treats Nothing as an empty string, so setting
    ''' Nothing over an empty field counts as no change.
    ''' </summary>
    Public Property PalletCode() As String
        Get
            PalletCode = strPalletCode
        End Get
        Set(ByVal Value As String)
            If strPalletCode <> Value Then
                strPalletCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletBarCode() As String
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set(ByVal Value As String)
            If strPalletBarCode <> Value Then
                strPalletBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An empty LocationNo means the pallet is not shelved: MakeShelve refuses a pallet whose
    ''' LocationNo is already filled, and Delete releases a location only when this is set.
    ''' </summary>
    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Key of the pallet's inbound order; ClearData sets it to -1. SaveToDB passes it to
    ''' ExecProcedure, and the move methods read WMSInMain.ConfirmFlag through it.
    ''' </summary>
    Public Property InMainID() As Integer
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
    Public Property ClearFlag() As Integer
        Get
            ClearFlag = lClearFlag
        End Get
        Set(ByVal Value As Integer)
            If lClearFlag <> Value Then
                lClearFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClearDate() As Date
        Get
            ClearDate = dtClearDate
        End Get
        Set(ByVal Value As Date)
            If dtClearDate <> Value Then
                dtClearDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClearPersonNo() As String
        Get
            ClearPersonNo = strClearPersonNo
        End Get
        Set(ByVal Value As String)
            If strClearPersonNo <> Value Then
                strClearPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled by SubSetFlowNo just before an insert, and only when still empty.
    ''' </summary>
    Public Property PalletFlowCode() As String
        Get
            PalletFlowCode = strPalletFlowCode
        End Get
        Set(ByVal Value As String)
            If strPalletFlowCode <> Value Then
                strPalletFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UseCount() As Decimal
        Get
            UseCount = lUseCount
        End Get
        Set(ByVal Value As Decimal)
            If lUseCount <> Value Then
                lUseCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddType() As Integer
        Get
            AddType = lAddType
        End Get
        Set(ByVal Value As Integer)
            If lAddType <> Value Then
                lAddType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletPkgQty() As Decimal
        Get
            PalletPkgQty = cPalletPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletPkgQty <> Value Then
                cPalletPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletPcsQty() As Decimal
        Get
            PalletPcsQty = cPalletPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletPcsQty <> Value Then
                cPalletPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal rewrites PalletCargoNos and PalletCargoNames in the database from the pallet's
    ''' details, so values set here last only until the next CheckTotal.
    ''' </summary>
    Public Property PalletCargoNos() As String
        Get
            PalletCargoNos = strPalletCargoNos
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNos <> Value Then
                strPalletCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maintained by CheckTotal: 1 once nothing is left on the pallet, 0 otherwise. The location
    ''' checks count only pallets whose OverFlag is 0.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletCargoNames() As String
        Get
            PalletCargoNames = strPalletCargoNames
        End Get
        Set(ByVal Value As String)
            If strPalletCargoNames <> Value Then
                strPalletCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPcsQty() As Decimal
        Get
            OutPcsQty = cOutPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPcsQty <> Value Then
                cOutPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPkgQty() As Decimal
        Get
            OutPkgQty = cOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPkgQty <> Value Then
                cOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PltLockType() As Integer
        Get
            PltLockType = lPltLockType
        End Get
        Set(ByVal Value As Integer)
            If lPltLockType <> Value Then
                lPltLockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PltLockDate() As Date
        Get
            PltLockDate = dtPltLockDate
        End Get
        Set(ByVal Value As Date)
            If dtPltLockDate <> Value Then
                dtPltLockDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB replaces this with Now when it inserts, so a value set before the first save
    ''' matters only for later updates.
    ''' </summary>
    Public Property ChangeDate() As Date
        Get
            ChangeDate = dtChangeDate
        End Get
        Set(ByVal Value As Date)
            If dtChangeDate <> Value Then
                dtChangeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PltLockPersonNo() As String
        Get
            PltLockPersonNo = strPltLockPersonNo
        End Get
        Set(ByVal Value As String)
            If strPltLockPersonNo <> Value Then
                strPltLockPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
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
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UpLCPersonNo() As String
        Get
            UpLCPersonNo = strUpLCPersonNo
        End Get
        Set(ByVal Value As String)
            If strUpLCPersonNo <> Value Then
                strUpLCPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UpLCDate() As Date
        Get
            UpLCDate = dtUpLCDate
        End Get
        Set(ByVal Value As Date)
            If dtUpLCDate <> Value Then
                dtUpLCDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletWTQty() As Decimal
        Get
            PalletWTQty = cPalletWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletWTQty <> Value Then
                cPalletWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletVolQty() As Decimal
        Get
            PalletVolQty = cPalletVolQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletVolQty <> Value Then
                cPalletVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletOwnWTQty() As Decimal
        Get
            PalletOwnWTQty = cPalletOwnWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cPalletOwnWTQty <> Value Then
                cPalletOwnWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PltFreezeFlag() As Integer
        Get
            PltFreezeFlag = lPltFreezeFlag
        End Get
        Set(ByVal Value As Integer)
            If lPltFreezeFlag <> Value Then
                lPltFreezeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainID <> Value Then
                lInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set and read without touching the status; it is not a column, so neither GetInsertSQL nor
    ''' GetUpdateSQL writes it.
    ''' </summary>
    Public Property PalletDtlID() As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            lPalletDtlID = Value
        End Set
    End Property
#End Region
#Region "对象操作外部函数"
    ''' <summary>
    ''' Reads row lKey into this object through LoadDataFromDB. A negative lKey falls back to the
    ''' current PalletID, and if that is negative too the call returns False before any state
    ''' changes. On success PalletID becomes lKey and the status objLoaded; any failure, whether a
    ''' missing row, no connection or a runtime error, goes to L1, which wipes every field with
    ''' ClearData.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect() = True Then
            If (LoadDataFromDB(lKey) = False) Then GoTo L1

            lPalletID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Set only on the success path, after lPalletID, so a failed load never leaves a
        ' half-filled object marked objLoaded.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
        Exit Function

L1:
        ' ClearData sets PalletID to -1 and the status to 0, so after a failed load the object no
        ' longer refers to the row it held before the call.
        ClearData()
        strErrorMsg += ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Finds a pallet by barcode and loads it through LoadFromDB. When several rows share the
    ''' barcode, the descending order makes the highest PalletID win. An empty barcode or no match
    ''' returns False with a message and loads nothing.
    ''' </summary>
    Public Function LoadFromDBByBarCode(ByVal strBarCode As String) As Boolean
        Dim oRst As ADODB.Recordset
        Dim strSQL As String

        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return False
        End If

        strSQL = "Select PalletID From WMSPallet" & _
                 " Where PalletBarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "'" & _
                 " Order By PalletID DESC"
        oRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If oRst.EOF = False Then
            Return LoadFromDB(G_objService.SB_MyVal(oRst.Fields("PalletID").Value))
        Else
            strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Turns this object into an unsaved copy, so the next SaveToDB inserts a new row. If this key
    ''' is already loaded, no read is made; either way PalletID becomes -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then
            Return False
        ElseIf (lKey = lPalletID And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded)) Then
            ' PalletFlowCode is carried over with the other fields, so SubSetFlowNo finds it
            ' non-empty and the inserted copy keeps the source's flow code.
            lPalletID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            lPalletID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes this object according to its status: objNew inserts, objModified updates, objLoaded
    ''' returns True without touching the database, and any other value fails with a message. After
    ''' a successful insert or update it calls ExecProcedure with this pallet's InMainID. Errors go
    ''' to L2, which appends ErrorToString to the message.
    ''' </summary>
    Public Function SaveToDB(Optional ByVal lType As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.objNew
                    ' The insert stamps ChangeDate with the current time and fills an empty
                    ' PalletFlowCode before the SQL is built, so both values reach the new row.
                    dtChangeDate = Now()
                    SubSetFlowNo()
                    strSQL = GetInsertSQL()
                    lPalletID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A returned ID of 0 or less counts as a failed insert; lPalletID keeps that
                    ' value and the status stays objNew.
                    If lPalletID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                        SaveToDB = True
                        ExecProcedure(G_objService, 200, 5, lInMainID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.objModified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                        SaveToDB = True
                        ExecProcedure(G_objService, 200, 5, lInMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' A loaded object with no changes needs no write, so this case also skips
                ' ExecProcedure.
                Case CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function


L2:
        strErrorMsg += ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes pallet lKey, or the current PalletID when lKey is negative, together with its
    ''' details. The pallet is loaded first, so this object's fields hold its LocationNo and log
    ''' data; SubCheckDelete then refuses confirmed, shipped or allocated pallets; each detail goes
    ''' through WMSPalletDtl.Delete; then the pallet row goes, its location is released and a log is
    ''' written. The load replaces whatever this object held before.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bRetCode As Boolean

        On Error GoTo L1

        bRetCode = False
        If lKey < 0 Then lKey = lPalletID
        If lKey < 0 Then
            bRetCode = False
            strErrorMsg = "请输入编号!"
            Return bRetCode
        Else
            bRetCode = False
            If G_objService.DB_IsConnect() = True Then
                If LoadFromDB(lKey) = False Then
                    strErrorMsg = "装载WMSPallet错误!"
                    Return False
                End If
                If SubCheckDelete(lKey) = False Then
                    Return False
                End If
                '删除对应的子对象
                Dim oDtl As WMSPalletDtl
                oDtl = New WMSPalletDtl()
                oDtl.SetService(G_objService)
                Dim ors As ADODB.Recordset
                ors = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where PalletID=" & lKey, False)
                ' Details are deleted one at a time through one reused WMSPalletDtl, and the loop
                ' stops at the first failure, so details deleted before it stay deleted while the
                ' pallet row remains.
                While (ors.EOF = False)
                    If oDtl.Delete(CInt(ors.Fields("PalletDtlID").Value)) = False Then
                        strErrorMsg = "删除PalletDtl错误!" & oDtl.ErrorMessage
                        Return False
                    End If
                    ors.MoveNext()
                End While
                strSQL = "Delete From WMSPallet" & _
                         " Where PalletID= " & CStr(lKey)
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
                    bRetCode = True
                    ' Release runs only when the loaded pallet had a location; a pallet never
                    ' shelved has an empty LocationNo and nothing to release.
                    If strLocationNo.Length > 0 Then
                        Dim oLoc As MTLocation
                        oLoc = New MTLocation()
                        oLoc.SetService(G_objService)
                        oLoc.MakeLocationRelease(strLocationNo, 5)
                    End If
                    '记录日志
                    SubMakeLogDelete()
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                bRetCode = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo L1
            End If

        End If

        ' Reached only after the row delete succeeds. ClearData runs after SubMakeLogDelete
        ' because the log text is built from these fields; it also puts the status back to 0 and
        ' PalletID to -1.
        ClearData()
        Return bRetCode

L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function
#End Region
#Region "对象操作内部函数"
    ''' <summary>
    ''' Runs one Select * by PalletID and copies each column into its field, trimming strings with
    ''' SB_MyTrim, converting numbers with SB_MyVal and dates with DB_MyDate. It sets neither
    ''' lPalletID nor the status; LoadFromDB does that after a True result. No row returns False
    ''' with the fields untouched, and a runtime error closes a still-open recordset before
    ''' returning False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim ors As ADODB.Recordset
        On Error GoTo L0

        ors = G_objService.DB_ExecSelectSQL("Select * From WMSPallet" & _
                                         " Where PalletID = " & CStr(lKey), False)
        If ors.EOF = True Then
            LoadDataFromDB = False
            ors.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strPalletCode = G_objService.SB_MyTrim(ors.Fields("PalletCode").Value)
        strPalletBarCode = G_objService.SB_MyTrim(ors.Fields("PalletBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(ors.Fields("LocationNo").Value)
        lInMainID = G_objService.SB_MyVal(ors.Fields("InMainID").Value)
        lInPreMainID = G_objService.SB_MyVal(ors.Fields("InPreMainID").Value)
        lClearFlag = G_objService.SB_MyVal(ors.Fields("ClearFlag").Value)
        dtClearDate = G_objService.DB_MyDate(ors.Fields("ClearDate").Value)
        strClearPersonNo = G_objService.SB_MyTrim(ors.Fields("ClearPersonNo").Value)
        strPalletFlowCode = G_objService.SB_MyTrim(ors.Fields("PalletFlowCode").Value)
        lUseCount = G_objService.SB_MyVal(ors.Fields("UseCount").Value)
        lAddType = G_objService.SB_MyVal(ors.Fields("AddType").Value)
        cPalletPkgQty = G_objService.SB_MyVal(ors.Fields("PalletPkgQty").Value)
        cPalletPcsQty = G_objService.SB_MyVal(ors.Fields("PalletPcsQty").Value)
        strPalletCargoNos = G_objService.SB_MyTrim(ors.Fields("PalletCargoNos").Value)
        lOverFlag = G_objService.SB_MyVal(ors.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(ors.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(ors.Fields("OverPersonNo").Value)
        strPalletCargoNames = G_objService.SB_MyTrim(ors.Fields("PalletCargoNames").Value)
        cOutPcsQty = G_objService.SB_MyVal(ors.Fields("OutPcsQty").Value)
        cOutPkgQty = G_objService.SB_MyVal(ors.Fields("OutPkgQty").Value)
        lPltLockType = G_objService.SB_MyVal(ors.Fields("PltLockType").Value)
        dtPltLockDate = G_objService.DB_MyDate(ors.Fields("PltLockDate").Value)
        dtChangeDate = G_objService.DB_MyDate(ors.Fields("ChangeDate").Value)
        strPltLockPersonNo = G_objService.SB_MyTrim(ors.Fields("PltLockPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(ors.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(ors.Fields("MakingPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(ors.Fields("CheckFlag").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(ors.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(ors.Fields("CheckDate").Value)
        strUpLCPersonNo = G_objService.SB_MyTrim(ors.Fields("UpLCPersonNo").Value)
        dtUpLCDate = G_objService.DB_MyDate(ors.Fields("UpLCDate").Value)
        cPalletWTQty = G_objService.SB_MyVal(ors.Fields("PalletWTQty").Value)
        cPalletVolQty = G_objService.SB_MyVal(ors.Fields("PalletVolQty").Value)
        cPalletOwnWTQty = G_objService.SB_MyVal(ors.Fields("PalletOwnWTQty").Value)
        lPltFreezeFlag = G_objService.SB_MyVal(ors.Fields("PltFreezeFlag").Value)
        ors.Close()

        Exit Function

L0:
        strErrorMsg += ErrorToString()
        If Not ors Is Nothing AndAlso ors.State = ADODB.ObjectStateEnum.adStateOpen Then ors.Close()
        Return False
    End Function
    ''' <summary>
    ''' Builds one Update that writes every column from the fields, changed or not, so the row ends
    ''' up matching this object. Strings go through SB_FormatSQLString inside quotes, dates use the
    ''' yyyy-MM-dd HH:mm:ss format, so the cleared date becomes '1900-01-01 00:00:00', and numbers
    ''' use CStr. The Where clause uses lPalletID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSPallet" & _
                 " Set "
        strSQL = strSQL & "PalletCode='" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSQL = strSQL & "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "InMainID=" & CStr(lInMainID) & ","
        strSQL = strSQL & "ClearFlag=" & CStr(lClearFlag) & ","
        strSQL = strSQL & "ClearDate='" & Format(dtClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ClearPersonNo='" & G_objService.SB_FormatSQLString(strClearPersonNo) & "',"
        strSQL = strSQL & "PalletFlowCode='" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSQL = strSQL & "UseCount=" & CStr(lUseCount) & ","
        strSQL = strSQL & "AddType=" & CStr(lAddType) & ","
        strSQL = strSQL & "PalletPkgQty=" & CStr(cPalletPkgQty) & ","
        strSQL = strSQL & "PalletPcsQty=" & CStr(cPalletPcsQty) & ","
        strSQL = strSQL & "PalletCargoNos='" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "PalletCargoNames='" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSQL = strSQL & "OutPcsQty=" & CStr(cOutPcsQty) & ","
        strSQL = strSQL & "OutPkgQty=" & CStr(cOutPkgQty) & ","
        strSQL = strSQL & "PltLockType=" & CStr(lPltLockType) & ","
        strSQL = strSQL & "PltLockDate='" & Format(dtPltLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ChangeDate='" & Format(dtChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PltLockPersonNo='" & G_objService.SB_FormatSQLString(strPltLockPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CheckFlag=" & CStr(lCheckFlag) & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UpLCPersonNo='" & G_objService.SB_FormatSQLString(strUpLCPersonNo) & "',"
        strSQL = strSQL & "UpLCDate='" & Format(dtUpLCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PalletWTQty=" & CStr(cPalletWTQty) & ","
        strSQL = strSQL & "PalletVolQty=" & CStr(cPalletVolQty) & ","
        strSQL = strSQL & "PalletOwnWTQty=" & CStr(cPalletOwnWTQty) & ","
        strSQL = strSQL & "PltFreezeFlag=" & CStr(lPltFreezeFlag) & ","
        ' The last column has no trailing comma because the Where clause follows directly; a
        ' column added after it has to move the comma.
        strSQL = strSQL & "InPreMainID=" & CStr(lInPreMainID) & ""
        strSQL = strSQL & " Where PalletID=" & CStr(lPalletID)

        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds the Insert with the same columns and formats as GetUpdateSQL. PalletID is left out;
    ''' SaveToDB takes the new key from DB_GetInsertID. Columns and values are matched by position,
    ''' so a new column must go at the same place in both halves.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSPallet ("
        strSQL = strSQL & "PalletCode,"
        strSQL = strSQL & "PalletBarCode,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "ClearFlag,"
        strSQL = strSQL & "ClearDate,"
        strSQL = strSQL & "ClearPersonNo,"
        strSQL = strSQL & "PalletFlowCode,"
        strSQL = strSQL & "UseCount,"
        strSQL = strSQL & "AddType,"
        strSQL = strSQL & "PalletPkgQty,"
        strSQL = strSQL & "PalletPcsQty,"
        strSQL = strSQL & "PalletCargoNos,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "PalletCargoNames,"
        strSQL = strSQL & "OutPcsQty,"
        strSQL = strSQL & "OutPkgQty,"
        strSQL = strSQL & "PltLockType,"
        strSQL = strSQL & "PltLockDate,"
        strSQL = strSQL & "ChangeDate,"
        strSQL = strSQL & "PltLockPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "UpLCPersonNo,"
        strSQL = strSQL & "UpLCDate,"
        strSQL = strSQL & "PalletWTQty,"
        strSQL = strSQL & "PalletVolQty,"
        strSQL = strSQL & "PalletOwnWTQty,"
        strSQL = strSQL & "PltFreezeFlag,"
        strSQL = strSQL & "InPreMainID"
        ' For example InMainID 7 and ClearFlag 0 appear in the value half as 7,0, between the
        ' quoted LocationNo and the quoted ClearDate, which for a cleared object reads '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & CStr(lInMainID) & ","
        strSQL = strSQL & CStr(lClearFlag) & ","
        strSQL = strSQL & "'" & Format(dtClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClearPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletFlowCode) & "',"
        strSQL = strSQL & CStr(lUseCount) & ","
        strSQL = strSQL & CStr(lAddType) & ","
        strSQL = strSQL & CStr(cPalletPkgQty) & ","
        strSQL = strSQL & CStr(cPalletPcsQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCargoNos) & "',"
        strSQL = strSQL & CStr(lOverFlag) & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletCargoNames) & "',"
        strSQL = strSQL & CStr(cOutPcsQty) & ","
        strSQL = strSQL & CStr(cOutPkgQty) & ","
        strSQL = strSQL & CStr(lPltLockType) & ","
        strSQL = strSQL & "'" & Format(dtPltLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltLockPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & CStr(lCheckFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpLCPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtUpLCDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(cPalletWTQty) & ","
        strSQL = strSQL & CStr(cPalletVolQty) & ","
        strSQL = strSQL & CStr(cPalletOwnWTQty) & ","
        strSQL = strSQL & CStr(lPltFreezeFlag) & ","
        strSQL = strSQL & CStr(lInPreMainID) & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every column field to its empty value: IDs -1, counts and flags 0, strings empty,
    ''' dates 1900-01-01, and the status to 0. It leaves strErrorMsg, lPalletDtlID and G_objService
    ''' as they are. It is public because callers clear a WMSPallet before reuse, as MakePallet does
    ''' on its helper instance.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lPalletID = -1
        strPalletCode = ""
        strPalletBarCode = ""
        strLocationNo = ""
        lInMainID = -1
        lClearFlag = 0
        ' 1900-01-01 is the date this class uses for an unset date; the SQL builders write it to
        ' the row like any other date.
        dtClearDate = CDate("1900-01-01")
        strClearPersonNo = ""
        strPalletFlowCode = ""
        lUseCount = 0
        lAddType = 0
        cPalletPkgQty = 0
        cPalletPcsQty = 0
        strPalletCargoNos = ""
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strPalletCargoNames = ""
        cOutPcsQty = 0
        cOutPkgQty = 0
        lPltLockType = 0
        dtPltLockDate = CDate("1900-01-01")
        dtChangeDate = CDate("1900-01-01")
        strPltLockPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")
        strUpLCPersonNo = ""
        dtUpLCDate = CDate("1900-01-01")
        cPalletWTQty = 0
        cPalletVolQty = 0
        cPalletOwnWTQty = 0
        lPltFreezeFlag = 0
        lInPreMainID = -1
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Marks the object dirty after a setter changes a field. Only objLoaded moves, to objModified:
    ''' a new object stays objNew so SaveToDB still inserts, a modified one stays modified, and
    ''' objRefUsed or any other value, such as the 0 left by ClearData, is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.objNew
                '无动作
            Case CalvoBex.SysConst.SysObjStatusConstants.objModified
                '无动作
            Case CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objModified
            Case CalvoBex.SysConst.SysObjStatusConstants.objRefUsed
                '无动作
        End Select
    End Sub
    ''' <summary>
    ''' Generates a flow number only when PalletFlowCode is empty, so a code set by the caller or
    ''' carried over by CopyFromDB is kept. SaveToDB calls it just before building the Insert.
    ''' </summary>
    Private Sub SubSetFlowNo()
        If strPalletFlowCode.Length = 0 Then
            '得到流水号信息
            strPalletFlowCode = G_objService.FL_GenerateFlowNo(EnumFlowType.Flow_WMSPallet, "")
        End If
    End Sub
    '检查库位是否可以存储新的托盘
    Public Function SubCheckLocationNoInsert(ByVal strNo As String) As Boolean
        ' Checks whether location strNo accepts another pallet under the rules read through
        ' MTLocation: MixPalletFlag, MixCargoFlag and MixOrderFlag each turn on one check when 0.
        ' Only pallets with OverFlag 0 are counted. If the location does not load, no check runs
        ' and the result is True.
        Dim oLoc As MTLocation
        Dim ors As ADODB.Recordset
        Dim strSQL As String

        oLoc = New MTLocation()
        oLoc.SetService(G_objService)
        If oLoc.LoadFromDB(strNo) = True Then
            ' With MixPalletFlag 0, any open pallet already on the location is enough to refuse.
            If oLoc.MixPalletFlag = 0 Then
                strSQL = "Select  distinct  WMSPallet.LocationNo,InMainID from WMSPallet" & _
                            " Where WMSPallet.OverFlag=0 and WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not (ors.EOF) Then
                    strErrorMsg = "所填库位不允许重复装托"
                    Return False
                End If
            End If

            ' Collects the distinct cargo, code and style combinations among goods already on open
            ' pallets at this location. The goods being added are not part of the query, so only
            ' what is already stored is judged.
            If oLoc.MixCargoFlag = 0 Then
                strSQL = "Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo  from WMSPalletDtl,WMSPallet,WMSInItem" & _
                            " Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID " & _
                            " and  WMSPallet.OverFlag=0  " & _
                            " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not (ors.EOF) Then
                    ' Refuses when more than one combination is already present. For example two
                    ' open pallets holding the same cargo, code and style give one distinct row
                    ' and pass; a second style makes two rows and is refused.
                    If ors.RecordCount > 1 Then
                        strErrorMsg = "所填库位不允许混储"
                        Return False
                    End If
                End If
            End If

            ' Same test on distinct CustomerCode, reached through each detail's inbound item and
            ' its WMSInMain; two or more customers already on the location refuse.
            If oLoc.MixOrderFlag = 0 Then
                strSQL = "Select distinct CustomerCode  from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain" & _
                            " Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSInItem.InMainID=WMSInMain.InMainID " & _
                            "  and  WMSPallet.OverFlag=0  " & _
                            " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not (ors.EOF) Then
                    If ors.RecordCount > 1 Then
                        strErrorMsg = "所填库位不允许混批"
                        Return False
                    End If
                End If
            End If
        End If

        Return True
    End Function
    '修改库位检查,考虑到用户可能什么都不修改，直接在检库方法中排除现有库位不修改的情况
    Public Function SubCheckLocation(ByVal strNo As String) As Boolean

        ' Check for an existing pallet whose location is edited. It loads the saved copy of this
        ' pallet by lPalletID and compares its LocationNo with this object's strLocationNo; each
        ' check runs only when they differ, so saving without a move passes. Here a check refuses
        ' only when its query returns exactly one row, unlike the more-than-one test in
        ' SubCheckLocationNoInsert. If the saved pallet or the location fails to load, the result
        ' is True.
        Dim oLoc As MTLocation
        Dim ors As ADODB.Recordset
        Dim strSQL As String
        Dim oPallet As WMSPallet

        oLoc = New MTLocation()
        oLoc.SetService(G_objService)

        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(lPalletID) = True Then
            If oLoc.LoadFromDB(strNo) = True Then
                If oLoc.MixPalletFlag = 0 Then
                    If oPallet.LocationNo <> strLocationNo Then
                        strSQL = "Select  distinct  WMSPallet.LocationNo,InMainID from WMSPallet" & _
                                    " Where WMSPallet.OverFlag=0 and WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not (ors.EOF) Then
                            If ors.RecordCount = 1 Then
                                strErrorMsg = "所填库位不允许重复装托"
                                Return False
                            End If
                        End If
                    End If
                End If

                If oLoc.MixCargoFlag = 0 Then

                    If oPallet.LocationNo <> strLocationNo Then
                        strSQL = "Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo from WMSPalletDtl,WMSPallet,WMSInItem" & _
                                    " Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID " & _
                                    " and  WMSPallet.OverFlag=0 " & _
                                    " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not (ors.EOF) Then
                            If ors.RecordCount = 1 Then
                                strErrorMsg = "所填库位不允许混储"
                                Return False
                            End If
                        End If
                    End If
                End If

                If oLoc.MixOrderFlag = 0 Then
                    If oPallet.LocationNo <> strLocationNo Then
                        strSQL = "Select distinct CustomerCode  from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain" & _
                                    " Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSInItem.InMainID=WMSInMain.InMainID" & _
                                    " and WMSPallet.OverFlag=0  " & _
                                    " and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strNo) & "' "
                        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                        If Not (ors.EOF) Then
                            If ors.RecordCount = 1 Then
                                strErrorMsg = "所填库位不允许混批"
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return True
    End Function
    '移整托
    Public Function MakeMovePallet(ByVal lMyPalletID As Integer, ByVal strNewLocationNo As String, ByVal strNewPalletBarCode As String, ByVal strLogNote As String) As Boolean

        ' bMoveAll becomes True when any detail with pieces left has OutPcsQty above 0, that is,
        ' the pallet has already shipped something; whatever its name, it selects the split paths
        ' below. Together with whether strNewPalletBarCode names an existing pallet, it picks one
        ' of four paths.
        Dim bMoveAll As Boolean
        Dim lMergerPalletID As Integer
        Dim strSQL As String
        Dim strLogInfo As String
        Dim oLoc As MTLocation
        Dim ors As ADODB.Recordset
        Dim ors2 As ADODB.Recordset
        Dim strLocationNoOld As String

        ' SubIsCanMoveToLocation receives strErrorMsg, so a refusal there leaves its text for
        ' ErrorMessage.
        If SubIsCanMoveToLocation(G_objService, strNewLocationNo, strErrorMsg) = False Then
            Return False
        End If

        Dim oPallet As WMSPallet
        oPallet = New WMSPallet
        oPallet.SetService(G_objService)
        ' The source pallet is loaded into a separate instance; this object's own fields are not
        ' used as the source.
        If oPallet.LoadFromDB(lMyPalletID) = False Then
            strErrorMsg = oPallet.ErrorMessage
            Return False
        End If


        ' Refuses while the source pallet's inbound order has ConfirmFlag below 1. If no WMSInMain
        ' row matches, the move is allowed.
        ors2 = G_objService.DB_ExecSelectSQL("Select WMSInMain.ConfirmFlag From WMSInMain Where WMSInMain.InMainID=" & oPallet.InMainID, False)

        If ors2.EOF = False Then
            If G_objService.SB_MyVal(ors2.Fields("ConfirmFlag").Value) < 1 Then
                strErrorMsg = "入库未完成，不可操作！"
                Return False
            End If
        End If

        ' Kept before anything changes so each log line can show the old location.
        strLocationNoOld = oPallet.LocationNo
        If oPallet.LocationNo = strNewLocationNo Then
            strErrorMsg = "目标库位和当前库位不能相同，不可移位!"
            Return False
        End If
        ' Any allocated-but-unshipped or frozen goods on the pallet refuse the whole move.
        If SubIsAllocatePallet(G_objService, lMyPalletID) = True Then
            strErrorMsg = "此托盘下有已配货未出库货物，不可移位!"
            Return False
        End If
        If SubIsFreezePallet(G_objService, lMyPalletID) = True Then
            strErrorMsg = "此托盘下有已冻结货物，不可移位!"
            Return False
        End If

        oLoc = New MTLocation()
        oLoc.SetService(G_objService)

        ' Only details with pieces left, PalletInCount minus OutPcsQty above 0, are moved. A
        ' static cursor is requested because the rows are walked once here to set bMoveAll and
        ' again after MoveFirst in the split paths. No such detail means there is nothing to move.
        strSQL = "Select PalletDtlID,PalletInCount,WMSPalletDtl.OutPcsQty,WMSInItem.InItemBarCodeQty" & _
                " From WMSPalletDtl,WMSInItem" & _
                " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And (WMSPalletDtl.PalletID=" & CStr(lMyPalletID) & ")" & _
                " And ((WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0)"
        ors = New ADODB.Recordset
        G_objService.DB_GetRecordSet(ors, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If ors.EOF = True Then
            strErrorMsg = "此托盘下没可移货物，请检查!"
            Return False
        Else
            bMoveAll = False
            While (ors.EOF = False)
                If G_objService.SB_MyVal(ors.Fields("OutPcsQty").Value) > 0 Then bMoveAll = True
                ors.MoveNext()
            End While
            lMergerPalletID = -1
            ors2 = New ADODB.Recordset
            ' A non-empty strNewPalletBarCode is looked up as a merge target. The join with
            ' WMSInMain means a pallet without an inbound row is not found, and when several rows
            ' match, the first one returned is taken. A found pallet whose inbound order is
            ' unconfirmed refuses the move.
            If strNewPalletBarCode.Length > 0 Then
                ors2 = G_objService.DB_ExecSelectSQL("Select PalletID,WMSInMain.ConfirmFlag From WMSPallet,WMSInMain Where WMSPallet.InMainID=WMSInMain.InMainID And PalletBarCode='" & G_objService.SB_FormatSQLString(strNewPalletBarCode) & "'", False)
                If ors2.EOF = False Then
                    lMergerPalletID = G_objService.SB_MyVal(ors2.Fields("PalletID").Value)
                    If G_objService.SB_MyVal(ors2.Fields("ConfirmFlag").Value) < 1 Then
                        strErrorMsg = "目标托盘对应入库未完成，不可操作！"
                        Return False
                    End If
                End If
            End If
            ' lMergerPalletID below 1 means no target pallet, so the goods keep or get a pallet of
            ' their own.
            If lMergerPalletID < 1 Then
                ' Nothing shipped and no target: the pallet row itself gets the new location, so
                ' its details and serial rows need no change. If the update fails, no branch
                ' returns and the function ends with False and no message of its own.
                If bMoveAll = False Then
                    '原托盘里一件货都没有出过
                    '一件货物的托盘移动，在指定库位没有对应托盘，在原托盘上直接更改库位，增加相应的日志，状态和原始的保持一致
                    '日志可有可无；
                    strSQL = "Update WMSPallet Set ChangeDate=GetDate(),LocationNo='" & G_objService.SB_FormatSQLString(strNewLocationNo) & "' Where PalletID=" & CStr(lMyPalletID)
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        oLoc.MakeLocationOccupy(strNewLocationNo, EnumLocationOccupy.Occupy_Pallet_WMS, lMyPalletID)
                        oLoc.MakeLocationRelease(oPallet.LocationNo, EnumLocationOccupy.Occupy_Pallet_WMS)
                        strLogInfo = "整托移位(直接更改为目标库位)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strLocationNoOld & "  PalletID：" & CStr(lMyPalletID)
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLogInfo, -1, -1, oPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strLocationNoOld, strNewLocationNo, G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_NAME))
                        Return True
                    End If
                Else
                    '已出库过货物
                    '在指定库位对应托盘有出库货物，分出除货物，重新生成相同状态的另一个托盘，状态指的是托盘内批次，装托时间，生产日期等信息一致
                    Dim oNewPallet As WMSPallet
                    ' Shipped goods and no target: a new pallet is created at the target location
                    ' and every remaining piece is split onto it, while the shipped quantities
                    ' stay on the source. With no new barcode given, the new pallet takes the
                    ' source's barcode and the source is renamed below with a -X suffix, so the
                    ' two rows carry different barcodes.
                    oNewPallet = New WMSPallet
                    oNewPallet.SetService(G_objService)
                    If strNewPalletBarCode.Length = 0 Then
                        oNewPallet.PalletBarCode = oPallet.PalletBarCode '使用原托条码
                    Else
                        oNewPallet.PalletBarCode = strNewPalletBarCode
                    End If

                    oNewPallet.LocationNo = strNewLocationNo
                    oNewPallet.InMainID = oPallet.InMainID
                    oNewPallet.ChangeDate = Now
                    oNewPallet.MakingDate = Now
                    oNewPallet.MakingPersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)
                    ' If the new pallet cannot be saved, nothing else runs and the function ends
                    ' with False.
                    If oNewPallet.SaveToDB() = True Then
                        If strNewPalletBarCode.Length = 0 Then
                            ' RTrim drops trailing spaces before -X is appended; for example a
                            ' stored 'P100 ' becomes 'P100-X'.
                            strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PalletBarCode=RTrim(PalletBarCode)+'-X' Where PalletID=" & CStr(oPallet.PalletID)
                        Else
                            strSQL = "Update WMSPallet Set ChangeDate=GetDate() Where PalletID=" & CStr(oPallet.PalletID) ' this is specific for original pallet to give a changed date which no relation with pallet barcod , this change date is required in functions in slaves classes.
                        End If

                        G_objService.DB_ExecUpdateSQL(strSQL, False)

                        Dim lPltDtlID As Integer
                        ors.MoveFirst()
                        While (ors.EOF = False)
                            ' A quantity of -1 makes SubPalletDtlSeperate split off every piece
                            ' left on the detail. lPalletDtlID records each new detail and ends
                            ' with the last one. A failed split returns False at once; details
                            ' split before it stay on the new pallet.
                            lPltDtlID = SubPalletDtlSeperate(oNewPallet.PalletID, CInt(ors.Fields("PalletDtlID").Value), -1)
                            lPalletDtlID = lPltDtlID
                            If lPltDtlID < 1 Then
                                Return False
                            End If
                            ' Serial rows are re-pointed only for items with InItemBarCodeQty
                            ' above 0, and only rows not yet shipped (OutItemID -1) follow the
                            ' pieces to the new detail.
                            If G_objService.SB_MyVal(ors.Fields("InItemBarCodeQty").Value) > 0 Then
                                strSQL = "Update WMSInItemDtl Set PalletID=" & oNewPallet.PalletID & ",PalletDtlID=" & CStr(lPltDtlID) & " Where OutItemID=-1 And PalletID=" & CStr(oPallet.PalletID) & " And PalletDtlID=" & CStr(CInt(ors.Fields("PalletDtlID").Value))
                                G_objService.DB_ExecUpdateSQL(strSQL, False)
                            End If
                            ors.MoveNext()
                        End While
                        ' The new location is recorded as occupied by the new pallet and the old
                        ' one released, since every remaining piece has left the source.
                        oLoc.MakeLocationOccupy(strNewLocationNo, EnumLocationOccupy.Occupy_Pallet_WMS, oNewPallet.PalletID)
                        oLoc.MakeLocationRelease(oPallet.LocationNo, EnumLocationOccupy.Occupy_Pallet_WMS)

                        ' CheckTotal recomputes both pallets from their details; the source gets
                        ' OverFlag 1 once its summed pieces left come to 0.
                        oPallet.CheckTotal(lMyPalletID)
                        oPallet.CheckTotal(oNewPallet.PalletID)

                        strLogInfo = "整托移位(拆分托盘)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strLocationNoOld & "  PalletID：" & CStr(lMyPalletID)
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLogInfo, -1, -1, oPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strLocationNoOld, strNewLocationNo, G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_NAME))
                        Return True
                    End If
                End If
            Else
                ' Nothing shipped and a target pallet exists: four statements joined by line
                ' breaks go to the database in one DB_ExecUpdateSQL call. They set the source's
                ' location, touch both ChangeDates, and move all source details and all its serial
                ' rows onto the target pallet, leaving the source with no details.
                If bMoveAll = False Then
                    '原托盘里一件货都没有出过
                    '一件货物的托盘移动到有可合并的托盘，直接合并到有可合并的托盘，原托盘更改状态冻结取消，写日志

                    strSQL = "Update WMSPallet Set ChangeDate=GetDate(),LocationNo='" & G_objService.SB_FormatSQLString(strNewLocationNo) & "' Where PalletID=" & CStr(lMyPalletID) & vbCrLf
                    strSQL = strSQL & "Update WMSPallet Set ChangeDate=GetDate() Where PalletID=" & CStr(lMergerPalletID) & vbCrLf
                    strSQL = strSQL & "Update WMSPalletDtl Set PalletID=" & CStr(lMergerPalletID) & " Where PalletID=" & CStr(lMyPalletID) & vbCrLf
                    strSQL = strSQL & "Update WMSInItemDtl Set PalletID=" & CStr(lMergerPalletID) & " Where PalletID=" & CStr(lMyPalletID) & vbCrLf '有库存序列号商品时在合并的时候，必须代入部分出库的序列号对应的出库的ID等信息
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        oLoc.MakeLocationOccupy(strNewLocationNo, EnumLocationOccupy.Occupy_Pallet_WMS, lMyPalletID)
                        oLoc.MakeLocationRelease(oPallet.LocationNo, EnumLocationOccupy.Occupy_Pallet_WMS)
                        oPallet.CheckTotal(lMyPalletID) '合并过后的货物状态会根据出库件数为0时状态为自由库位，不然就为己出库
                        oPallet.CheckTotal(lMergerPalletID)
                        strLogInfo = "整托合并移位(未有出库过)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strLocationNoOld & "  PalletID：" & CStr(lMyPalletID)
                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLogInfo, -1, -1, oPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strLocationNoOld, strNewLocationNo, G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_NAME))
                        Return True
                    End If
                Else
                    '原托盘里有出过货，但在目标托盘有可合并的托盘
                    '直接合并到有可合并的托盘，因为托盘上有已出库货物，需要生成一个新的托盘将原托盘上未出库的明细挂到新的托盘上，带库存序列号的货物也要对应更新新的托盘信息
                    strSQL = "Update WMSPallet Set ChangeDate=GetDate() Where PalletID=" & CStr(lMyPalletID) & vbCrLf
                    strSQL = strSQL & "Update WMSPallet Set ChangeDate=GetDate() Where PalletID=" & CStr(lMergerPalletID) & vbCrLf
                    '已出库过货物，原托盘更改状态冻结取消,原托盘信息更改为最新状态(冻结，己出库），写日志,生成新的托盘信息和未出库明细，重新生成对应另一个托盘；
                    G_objService.DB_ExecUpdateSQL(strSQL, False)

                    ' Shipped goods and a target pallet: after the two ChangeDate updates, whose
                    ' result is not read, the remaining pieces are split detail by detail onto the
                    ' target, so shipped quantities stay with the source.
                    Dim lPltDtlID As Integer
                    ors.MoveFirst()
                    While (ors.EOF = False)
                        ' Same split as the no-target path but onto lMergerPalletID; lPalletDtlID
                        ' again ends as the last new detail.
                        lPltDtlID = SubPalletDtlSeperate(lMergerPalletID, CInt(ors.Fields("PalletDtlID").Value), -1)
                        lPalletDtlID = lPltDtlID
                        If lPltDtlID < 1 Then
                            Return False
                        End If
                        If G_objService.SB_MyVal(ors.Fields("InItemBarCodeQty").Value) > 0 Then
                            strSQL = "Update WMSInItemDtl Set PalletID=" & CStr(lMergerPalletID) & ",PalletDtlID=" & CStr(lPltDtlID) & " Where OutItemID=-1 And WMSInItemDtl.PalletID=" & CStr(oPallet.PalletID) & " And WMSInItemDtl.PalletDtlID=" & CStr(CInt(ors.Fields("PalletDtlID").Value))
                            G_objService.DB_ExecUpdateSQL(strSQL, False)
                        End If
                        ors.MoveNext()
                    End While
                    '更新到新的库位
                    oLoc.MakeLocationOccupy(strNewLocationNo, EnumLocationOccupy.Occupy_Pallet_WMS, lMergerPalletID)
                    oLoc.MakeLocationRelease(oPallet.LocationNo, EnumLocationOccupy.Occupy_Pallet_WMS)

                    oPallet.CheckTotal(lMyPalletID)
                    oPallet.CheckTotal(lMergerPalletID)
                    strLogInfo = "整托移位(拆分托盘)，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strLocationNoOld & "  PalletID：" & CStr(lMyPalletID)
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, oPallet.InMainID, -1, -1, lMyPalletID, -1, -1, -1, -1, -1, strLocationNoOld, strNewLocationNo, G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_NAME))
                    Return True
                End If

                ' Reached when the bulk merge update fails.
                Return False
            End If

        End If
    End Function
    '修改托盘明细的资料(商品资料)
    Public Function MakePalletDtlChange(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, ByVal strLogNote As String, ByVal strNewCargoNo As String, ByVal strNewCodeNo As String, ByVal strNewStyleNo As String) As Boolean
        ' Re-labels dQty pieces of detail lMyPalletDtlID as different goods on the same pallet.
        ' After the checks it splits dQty into a new detail and deletes that detail at once, has
        ' WMSInItem.MakeInItemSeperate create an inbound item with the new cargo, code and style
        ' numbers, and puts dQty of that item back on the source pallet through MakePallet on a
        ' fresh instance. If the detail does not load or the split fails, the function ends with
        ' False and no message of its own.
        Dim oPalletDtl As WMSPalletDtl
        Dim oPalletDtlNew As WMSPalletDtl
        Dim oItem As WMSInItem
        Dim oNewPallet As WMSPallet
        Dim lNewItemID As Integer
        Dim strLogInfo As String

        If dQty <= 0 Then
            strErrorMsg = "更改件数错误!"
            Return False
        End If
        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)
        oItem = New WMSInItem()
        oItem.SetService(G_objService)

        If oPalletDtl.LoadFromDB(lMyPalletDtlID) = True Then
            ' Any difference between AllocateQty and OutPcsQty, in either direction, refuses the
            ' change.
            If (oPalletDtl.AllocateQty - oPalletDtl.OutPcsQty) <> 0 Then
                strErrorMsg = "此货物有已配货未出库货物，不可进行操作!"
                Return False
            End If
            If oPalletDtl.FreezeFlag <> 0 Then
                strErrorMsg = "此货物已冻结，不可操作!"
                Return False
            End If
            If strNewCargoNo.Length = 0 Then
                strErrorMsg = "货物名称不能为空!"
                Return False
            End If

            ' The limit is the pieces still on the detail, PalletInCount minus OutPcsQty; for
            ' example 10 in and 4 out allow at most 6.
            If CSng(oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty) < dQty Then
                strErrorMsg = "更改数量不能大于库存数量，不可操作!"
                Return False
            End If
            If Not oItem.LoadFromDB(oPalletDtl.InItemID) Then
                strErrorMsg = "装载对应InItem错误，不可操作!"
                Return False
            End If
            ' All three numbers equal to the current item means nothing would change, so it is
            ' refused before any split.
            If (oItem.InItemCargoNo = strNewCargoNo) And (oItem.InItemCodeNo = strNewCodeNo) And (oItem.InItemStyleNo = strNewStyleNo) Then
                strErrorMsg = "没有发现更改内容，不可操作!"
                Return False
            End If

            oPalletDtlNew = New WMSPalletDtl()
            oPalletDtlNew.SetService(G_objService)
            If oPalletDtl.MakePalletDtlSeperate(oPalletDtl, oPalletDtlNew, dQty) Then
                oPalletDtlNew.Delete(oPalletDtlNew.PalletDtlID)

                oNewPallet = New WMSPallet
                oNewPallet.SetService(G_objService)
                lNewItemID = oItem.MakeInItemSeperate(0, oPalletDtl.InItemID, dQty, strNewCargoNo, strNewCodeNo, strNewStyleNo, oPalletDtl.PalletDtlStatus, "1900-01-01")
                ' MakeInItemSeperate returns the new item's ID, above 0 on success. MakePallet
                ' then gets the existing PalletID, so it adds to that pallet instead of creating
                ' one, and add type 1, which lets the empty barcode through.
                If lNewItemID > 0 Then
                    '拆分货物旧的数量上架
                    If oNewPallet.MakePallet(oPalletDtl.PalletID, lNewItemID, "", dQty, 1, "", 0) = True Then
                        oItem.CheckTotal(oPalletDtl.InItemID)
                        oItem.CheckTotal(lNewItemID)
                        strLogInfo = "商品更改，更改数量：" & CStr(dQty) & "　　更改内容："
                        ' The log names only fields that actually changed, each as caption, old
                        ' value --> new value; for example changing only the style from S1 to S2
                        ' adds the style caption followed by S1 --> S2.
                        If oItem.InItemCargoNo <> strNewCargoNo Then strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(EnumFieldCaption.FIELD_CAP_IN_ITEM_INCARGONO) & "  " & oItem.InItemCargoNo & " --> " & strNewCargoNo
                        If oItem.InItemCodeNo <> strNewCodeNo Then strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(EnumFieldCaption.FIELD_CAP_IN_ITEM_INCODENO) & "  " & oItem.InItemCodeNo & " --> " & strNewCodeNo
                        If oItem.InItemStyleNo <> strNewStyleNo Then strLogInfo = strLogInfo & G_objService.DB_GetFieldCaption(EnumFieldCaption.FIELD_CAP_IN_ITEM_INSTYLENO) & "  " & oItem.InItemStyleNo & " --> " & strNewStyleNo

                        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, oItem.InMainID, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                        Return True
                    Else
                        strErrorMsg = "拆分InItem后上架错误，请检查!" & oNewPallet.ErrorMessage
                        Return False
                    End If
                Else
                    strErrorMsg = "拆分InItem错误，请检查!" & oItem.ErrorMessage
                    Return False
                End If

            End If

        End If
    End Function
    '修改托盘明细的资料(使用情况)
    Public Function MakePalletDtlStatus(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, ByVal strLogNote As String, ByVal bBad As Boolean) As Boolean
        ' Moves dQty pieces of a detail into the other quality status: bBad True targets
        ' PalletDtlStatus 1, False targets 0. If the detail was split from a parent that already
        ' has the target status and otherwise matches, the pieces go back to that parent;
        ' otherwise a new detail is split off and given the target status. Each path writes a WMS
        ' log, and the new-detail paths recompute the inbound item with CheckTotal.
        Dim oPalletDtl As WMSPalletDtl
        Dim oPalletDtlOld As WMSPalletDtl
        Dim oPalletDtlNew As WMSPalletDtl
        Dim bAddOld As Boolean
        Dim strLogInfo As String

        If lMyPalletDtlID <= 0 Then
            strErrorMsg = "ID参数错误!"
            Return False
        End If

        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)

        ' CheckTotal on the detail runs before the load, so the quantities read next are whatever
        ' that call leaves in the row.
        oPalletDtl.CheckTotal(lMyPalletDtlID)

        If oPalletDtl.LoadFromDB(lMyPalletDtlID) = False Then
            strErrorMsg = "数据装载错误!" & oPalletDtl.ErrorMessage
            Return False
        End If
        strLogInfo = "商品状态更改，初始库存数量：" & CStr(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) & " 更改数量：" & CStr(dQty) & "　　更改内容："
        ' The limit is PalletInCount minus AllocateQty. For example 10 in with 4 allocated allows
        ' at most 6; dQty 7 is refused with both numbers in the message.
        If dQty > CSng(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) Then
            strErrorMsg = "拆分数量" & CStr(dQty) & "不能大于库存数量-已配未出数量" & CStr(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty)
            Return False
        End If
        If dQty <= 0 Then
            strErrorMsg = "拆分数量不能为空！"
            Return False
        End If
        If oPalletDtl.FreezeFlag = 1 Then
            strErrorMsg = "当前货物状态为冻结，不可操作!"
            Return False
        End If
        ' Pieces allocated but not yet shipped refuse the change; a detail whose allocations have
        ' all shipped passes.
        If (oPalletDtl.AllocateQty - oPalletDtl.OutPcsQty) > 0 Then
            strErrorMsg = "当前货物有已配未出，不可操作!"
            Return False
        End If
        ' The detail must not already have the target status: bBad True needs a status other than
        ' 1, False a status other than 0.
        If bBad = True Then
            If oPalletDtl.PalletDtlStatus = 1 Then
                strErrorMsg = "当前货物状态为不良品，不可操作!"
                Return False
            End If
        Else
            If oPalletDtl.PalletDtlStatus = 0 Then
                strErrorMsg = "当前货物状态为良品，不可操作!"
                Return False
            End If
        End If


        oPalletDtlOld = New WMSPalletDtl()
        oPalletDtlOld.SetService(G_objService)
        oPalletDtlNew = New WMSPalletDtl()
        oPalletDtlNew.SetService(G_objService)

        bAddOld = False
        ' The parent detail is reused only when it is on the same pallet and has the same item,
        ' mortgage and freeze flag. It must also already have the target status. Only a From ID
        ' above 0 is followed. Reusing the parent keeps repeated status changes from piling up
        ' details.
        If oPalletDtl.PalletDtlFromID > 0 Then
            If oPalletDtlOld.LoadFromDB(oPalletDtl.PalletDtlFromID) = True Then
                If (oPalletDtlOld.PalletID = oPalletDtl.PalletID And oPalletDtlOld.InItemID = oPalletDtl.InItemID And oPalletDtlOld.MortgageID = oPalletDtl.MortgageID And oPalletDtlOld.FreezeFlag = oPalletDtl.FreezeFlag) Then
                    If bBad = True Then
                        If oPalletDtlOld.PalletDtlStatus = 1 Then
                            bAddOld = True
                        End If
                    Else
                        If oPalletDtlOld.PalletDtlStatus = 0 Then
                            bAddOld = True
                        End If
                    End If
                End If
            End If
        End If
        If bAddOld = False Then
            ' MakePalletDtlSeperate fills oPalletDtlNew with dQty pieces split from oPalletDtl;
            ' the new detail then gets its status and LatestDate and is saved.
            If oPalletDtl.MakePalletDtlSeperate(oPalletDtl, oPalletDtlNew, dQty) = True Then

                If bBad = True Then
                    oPalletDtlNew.PalletDtlStatus = 1
                    oPalletDtlNew.LatestDate = Now
                    oPalletDtlNew.SaveToDB()
                    strLogInfo = strLogInfo & "良品-->不良品    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")

                    Dim oItem As WMSInItem
                    oItem = New WMSInItem()
                    oItem.SetService(G_objService)
                    oItem.CheckTotal(oPalletDtl.InItemID)
                    Return True
                Else
                    oPalletDtlNew.PalletDtlStatus = 0
                    oPalletDtlNew.LatestDate = Now
                    oPalletDtlNew.SaveToDB()
                    strLogInfo = strLogInfo & "不良品-->良品    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")

                    Dim oItem As WMSInItem
                    oItem = New WMSInItem()
                    oItem.SetService(G_objService)
                    oItem.CheckTotal(oPalletDtl.InItemID)

                    Return True
                End If
            Else
                strErrorMsg = oPalletDtl.ErrorMessage
                Return False
            End If

        Else
            ' Return path: dQty leaves this detail and is added to the parent, and each PackageQty
            ' is recomputed by SubCvtPcsToPkg from the pieces on hand, PalletInCount minus
            ' OutPcsQty. Example: this detail 8 in and 2 out, parent 5 in and 0 out, dQty 3: this
            ' detail becomes 5 in with 3 on hand, the parent 8 in with 8 on hand.
            oPalletDtl.PalletInCount = oPalletDtl.PalletInCount - dQty
            oPalletDtl.PackageQty = SubCvtPcsToPkg(G_objService, oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty, 0, oPalletDtl.InItemID)
            oPalletDtl.SaveToDB()

            oPalletDtlOld.PalletInCount = oPalletDtlOld.PalletInCount + dQty
            ' The parent's package count uses oPalletDtl.InItemID, which the match above made
            ' equal to the parent's own item.
            oPalletDtlOld.PackageQty = SubCvtPcsToPkg(G_objService, oPalletDtlOld.PalletInCount - oPalletDtlOld.OutPcsQty, 0, oPalletDtl.InItemID)
            oPalletDtlOld.SaveToDB()

            If bBad = True Then
                strLogInfo = strLogInfo & "良品-->不良品    原因：" & strLogNote
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
            Else
                strLogInfo = strLogInfo & "不良品-->良品    原因：" & strLogNote
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
            End If

            Return True
        End If
    End Function
    '修改托盘明细的资料(使用情况)
    Public Function MakePalletDtlFreeze(ByVal lMyPalletDtlID As Integer, ByVal dQty As Single, ByVal strLogNote As String, ByVal bFreeze As Boolean) As Boolean
        ' Counterpart of MakePalletDtlStatus for the freeze flag: bFreeze True moves dQty pieces
        ' to FreezeFlag 1, False to 0. A matching parent detail (same pallet, item, mortgage and
        ' status, already at the target flag) takes the pieces back; otherwise a new detail is
        ' split off with the flag set. Only freezing refuses allocated-but-unshipped pieces;
        ' unfreezing skips that check and writes a debug line.
        Dim oPalletDtl As WMSPalletDtl
        Dim oPalletDtlOld As WMSPalletDtl
        Dim oPalletDtlNew As WMSPalletDtl
        Dim bAddOld As Boolean
        Dim strLogInfo As String = ""

        If lMyPalletDtlID <= 0 Then
            strErrorMsg = "ID参数错误!"
            Return False
        End If


        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)

        oPalletDtl.CheckTotal(lMyPalletDtlID)

        If oPalletDtl.LoadFromDB(lMyPalletDtlID) = False Then
            strErrorMsg = "数据装载错误!" & oPalletDtl.ErrorMessage
            Return False
        End If
        strLogInfo = "商品冻结更改，初始库存数量：" & CStr(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) & " 更改数量：" & CStr(dQty) & "　　更改内容："
        ' Same limit as the status change, PalletInCount minus AllocateQty, with the limit shown
        ' in parentheses in the message.
        If dQty > CSng(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) Then
            strErrorMsg = "拆分数量" & CStr(dQty) & "不能大于库存数量-已配未出数量" & "(" & CStr(oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) & ")"
            Return False
        End If
        If dQty <= 0 Then
            strErrorMsg = "拆分数量不能为空！"
            Return False
        End If
        If bFreeze = True Then
            If oPalletDtl.FreezeFlag = 1 Then
                strErrorMsg = "当前货物状态为冻结，不可操作!"
                Return False
            End If
            If (oPalletDtl.AllocateQty - oPalletDtl.OutPcsQty) > 0 Then
                strErrorMsg = "当前货物有已配未出，不可操作!"
                Return False
            End If
        Else
            G_objService.Sys_WriteDebug("False", "非冻结")
            If oPalletDtl.FreezeFlag = 0 Then
                strErrorMsg = "当前货物状态为非冻结，不可操作!"
                Return False
            End If
        End If

        oPalletDtlOld = New WMSPalletDtl()
        oPalletDtlOld.SetService(G_objService)
        oPalletDtlNew = New WMSPalletDtl()
        oPalletDtlNew.SetService(G_objService)

        bAddOld = False
        If oPalletDtl.PalletDtlFromID > 0 Then
            If oPalletDtlOld.LoadFromDB(oPalletDtl.PalletDtlFromID) = True Then
                ' Unlike the status change, the parent must match on PalletDtlStatus and may
                ' differ only in its freeze flag.
                If (oPalletDtlOld.PalletID = oPalletDtl.PalletID And oPalletDtlOld.InItemID = oPalletDtl.InItemID And oPalletDtlOld.MortgageID = oPalletDtl.MortgageID And oPalletDtlOld.PalletDtlStatus = oPalletDtl.PalletDtlStatus) Then
                    If bFreeze = True Then
                        If oPalletDtlOld.FreezeFlag = 1 Then
                            bAddOld = True
                        End If
                    Else
                        If oPalletDtlOld.FreezeFlag = 0 Then
                            bAddOld = True
                        End If
                    End If
                End If
            End If
        End If
        If bAddOld = False Then
            If oPalletDtl.MakePalletDtlSeperate(oPalletDtl, oPalletDtlNew, dQty) = True Then

                If bFreeze = True Then
                    ' Freezing records the time and the current user ID on the new detail;
                    ' unfreezing below resets FreezeDate to 1900-01-01, clears FreezePersonNo and
                    ' leaves LatestDate as split.
                    oPalletDtlNew.FreezeFlag = 1
                    oPalletDtlNew.FreezeDate = Now
                    oPalletDtlNew.FreezePersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)
                    oPalletDtlNew.LatestDate = Now
                    oPalletDtlNew.SaveToDB()

                    strLogInfo = strLogInfo & "非冻结-->冻结    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                    Dim oItem As WMSInItem
                    oItem = New WMSInItem()
                    oItem.SetService(G_objService)
                    oItem.CheckTotal(oPalletDtl.InItemID)
                    Return True
                Else
                    oPalletDtlNew.FreezeFlag = 0
                    oPalletDtlNew.FreezeDate = CDate("1900-01-01")
                    oPalletDtlNew.FreezePersonNo = ""
                    oPalletDtlNew.SaveToDB()

                    strLogInfo = strLogInfo & "冻结-->非冻结    原因：" & strLogNote
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
                    Dim oItem As WMSInItem
                    oItem = New WMSInItem()
                    oItem.SetService(G_objService)
                    oItem.CheckTotal(oPalletDtl.InItemID)
                    Return True
                End If
            Else
                strErrorMsg = oPalletDtl.ErrorMessage
                Return False
            End If
        Else
            ' Return path as in MakePalletDtlStatus: dQty comes off this detail and is added to
            ' the parent, and both package counts are recomputed from the pieces on hand.
            oPalletDtl.PalletInCount = oPalletDtl.PalletInCount - dQty
            oPalletDtl.PackageQty = SubCvtPcsToPkg(G_objService, oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty, 0, oPalletDtl.InItemID)
            oPalletDtl.SaveToDB()

            oPalletDtlOld.PalletInCount = oPalletDtlOld.PalletInCount + dQty
            oPalletDtlOld.PackageQty = SubCvtPcsToPkg(G_objService, oPalletDtlOld.PalletInCount - oPalletDtlOld.OutPcsQty, 0, oPalletDtl.InItemID)
            oPalletDtlOld.SaveToDB()

            If bFreeze = True Then
                strLogInfo = strLogInfo & "非冻结-->冻结    原因：" & strLogNote
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
            Else
                strLogInfo = strLogInfo & "冻结-->非冻结    原因：" & strLogNote
                G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, -1, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, "", "", "")
            End If
            Return True
        End If
    End Function

    '移整托的一部分货物
    Public Function MakeMovePalletDtl(ByVal lKeyID As Integer, ByVal dQty As Single, ByVal strNewLocationNo As String, ByVal strNewPalletBarCode As String, ByVal strLogNote As String, ByVal bMoveItemDtl As Boolean) As Boolean
        ' Moves dQty pieces of detail lKeyID to strNewLocationNo, onto the pallet carrying
        ' strNewPalletBarCode if one exists or onto a new pallet created there. When dQty covers
        ' every piece left on the whole pallet it hands over to MakeMovePallet instead.
        ' bMoveItemDtl decides whether the detail's serial rows follow, and then serial goods may
        ' move only as a whole detail. On success lPalletDtlID holds the new detail, and lPalletID
        ' the new pallet when one was created.
        Dim oPalletDtl As WMSPalletDtl
        Dim strSQL As String
        Dim dBfStockQty As Single
        Dim dRestQty As Single
        Dim lItemDtlQty As Integer
        Dim ors As ADODB.Recordset
        Dim oLastPallet As WMSPallet
        Dim strOldLocationNo As String
        Dim lNewPalletID As Integer
        Dim lNewPalletDtlID As Integer

        If SubIsCanMoveToLocation(G_objService, strNewLocationNo, strErrorMsg) = False Then
            Return False
        End If

        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)

        If oPalletDtl.LoadFromDB(lKeyID) Then
            ' dQty below 0 means all pieces still on the detail; for example 10 in and 3 out moves
            ' 7.
            If dQty < 0 Then dQty = oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty   '未指定移位件数时,移全部未出库件数
            If dQty = 0 Then
                strErrorMsg = "移位件数不能为0，请检查!"
                Return False
            End If

            ' Pieces left on the whole pallet, summed over all its details. Example: details with
            ' 7 and 5 left give 12; moving 12 hands the job to MakeMovePallet, moving 5 continues
            ' here.
            dBfStockQty = SubGetPalletInStockQty(oPalletDtl.PalletID)
            If dBfStockQty - dQty < 0 Then
                strErrorMsg = "移位件数不能大于库位件数，请检查!"
                Return False
            Else
                ' Equality is tested within 0.0001 because dQty is Single and the pallet total
                ' comes from a Decimal. This hand-over happens before the detail checks below;
                ' MakeMovePallet runs its own pallet-wide checks.
                If System.Math.Abs(dBfStockQty - dQty) < 0.0001 Then
                    Return MakeMovePallet(oPalletDtl.PalletID, strNewLocationNo, strNewPalletBarCode, strLogNote)
                End If
                If SubIsAllocatePalletDtl(G_objService, lKeyID) = True Then
                    strErrorMsg = "此货物有已配货未出库货物，不可移位!"
                    Return False
                End If
                If SubIsFreezePalletDtl(G_objService, lKeyID) = True Then
                    strErrorMsg = "此货物有已冻结货物，不可移位!"
                    Return False
                End If

                lItemDtlQty = 0
                ' Reads the detail's own pieces left and its item's InItemBarCodeQty, since the
                ' pallet total above does not bound a single detail.
                strSQL = "Select InItemBarCodeQty,(PalletInCount-WMSPalletDtl.OutPcsQty) As RestQty" & _
                            " From WMSPalletDtl,WMSInItem" & _
                            " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And (WMSPalletDtl.PalletDtlID=" & CStr(oPalletDtl.PalletDtlID) & ")"
                ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                If ors.EOF = False Then
                    dRestQty = G_objService.SB_MyVal(ors.Fields("RestQty").Value)
                    If dRestQty - dQty < 0 Then
                        strErrorMsg = "移位件数不能大于剩余件数，请检查!"
                        Return False
                    Else
                        ' With bMoveItemDtl True, a serial item (InItemBarCodeQty above 0) may
                        ' move only all its remaining pieces; for example 7 left and dQty 3 is
                        ' refused, with a message pointing to the barcode move.
                        If bMoveItemDtl = True Then
                            lItemDtlQty = G_objService.SB_MyVal(ors.Fields("InItemBarCodeQty").Value)
                            If lItemDtlQty > 0 Then
                                If dRestQty <> dQty Then
                                    strErrorMsg = "带序列号商品部分移位请按条码移位!"
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Else
                    strErrorMsg = "数据错误，请检查!"
                    Return False
                End If
                strOldLocationNo = ""
                oLastPallet = New WMSPallet()
                oLastPallet.SetService(G_objService)
                ' If the source pallet does not load, nothing is moved and the function ends with
                ' False.
                If oLastPallet.LoadFromDB(oPalletDtl.PalletID) = True Then
                    strOldLocationNo = oLastPallet.LocationNo
                    lNewPalletID = -1
                    ' An existing pallet with the target barcode receives the pieces as it is;
                    ' when several rows share the barcode, the first returned is taken, and its
                    ' location is not changed here.
                    If strNewPalletBarCode.Length > 0 Then
                        ors = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & G_objService.SB_FormatSQLString(strNewPalletBarCode) & "'", False)
                        If ors.EOF = False Then
                            lNewPalletID = G_objService.SB_MyVal(ors.Fields("PalletID").Value)
                        End If
                    End If
                    ' No target pallet: a new one is created at strNewLocationNo for the source's
                    ' inbound order, with strNewPalletBarCode even when that is empty, and its ID
                    ' is also stored in this object's lPalletID.
                    If lNewPalletID < 1 Then
                        strSQL = "Update WMSPallet Set ChangeDate=GetDate() Where PalletID=" & CStr(oPalletDtl.PalletID)
                        G_objService.DB_ExecUpdateSQL(strSQL, False)

                        Dim oNewPallet As WMSPallet
                        oNewPallet = New WMSPallet
                        oNewPallet.SetService(G_objService)
                        oNewPallet.LocationNo = strNewLocationNo
                        oNewPallet.InMainID = oLastPallet.InMainID
                        oNewPallet.ChangeDate = Now
                        oNewPallet.MakingDate = Now
                        oNewPallet.MakingPersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)
                        oNewPallet.PalletBarCode = strNewPalletBarCode

                        If oNewPallet.SaveToDB() = True Then
                            lNewPalletID = oNewPallet.PalletID
                            lPalletID = oNewPallet.PalletID
                        Else
                            strErrorMsg = "生成新的托盘错误!" & oNewPallet.ErrorMessage
                            Return False
                        End If
                    End If
                    ' Splits dQty pieces of lKeyID onto the target pallet; the new detail ID is
                    ' kept in lPalletDtlID for MakeMoveInItemDtl to read.
                    lNewPalletDtlID = SubPalletDtlSeperate(lNewPalletID, lKeyID, dQty)
                    lPalletDtlID = lNewPalletDtlID
                    If lNewPalletDtlID < 1 Then
                        Return False
                    End If
                    ' Re-points every unshipped serial row of the old detail, which the earlier
                    ' check limits to whole-detail moves.
                    If bMoveItemDtl = True Then
                        If lItemDtlQty > 0 Then
                            strSQL = "Update WMSInItemDtl Set PalletID=" & lNewPalletID & ",PalletDtlID=" & CStr(lNewPalletDtlID) & " Where OutItemID=-1 And PalletDtlID=" & CStr(lKeyID)
                            G_objService.DB_ExecUpdateSQL(strSQL, False)
                        End If
                    End If

                    ' The source and target pallets' totals are recomputed here.
                    oLastPallet.CheckTotal(oPalletDtl.PalletID)
                    oLastPallet.CheckTotal(lNewPalletID)

                    Dim oLoc As MTLocation
                    oLoc = New MTLocation()
                    oLoc.SetService(G_objService)
                    ' Only the new location is recorded as occupied; the source location is not
                    ' released because the source pallet still holds pieces, whole-pallet moves
                    ' having gone to MakeMovePallet.
                    oLoc.MakeLocationOccupy(strNewLocationNo, EnumLocationOccupy.Occupy_Pallet_WMS, lNewPalletID)

                    Dim strLogInfo As String
                    strLogInfo = "托盘货物移位，原因：" & strLogNote & "　　新库位：" & strNewLocationNo & "  原库位：" & strOldLocationNo & "  数量：" & CStr(dQty) & "  PalletDtlID：" & CStr(lKeyID)
                    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, strLogInfo, -1, -1, oLastPallet.InMainID, -1, -1, oPalletDtl.PalletID, -1, -1, -1, -1, -1, strOldLocationNo, strNewLocationNo, G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_NAME))
                    Return True
                End If
            End If
        End If
    End Function
    '内部序列号条码的移动，只移动单件货物
    Public Function MakeMoveInItemDtl(ByVal strItemDtlIDs As String, ByVal strNewLocationNo As String, ByVal strNewPalletBarCode As String, ByVal strLogNote As String) As Boolean
        ' Moves serial-numbered pieces, given as a comma-separated list of ItemDtlID values, to a
        ' new location or pallet. It builds one ID filter, refuses if any selected row is already
        ' allocated or shipped, requires all rows to sit on one pallet detail, then moves their
        ' summed DtlQty with MakeMovePalletDtl and re-points only the selected rows to the detail
        ' that move created.
        Dim strSQL As String
        Dim ors As ADODB.Recordset
        Dim strIDDistinct As String
        Dim sItemDtl(,) As String
        Dim dd As Integer


        If strItemDtlIDs.Length = 0 Then
            strErrorMsg = "序列号条码不能为空!"
            Return False
        End If
        strIDDistinct = ""
        ' Each list item becomes ' Or ItemDtlID=n', with Val turning a non-numeric item into 0,
        ' and Right then drops the leading ' Or'. Example: '5,9' gives ' And ( ItemDtlID=5 Or
        ' ItemDtlID=9)'.
        For dd = 1 To G_objService.SB_SeperateGetCount(strItemDtlIDs, ",")
            strIDDistinct = strIDDistinct & " Or ItemDtlID=" & CStr(Val(G_objService.SB_SeperateGetItem(strItemDtlIDs, dd, ",")))
        Next
        If strIDDistinct.Length > 0 Then
            strIDDistinct = " And (" & Microsoft.VisualBasic.Right(strIDDistinct, strIDDistinct.Length - 3) & ")"
        Else
            strErrorMsg = "序列号条码不能为空!"
            Return False
        End If
        ' Rows come back ordered by PalletDtlID on a static cursor, so the loops below can group
        ' by detail and rewind with MoveFirst.
        strSQL = "Select ItemDtlID,DtlBarCode,OutPreItemDtlID,OutItemID,PalletDtlID,DtlQty From WMSInItemDtl"
        strSQL = G_objService.SB_AddSQLString(strSQL, strIDDistinct)
        strSQL = strSQL & "  Order By PalletDtlID"
        ors = New ADODB.Recordset
        G_objService.DB_GetRecordSet(ors, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If ors.EOF = True Then
            strErrorMsg = "未找打对应序列号条码!"
            Return False
        End If
        ' First pass: any row already allocated (OutPreItemDtlID above 0) or shipped (OutItemID
        ' above 0) refuses the whole move before anything changes.
        While (ors.EOF = False)
            If G_objService.SB_MyVal(ors.Fields("OutPreItemDtlID").Value) > 0 Then
                strErrorMsg = "条码" & G_objService.SB_MyTrim(ors.Fields("DtlBarCode").Value) & "已配货，不可操作!"
                Return False
            End If
            If G_objService.SB_MyVal(ors.Fields("OutItemID").Value) > 0 Then
                strErrorMsg = "条码" & G_objService.SB_MyTrim(ors.Fields("DtlBarCode").Value) & "已出库，不可操作!"
                Return False
            End If
            ors.MoveNext()
        End While
        ' Two slots are enough: the first holds the one allowed detail, and the second only shows
        ' that another detail turned up.
        ReDim sItemDtl(1, 10)
        dd = 0
        ors.MoveFirst()
        While (ors.EOF = False)
            ' Records arrive ordered by PalletDtlID, so one pass sums pieces per detail.
            ' Column 0 holds the PalletDtlID and column 1 the summed DtlQty. A row whose detail differs
            ' from the previous slot opens a new slot; a repeat adds its DtlQty to the slot before it.
            ' Example: one-piece rows on details 12, 12 and 12 give one slot (12, 3), so three pieces move.
            If G_objService.SB_MyVal(ors.Fields("PalletDtlID").Value) <> G_objService.SB_MyVal(sItemDtl(IIf(dd > 0, dd - 1, 0), 0)) Then
                ' A third distinct detail stops the scan, and the dd check below refuses. Example:
                ' rows on details 12, 12 and 15 fill slots (12, 2) and (15, 1), leaving dd at 2,
                ' so the move is refused.
                If dd > 1 Then Exit While
                sItemDtl(dd, 0) = G_objService.SB_MyTrim(ors.Fields("PalletDtlID").Value)
                sItemDtl(dd, 1) = CStr(G_objService.SB_MyVal(ors.Fields("DtlQty").Value))
                dd = dd + 1
            Else
                sItemDtl(dd - 1, 1) = G_objService.SB_MyVal(sItemDtl(dd - 1, 1)) + G_objService.SB_MyVal(ors.Fields("DtlQty").Value)
            End If
            ors.MoveNext()
        End While
        If dd > 1 Then
            strErrorMsg = "条码必须是同托盘下的同一种货物!"
            Return False
        End If

        ' A separate instance runs the move, so its PalletDtlID can be read afterwards without
        ' disturbing this object.
        Dim oLastPallet As WMSPallet
        oLastPallet = New WMSPallet()
        oLastPallet.SetService(G_objService)
        ' The quantity moved is the sum of the selected rows' DtlQty.
        ' bMoveItemDtl is False, so MakeMovePalletDtl neither rejects a partial move of a serial
        ' item nor re-points its serial rows. Only the rows selected here are re-pointed below.
        If oLastPallet.MakeMovePalletDtl(G_objService.SB_MyVal(sItemDtl(0, 0)), G_objService.SB_MyVal(sItemDtl(0, 1)), strNewLocationNo, strNewPalletBarCode, strLogNote, False) = True Then
            ' PalletDtlID on oLastPallet is the value MakeMovePalletDtl left there, the detail
            ' created by the split. The rows take that detail's pallet.
            If oLastPallet.PalletDtlID > 0 Then
                strSQL = "Update WMSInItemDtl Set PalletID=(Select PalletID From WMSPalletDtl Where PalletDtlID=" & CStr(oLastPallet.PalletDtlID) & "),PalletDtlID=" & CStr(oLastPallet.PalletDtlID) & " Where OutItemID=-1"
                strSQL = G_objService.SB_AddSQLString(strSQL, strIDDistinct)
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
            Return True
        Else
            strErrorMsg = "托盘明细移位错误!" & oLastPallet.ErrorMessage
            Return False
        End If
    End Function


    ''' <summary>
    ''' Puts lQty pieces of inbound item lInItemID on a pallet. A negative lMyPalletID creates a new
    ''' pallet with one detail; a positive one adds to an existing pallet, creating a detail for the
    ''' item or increasing the existing one, then runs CheckTotal and the AW_WMSInMain procedure for
    ''' the item's inbound order. An ID of exactly 0 matches neither branch and returns False with
    ''' no message. This object is cleared first and, for a new pallet, afterwards holds its
    ''' PalletID and InMainID.
    ''' </summary>
    Public Function MakePallet(ByVal lMyPalletID As Integer, ByVal lInItemID As Integer, ByVal strPltBarCode As String, ByVal lQty As Decimal, ByVal lAddType As Integer, ByVal strLocationNo As String, Optional ByVal dOwnWT As Decimal = 0) As Boolean
        Dim strSQL As String
        Dim oItem As WMSInItem
        Dim oPallet As WMSPallet
        Dim oPalletDtl As WMSPalletDtl
        Dim dBfAllocated As Decimal
        Dim ors As ADODB.Recordset
        ClearData()

        ' A barcode is required only for add type 0; other add types, such as the 1 passed by
        ' MakePalletDtlChange, may leave it empty.
        If strPltBarCode.Length = 0 And lAddType = 0 Then
            strErrorMsg = "条码不能为空!"
            Return False
        End If
        If lQty <= 0 Then
            strErrorMsg = "件数不能为0!"
            Return False
        End If

        oItem = New WMSInItem()
        oItem.SetService(G_objService)

        If oItem.LoadFromDB(lInItemID) = False Then
            strErrorMsg = "货物InItemID=" & lInItemID & "未找到!"
            Return False
        End If

        ' Pieces of this item already on pallets; the new quantity must fit in the rest. Example:
        ' InItemQty 100 with 80 already placed allows at most 20, so lQty 25 is refused.
        dBfAllocated = SubWMSGetQtyPalletDtl(G_objService, " And InItemID=" & lInItemID.ToString)
        If oItem.InItemQty - dBfAllocated < lQty Then
            strErrorMsg = "装托件数不能大于此货物未装托件数!(InQty=" & CStr(oItem.InItemQty) & _
                        " PalletQty=" & CStr(dBfAllocated) & " Qty=" & CStr(lQty) & ")"
            Return False
        End If

        oPallet = New WMSPallet()
        oPallet.SetService(G_objService)

        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)

        If lMyPalletID < 0 Then
            oPallet.ClearData()
            oPallet.InMainID = oItem.InMainID
            oPallet.UseCount = 1
            oPallet.AddType = lAddType
            oPallet.PalletCargoNos = oItem.InItemCargoNo
            oPallet.PalletCargoNames = oItem.InItemCargoName

            oPallet.PalletBarCode = strPltBarCode
            oPallet.ChangeDate = Now
            oPallet.LocationNo = strLocationNo
            oPallet.PalletOwnWTQty = dOwnWT
            oPallet.PalletPcsQty = lQty
            ' Package count rounds up: 25 pieces at 12 per package gives Ceiling(2.08) = 3.
            ' Without a per-package quantity the count stays at its cleared 0.
            If oItem.InQtyPerPackage > 0 Then
                oPallet.PalletPkgQty = System.Math.Ceiling(lQty / oItem.InQtyPerPackage)
            End If
            oPallet.MakingDate = Now
            oPallet.MakingPersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)

            If oPallet.SaveToDB() = True Then
                ' Only the new-pallet branch sets this object's lPalletID and lInMainID;
                ' MakePalletBarCode reads lPalletID after a new pallet is made.
                lPalletID = oPallet.PalletID
                lInMainID = oItem.InMainID
                If lQty > 0 Then
                    oPalletDtl.ClearData()
                    oPalletDtl.InItemID = lInItemID
                    oPalletDtl.PalletID = oPallet.PalletID
                    oPalletDtl.PalletInCount = lQty  '上架数量即入库数量重要!
                    If oItem.InQtyPerPackage > 0 Then
                        oPalletDtl.PackageQty = System.Math.Ceiling(lQty / oItem.InQtyPerPackage)
                    End If
                    If oPalletDtl.SaveToDB() = False Then
                        strErrorMsg = oPalletDtl.ErrorMessage
                        Return False
                    End If
                End If
                Return True
            Else
                strErrorMsg = "生成托盘信息错误!" & oPallet.ErrorMessage
                Return False
            End If

        ElseIf lMyPalletID > 0 Then
            If oPallet.LoadFromDB(lMyPalletID) = True Then

                strSQL = "Select PalletDtlID From WMSPalletDtl Where PalletID=" & CStr(lMyPalletID) & " And InItemID=" & CStr(lInItemID)
                ors = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' The item has no detail on this pallet yet, so one is created; otherwise the
                ' existing detail's piece and package counts grow.
                If ors.EOF = True Then
                    oPalletDtl.ClearData()
                    oPalletDtl.InItemID = oItem.InItemID
                    oPalletDtl.PalletID = oPallet.PalletID
                    oPalletDtl.PalletInCount = lQty  '上架数量即入库数量重要!

                    If oItem.InQtyPerPackage > 0 Then
                        oPalletDtl.PackageQty = System.Math.Ceiling(lQty / oItem.InQtyPerPackage)
                    End If

                    If oPalletDtl.SaveToDB() = False Then
                        strErrorMsg = oPalletDtl.ErrorMessage
                        Return False
                    End If
                Else
                    If oPalletDtl.LoadFromDB(CInt(ors.Fields("PalletDtlID").Value)) = True Then
                        oPalletDtl.PalletInCount = oPalletDtl.PalletInCount + lQty
                        oPalletDtl.LatestDate = Now
                        If oItem.InQtyPerPackage > 0 Then
                            ' Each call rounds its own packages up and adds them: an existing 2
                            ' packages plus 5 pieces at 12 per package becomes 3.
                            oPalletDtl.PackageQty = oPalletDtl.PackageQty + System.Math.Ceiling(lQty / oItem.InQtyPerPackage)
                        End If

                        If oPalletDtl.SaveToDB() = False Then
                            strErrorMsg = oPalletDtl.ErrorMessage
                            Return False
                        End If
                    End If
                End If

                ' Totals are recomputed from the details only in this branch; the new-pallet
                ' branch writes PalletPcsQty and PalletPkgQty directly before saving.
                oPallet.CheckTotal(lMyPalletID)
                ' Runs the AW_WMSInMain procedure with 5 and the item's InMainID through
                ' DB_ExecSelectSQL; its result is not read.
                G_objService.DB_ExecSelectSQL("exec  AW_WMSInMain 5," & CStr(oItem.InMainID) & "", False)
                Return True
            Else
                strErrorMsg = "装载托盘信息错误!" & oPallet.ErrorMessage
                Return False
            End If
        End If
    End Function


    '添加带序列号商品的上架时添加序列号
    Friend Function MakePalletBarCode(ByVal lMyPalletID As Integer, ByVal lInItemID As Integer, ByVal strPltBarCode As String, ByVal oArrBarCode() As String, ByVal lQtyPerBarCode As Decimal) As Boolean
        '怎么能保证必然带序列号，都是按最小包装入库上架的； 
        '全部按序列号管理是按一批货物放入但是每件都带序列号，把1扩张成一批货物不好接受，改来改去；
        Dim lQty As Integer
        ' Places one piece group per barcode: the pallet quantity is lQtyPerBarCode times the
        ' number of barcodes, with a per-barcode quantity of 0 or less treated as 1. Example: four
        ' barcodes at 2 each put 8 pieces on the pallet. Add type 0 is passed, so a pallet barcode
        ' is required.
        If lQtyPerBarCode <= 0 Then
            lQtyPerBarCode = 1
        End If
        lQty = oArrBarCode.Length
        If MakePallet(lMyPalletID, lInItemID, strPltBarCode, lQtyPerBarCode * lQty, 0, "", 0) Then
            ' For a new pallet, MakePallet left its ID in lPalletID, which is used from here on.
            If lMyPalletID < 1 Then
                lMyPalletID = lPalletID
            End If
            Dim ors As ADODB.Recordset
            ' Finds the item's detail on the pallet so every serial row can point at it. If none
            ' is found, no serial rows are written and the function ends with False.
            ors = G_objService.DB_ExecSelectSQL("Select PalletDtlID,WMSInItem.InMainID From WMSPalletDtl,WMSInItem" & _
                                " Where  WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & CStr(lInItemID) & _
                                " And WMSPalletDtl.PalletID=" & CStr(lMyPalletID), False)
            If (ors.EOF = False) Then
                ' These locals shadow the class fields of the same names, so the object's own
                ' lPalletDtlID and lInMainID are not changed here.
                Dim lPalletDtlID As Integer
                Dim lInMainID As Integer
                lPalletDtlID = G_objService.SB_MyVal(ors.Fields("PalletDtlID").Value)
                lInMainID = G_objService.SB_MyVal(ors.Fields("InMainID").Value)
                Dim oItemDtl As WMSInItemDtl
                oItemDtl = New WMSInItemDtl
                oItemDtl.SetService(G_objService)
                ' One WMSInItemDtl row per barcode, through one instance cleared each time; a
                ' failure stops the loop and rows saved before it remain.
                For ii As Integer = 0 To lQty - 1
                    oItemDtl.ClearData()
                    oItemDtl.DtlBarCode = oArrBarCode(ii)
                    oItemDtl.InMainID = lInMainID
                    oItemDtl.InItemID = lInItemID
                    oItemDtl.PalletID = lMyPalletID
                    oItemDtl.PalletDtlID = lPalletDtlID
                    oItemDtl.DtlMKDate = Now
                    oItemDtl.MakingDate = Now
                    oItemDtl.DtlQty = lQtyPerBarCode
                    ' A serial row that fails to save is written to the debug log and the
                    ' function returns False.
                    If oItemDtl.SaveToDB = False Then
                        strErrorMsg = "oInItemDtl保存错误! BarCode=" & oItemDtl.DtlBarCode & " InMainID=" & lInMainID & " InItemID=" & lInItemID & " PalletID=" & lMyPalletID & " PalletDtlID=" & lPalletDtlID & oItemDtl.ErrorMessage
                        G_objService.Sys_WriteDebug("序列号条码保存错误", strErrorMsg)
                        Return False
                    End If
                Next
                Return True
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Puts a pallet that has no location yet onto strLocationNo and records who cleared and
    ''' shelved it and when. IDs of 0 or less are rejected.
    ''' </summary>
    Public Function MakeShelve(ByVal lMyPalletID As Integer, ByVal strLocationNo As String) As Boolean
        ' This object is only cleared; the pallet is loaded and saved through a separate instance.
        ClearData()

        If strLocationNo.Length = 0 Then
            strErrorMsg = "库位号不能为空!"
            Return False
        End If
        If lMyPalletID <= 0 Then
            strErrorMsg = "PalletID不能为空!"
            Return False
        End If

        Dim oLoc As MTLocation
        oLoc = New MTLocation()
        oLoc.SetService(G_objService)

        ' A location that does not load refuses before the pallet is read.
        If oLoc.LoadFromDB(strLocationNo) = True Then
            If oLoc.LocationType = 0 Then
                '自由货位
            End If

            Dim oPallet As WMSPallet
            oPallet = New WMSPallet()
            oPallet.SetService(G_objService)

            If (oPallet.LoadFromDB(lMyPalletID) = True) Then
                ' A pallet that already has a location is refused; this method handles first
                ' placement only.
                If oPallet.LocationNo.Length > 0 Then
                    strErrorMsg = "此托盘已经上架! 库位为" & oPallet.LocationNo
                    Return False
                End If

                ' Each setter here marks the loaded pallet objModified, so SaveToDB issues an
                ' update of the whole row.
                oPallet.LocationNo = strLocationNo
                '处理分类的信息
                oPallet.ClearFlag = 1
                oPallet.ClearDate = Now
                oPallet.ClearPersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)
                '上架信息
                oPallet.UpLCPersonNo = G_objService.LG_GetParaStr(EnumSysPara.PARA_USER_ID)
                oPallet.UpLCDate = Now
                oPallet.ChangeDate = Now
                ' The location is marked occupied only when the save succeeds; a failed save
                ' returns False.
                If oPallet.SaveToDB() Then
                    ' Shelving passes Occupy_Pallet, where the move methods pass
                    ' Occupy_Pallet_WMS.
                    oLoc.MakeLocationOccupy(strLocationNo, EnumLocationOccupy.Occupy_Pallet, lMyPalletID)
                Else
                    strErrorMsg = "保存托盘数据错误!" & oPallet.ErrorMessage
                    Return False
                End If
                Return True
            Else
                strErrorMsg = "装载托盘数据错误!" & oPallet.ErrorMessage
                Return False
            End If

        Else
            strErrorMsg = "装载库位数据错误!" & oLoc.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' Recomputes the stored totals of pallet lKeyID from its details. The pallet is loaded into a
    ''' separate instance only to confirm the row exists; a missing pallet leaves everything
    ''' unchanged. Totals, cargo lists and OverFlag are written by SQL directly, so a WMSPallet
    ''' object already loaded does not see the new values until it reloads.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim oPallet As WMSPallet
        oPallet = New WMSPallet()
        oPallet.SetService(G_objService)

        If oPallet.LoadFromDB(lKeyID) = True Then
            Dim ors As ADODB.Recordset
            Dim strSQL As String
            Dim strCargoNos As String
            Dim strCargoNames As String
            ' Each total is a subquery sum over details joined with WMSInItem, so a detail whose
            ' item row is missing does not count.
            strSQL = "Update WMSPallet Set PalletPcsQty=(Select SUM(ISNULL(PalletInCount,0)) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)," & _
                     "PalletPkgQty=(Select SUM(ISNULL(PackageQty,0)) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)," & _
                     "OutPcsQty=(Select SUM(ISNULL(OutPcsQty,0)) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)," & _
                     "OutPkgQty=(Select SUM(ISNULL(OutPkgQty,0)) From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPalletDtl.PalletID=WMSPallet.PalletID)" & _
                     " Where WMSPallet.PalletID=" & CStr(lKeyID)
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            strCargoNames = ""
            strCargoNos = ""
            ' *= is the old outer join form, so a cargo number with no MTMaterial row is still
            ' listed, with a null name.
            strSQL = "Select DISTINCT WMSInItem.InItemCargoNo,MaterialNameC From WMSPalletDtl,WMSInItem,MTMaterial" & _
                    " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemCargoNo*=MTMaterial.MaterialNo And WMSPalletDtl.PalletID=" & lKeyID
            ors = G_objService.DB_ExecSelectSQL(strSQL, False)
            While (ors.EOF = False)
                ' Each value is preceded by two spaces; for example cargos A1 and B2 give '  A1
                ' B2'. The lists are then cut to 128 and 512 characters.
                strCargoNos = strCargoNos & "  " & G_objService.SB_MyTrim(ors.Fields("InItemCargoNo").Value)
                strCargoNames = strCargoNames & "  " & G_objService.SB_MyTrim(ors.Fields("MaterialNameC").Value)
                ors.MoveNext()
            End While
            strCargoNos = Microsoft.VisualBasic.Left(strCargoNos, 128)
            strCargoNames = Microsoft.VisualBasic.Left(strCargoNames, 512)
            strSQL = "Update WMSPallet Set PalletCargoNos='" & G_objService.SB_FormatSQLString(strCargoNos) & _
                                    "',PalletCargoNames='" & G_objService.SB_FormatSQLString(strCargoNames) & "' Where PalletID=" & CStr(lKeyID)

            ' Both updates go in one call, separated by a semicolon. OverFlag becomes 1 when the
            ' summed pieces left (PalletInCount minus OutPcsQty) are 0 or there are no details,
            ' else 0; for example 10 in and 10 out gives 1, 10 in and 9 out gives 0.
            strSQL = strSQL & ";Update WMSPallet Set OverFlag=(CASE ISNULL((Select SUM(PalletInCount-WMSPalletDtl.OutPcsQty)  From WMSPalletDtl Where PalletID=WMSPallet.PalletID),0) WHEN 0 then 1 ELSE 0 END)" & _
                        " Where PalletID=" & CStr(lKeyID)
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub
#End Region

#Region "内部函数"
    '生成新的托盘明细，又分两种情况：对于无外部序列号商品在托盘上是拆分相应的数量给新的托盘，对于带序列号的货物是将整个明细生成新托盘对应的明细

    Private Function SubPalletDtlSeperate(ByVal lNewPalletID As Integer, ByVal lPltDtlID As Integer, ByVal lQty As Decimal) As Integer
        ' Splits lQty pieces of detail lPltDtlID into a new detail through MakePalletDtlSeperate,
        ' moves that detail to lNewPalletID, saves it and returns its ID. lQty of 0 or less means
        ' every piece still on the detail. A missing source detail or a failed split returns -1,
        ' which the callers treat as failure; the split's error text is taken from the new detail.
        Dim oPalletDtl As WMSPalletDtl
        Dim oPalletDtlNew As WMSPalletDtl
        oPalletDtl = New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)
        oPalletDtlNew = New WMSPalletDtl()
        oPalletDtlNew.SetService(G_objService)

        If oPalletDtl.LoadFromDB(lPltDtlID) = True Then
            If lQty <= 0 Then lQty = oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty   '未指定生成数时,拆分全部未出库件数
            If oPalletDtl.MakePalletDtlSeperate(oPalletDtl, oPalletDtlNew, lQty) = True Then
                oPalletDtlNew.PalletID = lNewPalletID
                oPalletDtlNew.SaveToDB()
                Return oPalletDtlNew.PalletDtlID
            Else
                strErrorMsg = oPalletDtlNew.ErrorMessage
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Pieces still on pallet lPalletID, summed over all its details; MakeMovePalletDtl uses it to
    ''' decide whether a move empties the pallet. It returns 0 when the query yields no row.
    ''' </summary>
    Private Function SubGetPalletInStockQty(ByVal lPalletID As Integer) As Decimal
        '计算某托盘上的剩余数量
        Dim strSQL As String
        Dim ors As ADODB.Recordset

        strSQL = "Select Sum(PalletInCount-OutPcsQty) As RestQty" & _
                " From WMSPalletDtl" & _
                " Where (PalletID=" & CStr(lPalletID) & ")"
        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
        If ors.EOF = False Then
            Return G_objService.SB_MyVal(ors.Fields("RestQty").Value)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Same sum for a single detail.
    ''' </summary>
    Private Function SubGetPalletDtlInStockQty(ByVal lPalletDtlID As Integer) As Decimal
        '计算某托盘上操作明细剩余数量
        Dim strSQL As String
        Dim ors As ADODB.Recordset

        strSQL = "Select Sum(PalletInCount-OutPcsQty) As RestQty" & _
                " From WMSPalletDtl" & _
                " Where (PalletDtlID=" & CStr(lPalletDtlID) & ")"
        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
        If ors.EOF = False Then
            Return G_objService.SB_MyVal(ors.Fields("RestQty").Value)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Scans every detail of the pallet, joined with its item and inbound order, and refuses
    ''' deletion at the first detail whose inbound order is confirmed (ConfirmFlag above 0) or that
    ''' has shipped or allocated pieces. The recordset is closed before each return. A pallet with
    ''' no details passes.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean

        Dim strSQL As String
        Dim ors As ADODB.Recordset

        strSQL = "Select WMSInMain.ConfirmFlag,WMSPalletDtl.OutPcsQty,WMSPalletDtl.AllocateQty" & _
            " From WMSPalletDtl,WMSInItem,WMSInMain" & _
            " Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID" & _
            " And WMSPalletDtl.PalletID=" & CStr(lKey)
        ors = G_objService.DB_ExecSelectSQL(strSQL, False)
        While (ors.EOF = False)
            If G_objService.SB_MyVal(ors.Fields("ConfirmFlag").Value) > 0 Then
                ors.Close()
                strErrorMsg = "此托盘货物已入库完成，不可删除!"
                Return False
            End If
            If G_objService.SB_MyVal(ors.Fields("OutPcsQty").Value) > 0 Then
                ors.Close()
                strErrorMsg = "此托盘货物已有出库，不可删除!"
                Return False
            End If
            If G_objService.SB_MyVal(ors.Fields("AllocateQty").Value) > 0 Then
                ors.Close()
                strErrorMsg = "此托盘货物已有配货，不可删除!"
                Return False
            End If
            ors.MoveNext()
        End While
        ors.Close()
        Return True ' 检测可否删除
    End Function
    ''' <summary>
    ''' Builds a pipe-separated record of the pallet from this object's fields and writes it with
    ''' G_MakeLogWMS, so it has to run while the fields still hold the deleted pallet, before
    ''' ClearData.
    ''' </summary>
    Private Sub SubMakeLogDelete()
        Dim strLogInfo As String
        '记录删除日志
        strLogInfo = "删除Pallet PalletID=" & Trim(CStr(lPalletID)) & _
                                "| InMainID=" & lInMainID
        strLogInfo = strLogInfo & " BarCode=" & strPalletBarCode _
                            & "| PalletFlowCode=" & strPalletFlowCode _
                            & "| LocationNo=" & strLocationNo & "|"
        strLogInfo = strLogInfo & " CargoNo=" & strPalletCargoNos _
                    & "| CargoName=" & Trim(strPalletCargoNames) & "|"

        strLogInfo = strLogInfo & " Qty=" & CStr(cPalletPcsQty) _
                            & "| OutQty=" & Trim(CStr(cOutPcsQty)) & "|"
        strLogInfo = strLogInfo & " ChgDate=" & CStr(dtChangeDate) _
                            & "| AddType=" & Trim(CStr(lAddType)) & "|"
        strLogInfo = strLogInfo & " ChgDate=" & CStr(dtMakingDate) _
                             & "| MakingPerson=" & Trim(strMakingPersonNo) & "|"
        strLogInfo = strLogInfo & " OverDate=" & CStr(dtOverDate) _
                             & "| OverPerson=" & Trim(strOverPersonNo) & "|"
        strLogInfo = strLogInfo & " CheckDate=" & CStr(dtCheckDate) _
                             & "| CheckPerson=" & Trim(strCheckPersonNo) & "|"
        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogInfo, -1, -1, lInMainID, -1, -1, lPalletID, -1, -1, -1, -1, -1, "", "", "")
    End Sub
#End Region
End Class
