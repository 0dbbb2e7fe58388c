' Wraps one row of the MsgMain table in an object that loads, copies, inserts, updates and deletes
' that row through the shared G_objService connection, which SetService must set before any
' database method runs. Each data field is exposed by a property whose setter moves a loaded
' object into the changed state. SaveToDB uses that status to choose between an INSERT built by
' GetInsertSQL, an UPDATE built by GetUpdateSQL, or no database call. Failures return False and
' append text to ErrorMessage. Sys_MSGSendInner saves a new message and then writes one MsgTo row
' per recipient number, each keyed by the new MessageID.
Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' The class keeps no connection of its own. Every database call goes through G_objService, which
''' this class assigns in SetService but does not declare, so the same service object serves all of
''' its methods.
''' </summary>
Public Class MsgMain
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Lifecycle state read by SaveToDB: NEW means insert, CHANGED means update, LOADED means
    ''' nothing to write, and any other value is an error. Property setters move it through
    ''' ChangeObjStatus; LoadFromDB, SaveToDB, CopyFromDB, Delete and ClearData assign it directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for the caller. Error handlers append to it with &amp;= and no method clears it
    ''' on entry, so text from several failed calls can pile up until a caller assigns ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. -1 means the object is not tied to a row: ClearData sets it,
    ''' CopyFromDB sets it, and the default key arguments of LoadFromDB, CopyFromDB and Delete fall
    ''' back to it.
    ''' </summary>
    Private lMessageID As Integer
    Private lMSGMainType As Integer
    Private lMSGSubType As Integer
    Private lMSGInOutFlag As Integer
    Private lFromPersonType As Integer
    Private strFromPersonNo As String
    Private strFromPersonName As String
    Private strToPersonNames As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01. Sys_MSGSendInner treats any value before 1910-01-01 as
    ''' unset and replaces it with the current time before saving.
    ''' </summary>
    Private dtSentDate As Date
    Private strTopic As String
    Private strMsgContent As String
    Private strWXTemplet As String
    Private lLevelType As Integer
    Private strHTMLLink As String
    Private strMsgNote As String
    Private dtScheduleDate As Date
    Private lMsgStatus As Integer
    ''' <summary>
    ''' From here down, the reference IDs are reset to -1 by ClearData while the type and status
    ''' fields above get 0. A message tied to no order is therefore written with OrderBillID=-1, not
    ''' 0.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lWMSInPreMainID As Integer
    Private lWMSInMainID As Integer
    Private lWMSOutPreMainID As Integer
    Private lWMSOutMainID As Integer
    Private lWMSStkFeeMakeID As Integer
    Private lWMSOutSaleID As Integer
    Private lWMSInventoryID As Integer
    Private lWMSPalletID As Integer
    Private lWMSMortgageID As Integer
    Private lWMSProcessID As Integer
    Private lTrkCarBillID As Integer
    Private lTrkTruckBillID As Integer
    Private lTrkProcessID As Integer
    Private lConMConID As Integer
    Private lConBillID As Integer
    Private lOrderFeeID As Integer
    Private lInvoiceID As Integer
    Private lVoucherID As Integer
    Private lVoucherFeeID As Integer
    Private strMTKeyNo As String
    Private lMTType As Integer
    Private lB2CExpressID As Integer
    Private lPriPriceID As Integer
    Private lWMSMortReleaseID As Integer

    ''' <summary>
    ''' A new object starts cleared, with status NEW and MessageID -1. A SaveToDB call right after
    ''' construction therefore inserts a row.
    ''' </summary>
    Sub New()
        '初始化对象
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is accepted. On False, G_objService keeps whatever it held before,
    ''' so the database methods keep using the earlier service, if any.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Assigning this property bypasses ChangeObjStatus. A caller can force any status, for example
    ''' LOADED to make SaveToDB skip writing, or NEW to make it insert again.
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
    ''' <summary>
    ''' Reading returns the accumulated text. Assigning replaces it, which is the only way for a
    ''' caller to reset it between operations.
    ''' </summary>
    Public Property ErrorMessage() As String

        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the data properties, setting the key does not mark the object changed. Set MessageID
    ''' and then call LoadFromDB() with no argument to load that row, because the default key falls
    ''' back to this field.
    ''' </summary>
    Public Property MessageID() As Integer
        Get
            MessageID = lMessageID
        End Get
        Set(ByVal Value As Integer)
            lMessageID = Value
        End Set
    End Property
    ''' <summary>
    ''' All data properties share one pattern: the field and the status change only when the new
    ''' value differs. For example, after LoadFromDB the status is LOADED; setting a different
    ''' MSGMainType makes it CHANGED, while setting the same value again leaves it LOADED, so
    ''' SaveToDB writes nothing.
    ''' </summary>
    Public Property MSGMainType() As Integer
        Get
            MSGMainType = lMSGMainType
        End Get
        Set(ByVal Value As Integer)
            If lMSGMainType <> Value Then
                lMSGMainType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MSGSubType() As Integer
        Get
            MSGSubType = lMSGSubType
        End Get
        Set(ByVal Value As Integer)
            If lMSGSubType <> Value Then
                lMSGSubType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MSGInOutFlag() As Integer
        Get
            MSGInOutFlag = lMSGInOutFlag
        End Get
        Set(ByVal Value As Integer)
            If lMSGInOutFlag <> Value Then
                lMSGInOutFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FromPersonType() As Integer
        Get
            FromPersonType = lFromPersonType
        End Get
        Set(ByVal Value As Integer)
            If lFromPersonType <> Value Then
                lFromPersonType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FromPersonNo() As String
        Get
            FromPersonNo = strFromPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to a field
            ' holding "" does not mark the object changed and leaves the field as "".
            If strFromPersonNo <> Value Then
                strFromPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FromPersonName() As String
        Get
            FromPersonName = strFromPersonName
        End Get
        Set(ByVal Value As String)
            If strFromPersonName <> Value Then
                strFromPersonName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ToPersonNames() As String
        Get
            ToPersonNames = strToPersonNames
        End Get
        Set(ByVal Value As String)
            If strToPersonNames <> Value Then
                strToPersonNames = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SentDate() As Date
        Get
            SentDate = dtSentDate
        End Get
        Set(ByVal Value As Date)
            ' Date fields follow the same rule. Assigning the same instant again, including the
            ' 1900-01-01 default, does not count as a change.
            If dtSentDate <> Value Then
                dtSentDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Topic() As String
        Get
            Topic = strTopic
        End Get
        Set(ByVal Value As String)
            If strTopic <> Value Then
                strTopic = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgContent() As String
        Get
            MsgContent = strMsgContent
        End Get
        Set(ByVal Value As String)
            If strMsgContent <> Value Then
                strMsgContent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WXTemplet() As String
        Get
            WXTemplet = strWXTemplet
        End Get
        Set(ByVal Value As String)
            If strWXTemplet <> Value Then
                strWXTemplet = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LevelType() As Integer
        Get
            LevelType = lLevelType
        End Get
        Set(ByVal Value As Integer)
            If lLevelType <> Value Then
                lLevelType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HTMLLink() As String
        Get
            HTMLLink = strHTMLLink
        End Get
        Set(ByVal Value As String)
            If strHTMLLink <> Value Then
                strHTMLLink = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgNote() As String
        Get
            MsgNote = strMsgNote
        End Get
        Set(ByVal Value As String)
            If strMsgNote <> Value Then
                strMsgNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ScheduleDate() As Date
        Get
            ScheduleDate = dtScheduleDate
        End Get
        Set(ByVal Value As Date)
            If dtScheduleDate <> Value Then
                dtScheduleDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MsgStatus() As Integer
        Get
            MsgStatus = lMsgStatus
        End Get
        Set(ByVal Value As Integer)
            If lMsgStatus <> Value Then
                lMsgStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property WMSInPreMainID() As Integer
        Get
            WMSInPreMainID = lWMSInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInPreMainID <> Value Then
                lWMSInPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSInMainID() As Integer
        Get
            WMSInMainID = lWMSInMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInMainID <> Value Then
                lWMSInMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSOutPreMainID() As Integer
        Get
            WMSOutPreMainID = lWMSOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutPreMainID <> Value Then
                lWMSOutPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSOutMainID() As Integer
        Get
            WMSOutMainID = lWMSOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutMainID <> Value Then
                lWMSOutMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSStkFeeMakeID() As Integer
        Get
            WMSStkFeeMakeID = lWMSStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            If lWMSStkFeeMakeID <> Value Then
                lWMSStkFeeMakeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSOutSaleID() As Integer
        Get
            WMSOutSaleID = lWMSOutSaleID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutSaleID <> Value Then
                lWMSOutSaleID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSInventoryID() As Integer
        Get
            WMSInventoryID = lWMSInventoryID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInventoryID <> Value Then
                lWMSInventoryID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSPalletID() As Integer
        Get
            WMSPalletID = lWMSPalletID
        End Get
        Set(ByVal Value As Integer)
            If lWMSPalletID <> Value Then
                lWMSPalletID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSMortgageID() As Integer
        Get
            WMSMortgageID = lWMSMortgageID
        End Get
        Set(ByVal Value As Integer)
            If lWMSMortgageID <> Value Then
                lWMSMortgageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSProcessID() As Integer
        Get
            WMSProcessID = lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            If lWMSProcessID <> Value Then
                lWMSProcessID = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkTruckBillID() As Integer
        Get
            TrkTruckBillID = lTrkTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkTruckBillID <> Value Then
                lTrkTruckBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkProcessID() As Integer
        Get
            TrkProcessID = lTrkProcessID
        End Get
        Set(ByVal Value As Integer)
            If lTrkProcessID <> Value Then
                lTrkProcessID = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property OrderFeeID() As Integer
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal Value As Integer)
            If lOrderFeeID <> Value Then
                lOrderFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherID <> Value Then
                lVoucherID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoucherFeeID() As Integer
        Get
            VoucherFeeID = lVoucherFeeID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFeeID <> Value Then
                lVoucherFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MTKeyNo() As String
        Get
            MTKeyNo = strMTKeyNo
        End Get
        Set(ByVal Value As String)
            If strMTKeyNo <> Value Then
                strMTKeyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MTType() As Integer
        Get
            MTType = lMTType
        End Get
        Set(ByVal Value As Integer)
            If lMTType <> Value Then
                lMTType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property B2CExpressID() As Integer
        Get
            B2CExpressID = lB2CExpressID
        End Get
        Set(ByVal Value As Integer)
            If lB2CExpressID <> Value Then
                lB2CExpressID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriPriceID() As Integer
        Get
            PriPriceID = lPriPriceID
        End Get
        Set(ByVal Value As Integer)
            If lPriPriceID <> Value Then
                lPriPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSMortReleaseID() As Integer
        Get
            WMSMortReleaseID = lWMSMortReleaseID
        End Get
        Set(ByVal Value As Integer)
            If lWMSMortReleaseID <> Value Then
                lWMSMortReleaseID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '装载数据对象
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error in this method, including one raised inside the service calls, jumps
        ' to ErrorHandle, which clears the object.
        On Error GoTo ErrorHandle
        ' The default argument of -1 means "reload my own key". A freshly cleared object also
        ' holds -1, so with no argument it fails at the next check.
        If lKey < 0 Then lKey = lMessageID
        ' A negative key returns False before any database access and without clearing data or
        ' setting ErrorMessage, unlike the other failure paths.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        ' The result is preset to False so that every exit through ErrorHandle reports failure.
        LoadFromDB = False
        ' No usable connection jumps to ErrorHandle, which appends an empty-connection message and
        ' wipes the object's current values through ClearData.
        If G_objService.DB_IsConnect() Then
            ' A missing row (EOF) also lands in ErrorHandle, so loading a key that does not exist
            ' leaves the object cleared, with status NEW and MessageID -1, rather than holding
            ' stale values.
            If LoadDataFromDB(lKey) = False Then
                GoTo ErrorHandle
            End If
            ' The key is stored again after the column reads, although LoadDataFromDB already
            ' copied MessageID from the row itself.
            lMessageID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' LOADED is set only after a successful read, so the field assignments inside
        ' LoadDataFromDB do not pass through the setters and do not trigger ChangeObjStatus.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED
        Exit Function

' Error path: ClearData resets every field and the status to NEW, then the runtime error text, if
' any, is appended to the message already set.
ErrorHandle:
        Call ClearData()
        strErrorMsg &= ErrorToString()
        LoadFromDB = False


    End Function
    '装载数据对象并把状态设置为新增(用于赋值型新增)
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        ' Same key resolution as LoadFromDB: with no argument the object copies its own row, and a
        ' negative result fails without touching data or ErrorMessage.
        If lKey < 0 Then lKey = lMessageID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When the same key is already loaded, the values in memory are reused without reading the
        ' row again, and MessageID is dropped as on the reload path. An object in CHANGED status
        ' is reloaded instead, which discards its unsaved edits.
        If lKey = lMessageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED Then
            lMessageID = -1

            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            CopyFromDB = True
            Exit Function
        End If

        ' On the load path the row is read fresh, then detached: with MessageID -1 and status NEW,
        ' the next SaveToDB inserts a second row holding the same values and gets a new key.
        If LoadFromDB(lKey) Then
            lMessageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            CopyFromDB = True
            Exit Function
        Else
            ' LoadFromDB has already cleared the object and set ErrorMessage, so a failed copy
            ' leaves a blank NEW object, not the values it held before.
            CopyFromDB = False
        End If

    End Function
    '保存数据库对象
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandle
        ' Preset so that exits through ErrorHandle, which does not assign the result, report
        ' False.
        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            ' The status chooses the SQL. Only NEW and CHANGED touch the database, so calling
            ' SaveToDB twice in a row writes once and the second call returns True.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The insert returns the new key. Any value of 0 or below is treated as
                    ' failure, and in that case lMessageID keeps that returned value.
                    lMessageID = G_objService.DB_GetInsertID(strSQL, False)
                    ' On success the object switches to LOADED with its new key, so later property
                    ' edits produce an UPDATE against the row just inserted.
                    If lMessageID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
                    ' The UPDATE targets the row whose MessageID equals lMessageID. An object that
                    ' is CHANGED but still holds -1 matches no row with that key.
                    strSQL = GetUpdateSQL()

                    ' A False result from the service keeps the CHANGED status, so the same edits
                    ' can be retried with another SaveToDB call.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing to write. This is also the state after LoadFromDB, or after a save whose
                ' later property assignments repeated the current values.
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED
                    '当前状态已经存盘取数据
                    SaveToDB = True
                ' Covers DELETED and any other value; the object refuses to save instead of
                ' guessing between insert and update.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function

ErrorHandle:
        ' The result stays False from the preset, and the runtime error text is appended to the
        ' specific message set before the jump.
        strErrorMsg &= ErrorToString()

    End Function
    '删除数据对象
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandle
        ' The default argument deletes the object's own row. An explicit key deletes that row
        ' instead, but the object is still cleared afterwards, whatever row it held.
        If lKey < 0 Then lKey = lMessageID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer joined straight into the statement, so no quoting is needed.
            ' For example, key 42 gives "Delete From MsgMain Where MessageID= 42".
            strSQL = "Delete From MsgMain Where MessageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The status becomes NEW, and ClearData runs after this branch and sets MessageID
                ' to -1, so a later SaveToDB on this object inserts a fresh row rather than
                ' updating the deleted one.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        '清除数据
        Call ClearData()

        Exit Function

ErrorHandle:
        ' Failures do not clear the object, so after a failed delete it keeps its values and
        ' status.
        strErrorMsg &= ErrorToString()

    End Function

    ''' <summary>
    ''' Reads one row into the fields without going through the property setters, so the status is
    ''' left to the caller (LoadFromDB sets LOADED). It returns False for a missing row or a runtime
    ''' error.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        Dim strSQL As String

        On Error GoTo ErrorHandle
        LoadDataFromDB = False
        ' The key is numeric and inserted without quotes. Selecting all columns means the Fields
        ' lookups below fail with a runtime error if a named column is absent from the table.
        strSQL = "Select * From MsgMain Where MessageID = " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An empty result closes the recordset and returns False without an error message, so
        ' LoadFromDB adds only its own error text.
        If rsData.EOF = True Then
            rsData.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns go through SB_MyVal, text columns through SB_MyTrim and date columns
        ' through DB_MyDate, so each field receives a value of its own type from the raw column
        ' value.
        lMessageID = G_objService.SB_MyVal(rsData.Fields("MessageID").Value)
        lMSGMainType = G_objService.SB_MyVal(rsData.Fields("MSGMainType").Value)
        lMSGSubType = G_objService.SB_MyVal(rsData.Fields("MSGSubType").Value)
        lMSGInOutFlag = G_objService.SB_MyVal(rsData.Fields("MSGInOutFlag").Value)
        lFromPersonType = G_objService.SB_MyVal(rsData.Fields("FromPersonType").Value)
        strFromPersonNo = G_objService.SB_MyTrim(rsData.Fields("FromPersonNo").Value)
        strFromPersonName = G_objService.SB_MyTrim(rsData.Fields("FromPersonName").Value)
        strToPersonNames = G_objService.SB_MyTrim(rsData.Fields("ToPersonNames").Value)
        dtSentDate = G_objService.DB_MyDate(rsData.Fields("SentDate").Value)
        strTopic = G_objService.SB_MyTrim(rsData.Fields("Topic").Value)
        strMsgContent = G_objService.SB_MyTrim(rsData.Fields("MsgContent").Value)
        strWXTemplet = G_objService.SB_MyTrim(rsData.Fields("WXTemplet").Value)
        lLevelType = G_objService.SB_MyVal(rsData.Fields("LevelType").Value)
        strHTMLLink = G_objService.SB_MyTrim(rsData.Fields("HTMLLink").Value)
        strMsgNote = G_objService.SB_MyTrim(rsData.Fields("MsgNote").Value)
        dtScheduleDate = G_objService.DB_MyDate(rsData.Fields("ScheduleDate").Value)
        lMsgStatus = G_objService.SB_MyVal(rsData.Fields("MsgStatus").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        lWMSInPreMainID = G_objService.SB_MyVal(rsData.Fields("WMSInPreMainID").Value)
        lWMSInMainID = G_objService.SB_MyVal(rsData.Fields("WMSInMainID").Value)
        lWMSOutPreMainID = G_objService.SB_MyVal(rsData.Fields("WMSOutPreMainID").Value)
        lWMSOutMainID = G_objService.SB_MyVal(rsData.Fields("WMSOutMainID").Value)
        lWMSStkFeeMakeID = G_objService.SB_MyVal(rsData.Fields("WMSStkFeeMakeID").Value)
        lWMSOutSaleID = G_objService.SB_MyVal(rsData.Fields("WMSOutSaleID").Value)
        lWMSInventoryID = G_objService.SB_MyVal(rsData.Fields("WMSInventoryID").Value)
        lWMSPalletID = G_objService.SB_MyVal(rsData.Fields("WMSPalletID").Value)
        lWMSMortgageID = G_objService.SB_MyVal(rsData.Fields("WMSMortgageID").Value)
        lWMSProcessID = G_objService.SB_MyVal(rsData.Fields("WMSProcessID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rsData.Fields("TrkCarBillID").Value)
        lTrkTruckBillID = G_objService.SB_MyVal(rsData.Fields("TrkTruckBillID").Value)
        lTrkProcessID = G_objService.SB_MyVal(rsData.Fields("TrkProcessID").Value)
        lConMConID = G_objService.SB_MyVal(rsData.Fields("ConMConID").Value)
        lConBillID = G_objService.SB_MyVal(rsData.Fields("ConBillID").Value)
        lOrderFeeID = G_objService.SB_MyVal(rsData.Fields("OrderFeeID").Value)
        lInvoiceID = G_objService.SB_MyVal(rsData.Fields("InvoiceID").Value)
        lVoucherID = G_objService.SB_MyVal(rsData.Fields("VoucherID").Value)
        lVoucherFeeID = G_objService.SB_MyVal(rsData.Fields("VoucherFeeID").Value)
        strMTKeyNo = G_objService.SB_MyTrim(rsData.Fields("MTKeyNo").Value)
        lMTType = G_objService.SB_MyVal(rsData.Fields("MTType").Value)
        lB2CExpressID = G_objService.SB_MyVal(rsData.Fields("B2CExpressID").Value)
        lPriPriceID = G_objService.SB_MyVal(rsData.Fields("PriPriceID").Value)
        lWMSMortReleaseID = G_objService.SB_MyVal(rsData.Fields("WMSMortReleaseID").Value)
        rsData.Close()
        Exit Function

ErrorHandle:
        ' The recordset may be unset, if the select itself failed, or already closed, so it is
        ' closed only when it exists and is still open.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg &= ErrorToString()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column from the current fields, not only the ones that
    ''' were changed. MessageID is left out of SET and used only in the WHERE clause.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MsgMain Set "
        ' Integer fields are joined without quotes. Text fields are wrapped in single quotes after
        ' SB_FormatSQLString, and dates after Format, so each value matches its column kind.
        strSQL = strSQL & "MSGMainType=" & lMSGMainType & ","
        strSQL = strSQL & "MSGSubType=" & lMSGSubType & ","
        strSQL = strSQL & "MSGInOutFlag=" & lMSGInOutFlag & ","
        strSQL = strSQL & "FromPersonType=" & lFromPersonType & ","
        ' Every text value goes through SB_FormatSQLString before it is placed between the quotes.
        ' A new text column must follow the same pattern.
        strSQL = strSQL & "FromPersonNo='" & G_objService.SB_FormatSQLString(strFromPersonNo) & "',"
        strSQL = strSQL & "FromPersonName='" & G_objService.SB_FormatSQLString(strFromPersonName) & "',"
        strSQL = strSQL & "ToPersonNames='" & G_objService.SB_FormatSQLString(strToPersonNames) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form. For example, the cleared
        ' default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "SentDate='" & Format(dtSentDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Topic='" & G_objService.SB_FormatSQLString(strTopic) & "',"
        strSQL = strSQL & "MsgContent='" & G_objService.SB_FormatSQLString(strMsgContent) & "',"
        strSQL = strSQL & "WXTemplet='" & G_objService.SB_FormatSQLString(strWXTemplet) & "',"
        strSQL = strSQL & "LevelType=" & lLevelType & ","
        strSQL = strSQL & "HTMLLink='" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "MsgNote='" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "ScheduleDate='" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MsgStatus=" & lMsgStatus & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "WMSInPreMainID=" & lWMSInPreMainID & ","
        strSQL = strSQL & "WMSInMainID=" & lWMSInMainID & ","
        strSQL = strSQL & "WMSOutPreMainID=" & lWMSOutPreMainID & ","
        strSQL = strSQL & "WMSOutMainID=" & lWMSOutMainID & ","
        strSQL = strSQL & "WMSStkFeeMakeID=" & lWMSStkFeeMakeID & ","
        strSQL = strSQL & "WMSOutSaleID=" & lWMSOutSaleID & ","
        strSQL = strSQL & "WMSInventoryID=" & lWMSInventoryID & ","
        strSQL = strSQL & "WMSPalletID=" & lWMSPalletID & ","
        strSQL = strSQL & "WMSMortgageID=" & lWMSMortgageID & ","
        strSQL = strSQL & "WMSProcessID=" & lWMSProcessID & ","
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strSQL = strSQL & "TrkTruckBillID=" & lTrkTruckBillID & ","
        strSQL = strSQL & "TrkProcessID=" & lTrkProcessID & ","
        strSQL = strSQL & "ConMConID=" & lConMConID & ","
        strSQL = strSQL & "ConBillID=" & lConBillID & ","
        strSQL = strSQL & "OrderFeeID=" & lOrderFeeID & ","
        strSQL = strSQL & "InvoiceID=" & lInvoiceID & ","
        strSQL = strSQL & "VoucherID=" & lVoucherID & ","
        strSQL = strSQL & "VoucherFeeID=" & lVoucherFeeID & ","
        strSQL = strSQL & "MTKeyNo='" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSQL = strSQL & "MTType=" & lMTType & ","
        strSQL = strSQL & "B2CExpressID=" & lB2CExpressID & ","
        strSQL = strSQL & "PriPriceID=" & lPriPriceID & ","
        ' The last assignment has no trailing comma. A column added after it must add a comma
        ' here, or the statement will not parse.
        strSQL = strSQL & "WMSMortReleaseID=" & lWMSMortReleaseID & ""

        ' For an object that was never saved, lMessageID is -1, so this produces "Where
        ' MessageID=-1".
        strSQL = strSQL & " Where MessageID=" & lMessageID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT without MessageID, whose value is obtained when SaveToDB passes this
    ''' statement to DB_GetInsertID. The column list and the value list are matched only by
    ''' position.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column order here must match the value order below entry for entry. Adding a column
        ' means adding it at the same position in both lists.
        strSQL = "Insert Into MsgMain ("
        strSQL = strSQL & "MSGMainType,"
        strSQL = strSQL & "MSGSubType,"
        strSQL = strSQL & "MSGInOutFlag,"
        strSQL = strSQL & "FromPersonType,"
        strSQL = strSQL & "FromPersonNo,"
        strSQL = strSQL & "FromPersonName,"
        strSQL = strSQL & "ToPersonNames,"
        strSQL = strSQL & "SentDate,"
        strSQL = strSQL & "Topic,"
        strSQL = strSQL & "MsgContent,"
        strSQL = strSQL & "WXTemplet,"
        strSQL = strSQL & "LevelType,"
        strSQL = strSQL & "HTMLLink,"
        strSQL = strSQL & "MsgNote,"
        strSQL = strSQL & "ScheduleDate,"
        strSQL = strSQL & "MsgStatus,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "WMSInPreMainID,"
        strSQL = strSQL & "WMSInMainID,"
        strSQL = strSQL & "WMSOutPreMainID,"
        strSQL = strSQL & "WMSOutMainID,"
        strSQL = strSQL & "WMSStkFeeMakeID,"
        strSQL = strSQL & "WMSOutSaleID,"
        strSQL = strSQL & "WMSInventoryID,"
        strSQL = strSQL & "WMSPalletID,"
        strSQL = strSQL & "WMSMortgageID,"
        strSQL = strSQL & "WMSProcessID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TrkTruckBillID,"
        strSQL = strSQL & "TrkProcessID,"
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "OrderFeeID,"
        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "VoucherID,"
        strSQL = strSQL & "VoucherFeeID,"
        strSQL = strSQL & "MTKeyNo,"
        strSQL = strSQL & "MTType,"
        strSQL = strSQL & "B2CExpressID,"
        strSQL = strSQL & "PriPriceID,"
        strSQL = strSQL & "WMSMortReleaseID"
        ' The values follow, in the same order as the columns above.
        strSQL = strSQL & ") Values("

        ' Integers are unquoted, and text and dates are quoted, exactly as in GetUpdateSQL.
        strSQL = strSQL & lMSGMainType & ","
        strSQL = strSQL & lMSGSubType & ","
        strSQL = strSQL & lMSGInOutFlag & ","
        strSQL = strSQL & lFromPersonType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFromPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFromPersonName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNames) & "',"
        strSQL = strSQL & "'" & Format(dtSentDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTopic) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMsgContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXTemplet) & "',"
        strSQL = strSQL & lLevelType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "'" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lMsgStatus & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lWMSInPreMainID & ","
        strSQL = strSQL & lWMSInMainID & ","
        strSQL = strSQL & lWMSOutPreMainID & ","
        strSQL = strSQL & lWMSOutMainID & ","
        strSQL = strSQL & lWMSStkFeeMakeID & ","
        strSQL = strSQL & lWMSOutSaleID & ","
        strSQL = strSQL & lWMSInventoryID & ","
        strSQL = strSQL & lWMSPalletID & ","
        strSQL = strSQL & lWMSMortgageID & ","
        strSQL = strSQL & lWMSProcessID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & lTrkTruckBillID & ","
        strSQL = strSQL & lTrkProcessID & ","
        strSQL = strSQL & lConMConID & ","
        strSQL = strSQL & lConBillID & ","
        strSQL = strSQL & lOrderFeeID & ","
        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & lVoucherID & ","
        strSQL = strSQL & lVoucherFeeID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSQL = strSQL & lMTType & ","
        strSQL = strSQL & lB2CExpressID & ","
        strSQL = strSQL & lPriPriceID & ","
        ' Last value, with no trailing comma. The closing parenthesis is added next.
        strSQL = strSQL & lWMSMortReleaseID & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function
    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Clearing also resets the status to NEW and the key to -1, so a cleared object is always
        ' ready to be inserted. LoadFromDB and Delete rely on this to leave no stale values
        ' behind.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
        ' -1 is the "no row" marker that the key-defaulting methods test with < 0.
        lMessageID = -1
        lMSGMainType = 0
        lMSGSubType = 0
        lMSGInOutFlag = 0
        lFromPersonType = 0
        strFromPersonNo = ""
        strFromPersonName = ""
        strToPersonNames = ""
        ' The string literal is converted to a Date. The resulting 1900-01-01 is below the
        ' 1910-01-01 threshold that Sys_MSGSendInner uses to detect an unset send date.
        dtSentDate = CDate("1900-01-01")
        strTopic = ""
        strMsgContent = ""
        strWXTemplet = ""
        lLevelType = 0
        strHTMLLink = ""
        strMsgNote = ""
        dtScheduleDate = CDate("1900-01-01")
        lMsgStatus = 0
        ' All reference IDs reset to -1, not 0, so these columns are written as -1 when nothing
        ' was linked.
        lOrderBillID = -1
        lHBillID = -1
        lWMSInPreMainID = -1
        lWMSInMainID = -1
        lWMSOutPreMainID = -1
        lWMSOutMainID = -1
        lWMSStkFeeMakeID = -1
        lWMSOutSaleID = -1
        lWMSInventoryID = -1
        lWMSPalletID = -1
        lWMSMortgageID = -1
        lWMSProcessID = -1
        lTrkCarBillID = -1
        lTrkTruckBillID = -1
        lTrkProcessID = -1
        lConMConID = -1
        lConBillID = -1
        lOrderFeeID = -1
        lInvoiceID = -1
        lVoucherID = -1
        lVoucherFeeID = -1
        strMTKeyNo = ""
        lMTType = 0
        lB2CExpressID = -1
        lPriPriceID = -1
        lWMSMortReleaseID = -1

    End Sub

    '初始化时赋予对象缺省值!
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub
    ''' <summary>
    ''' Called by every data setter after a real change. It records the edit only for a LOADED
    ''' object, which tells SaveToDB to issue an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()


        Select Case lObjStatus
            ' A NEW object stays NEW, so edits made before the first save are still written by the
            ' INSERT.
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                '当前状态是新增则不改变
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
                '当前状态已经是修改则不改变
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_LOADED
                '当前状态是由数据库取出的则改变为修改
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
            ' A DELETED object is left as it is, so edits do not revive it, and SaveToDB still
            ' rejects it.
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
                '不处理此状态
        End Select

    End Sub

    '内部信息发送
    Public Function Sys_MSGSendInner(ByVal lMsgSendType As MyConst.MsgSendType, ByVal strToPersons As String) As Boolean
        Dim strSendPersonNo As String
        Dim objMsgTo As MsgTo
        ' Starts True and is cleared by any failed recipient save. This lets the loop keep trying
        ' the other recipients while still reporting overall failure.
        Dim bAllSaved As Boolean = True


        ' Only an unsaved message can be sent, because the SaveToDB call below must perform an
        ' INSERT to obtain a fresh MessageID for the recipient rows.
        If Me.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW Then
            strErrorMsg = "对象状态必须是新增状态!"
            Return False
        End If

        ' With no sender number set, the number comes from the service's parameter lookup with key
        ' 101. The name is then looked up from that number, which replaces any sender name already
        ' set.
        If strFromPersonNo.Length = 0 Then
            strFromPersonNo = G_objService.LG_GetParaStr(101)
            strFromPersonName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MAINTAIN_PERSON_NAME, strFromPersonNo)
        End If

        ' Option Strict Off lets this Date be compared with a string literal. A cleared object
        ' holds 1900-01-01, which is earlier, so it is stamped with the current time.
        If Me.dtSentDate < "1910-01-01" Then
            Me.dtSentDate = Now()
        End If

        ' One MsgTo object is reused for all recipients and is given the same service, so its own
        ' SaveToDB runs on the same connection.
        objMsgTo = New MsgTo
        objMsgTo.SetService(G_objService)
        ' If the message insert fails, no recipient rows are written and False is returned, with
        ' ErrorMessage set by SaveToDB.
        If SaveToDB() Then

            ' The recipient list is split on commas with a 1-based index. For example, "P01,P02"
            ' gives two items and two MsgTo rows, both carrying this message's new key.
            For nDx As Integer = 1 To G_objService.SB_SeperateGetCount(strToPersons, ",")
                strSendPersonNo = G_objService.SB_SeperateGetItem(strToPersons, nDx, ",")
                ' Empty items, such as the middle item of "P01,,P02", are skipped without creating
                ' a row.
                If strSendPersonNo.Length > 0 Then
                    ' Clearing before each recipient returns the MsgTo object to its NEW state, so
                    ' its SaveToDB inserts a new row each time instead of updating the previous
                    ' recipient's row.
                    objMsgTo.ClearData()
                    ' The key assigned by the insert above links each recipient row to this
                    ' message.
                    objMsgTo.MessageID = Me.lMessageID
                    objMsgTo.MSGSendType = lMsgSendType
                    objMsgTo.ToPerson = strSendPersonNo
                    ' The message row is already committed. A failed recipient save makes the
                    ' method return False after the remaining recipients are tried, and nothing
                    ' undoes the message row.
                    If objMsgTo.SaveToDB() = False Then
                        strErrorMsg = "新增数据错误!"
                        bAllSaved = False
                    End If
                End If
            Next
            ' True only when the message and every non-empty recipient were saved. If the list
            ' yields no items, the message row alone is saved and True is returned.
            Return bAllSaved
        Else
            ' Only reached when the message row itself was not saved.
            Return False
        End If


    End Function

End Class
