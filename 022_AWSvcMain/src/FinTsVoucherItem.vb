' Maps one row of the FinTsVoucherItem table onto an in-memory object that can be loaded, copied,
' edited, saved and deleted through the server object that SetService stores in G_objService.
' LoadFromDB reads a row through LoadDataFromDB and marks the object IsLoaded. The persisted
' property setters then move it to IsChanged through ChangeObjStatus, and SaveToDB picks an INSERT
' or UPDATE from that status. ClearData resets every field and sets IsNew with key -1; the
' constructor, a failed load and a delete of the object's own row all leave the object in that
' state, while CopyFromDB changes only the key and status and keeps the values it read. SetService
' must succeed before any database method is called, and failures come back as False with text
' gathered in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class FinTsVoucherItem
    Inherits SysBaseCargo
    '----------------------------------------------------------------------------
    ' File Name   : FinTsVoucherItem
    ' Create Date : 2003-05-25
    ' Business    : clsFinTsVoucherItem
    ' Module      : FinCore
    ' Class Object: FinTsVoucherItem
    '----------------------------------------------------------------------------

    '----------------------------------------------------------------------------
    ' Standard Variable declaration
    '----------------------------------------------------------------------------
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text exposed through ErrorMessage; the database methods append ErrorToString's text to
    ''' it on their failure paths rather than replacing it.
    ''' </summary>
    Private strErrorMsg As String

    '----------------------------------------------------------------------------
    'Property Variable Declaration
    '----------------------------------------------------------------------------
    Private lVoucherItemID As Integer
    ''' <summary>
    ''' The fields from here down to strItemFeeNote are the persisted columns that LoadDataFromDB
    ''' reads and that GetInsertSQL and GetUpdateSQL write, together with the key above.
    ''' </summary>
    Private lVoucherMainID As Integer
    Private lVoucherItemType As Integer
    Private lItemCacuType As Integer
    Private lItemTaxRate As Integer
    Private lItemCurrency As Integer
    Private lItemPrepayFlag As Integer
    Private lItemAccType As Integer
    Private lItemCdtDbtType As Integer
    ''' <summary>
    ''' Held as Decimal, unlike the other numeric columns, but written into the SQL text by plain
    ''' concatenation like them, with no quoting.
    ''' </summary>
    Private cItemDisRate As Decimal
    Private lItemOrderIdx As Integer
    Private strItemFeeTypeScript As String
    Private strItemFeeTypeNo As String
    Private strItemFeeNote As String

    ''' <summary>
    ''' These three fields live in memory only: they never appear in the SQL built here and their
    ''' setters do not call ChangeObjStatus, so changing them never causes a save.
    ''' </summary>
    Private dTotalFeeAmount As Single
    Private lTotalCount As Integer
    Private lArrIdx As Integer

    '----------------------------------------------------------------------------
    ' Initial Data
    '----------------------------------------------------------------------------
    Sub New()
        MyBase.New()

        'Initialize Data
        SetDefaultNew()

    End Sub

    '----------------------------------------------------------------------------
    ' 设策略模块变量
    '----------------------------------------------------------------------------
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' A server is stored only when it is connected. When DB_IsConnect is false, G_objService
        ' keeps whatever it held before and False is returned, so later database calls keep using
        ' that earlier value.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '----------------------------------------------------------------------------
    ' Structure Assoc Functions
    '----------------------------------------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning ObjStatus directly bypasses ChangeObjStatus, so a caller can force a
            ' state, for example IsChanged to make SaveToDB issue an UPDATE for an unmodified row.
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
    ''' Unlike the other persisted properties, setting the key does not mark the object changed; a
    ''' later UPDATE or Delete targets whatever ID is held here.
    ''' </summary>
    Public Property VoucherItemID() As Integer
        Get
            VoucherItemID = lVoucherItemID
        End Get
        Set(ByVal Value As Integer)
            lVoucherItemID = Value
        End Set
    End Property

    Public Property VoucherMainID() As Integer
        Get
            VoucherMainID = lVoucherMainID
        End Get
        Set(ByVal Value As Integer)
            ' Each persisted setter assigns and calls ChangeObjStatus only when the value differs.
            ' Setting a loaded object's fields back to the values it read therefore keeps it
            ' IsLoaded, and SaveToDB writes nothing. The same pattern repeats in every setter down
            ' to ItemFeeNote.
            If lVoucherMainID <> Value Then
                lVoucherMainID = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherItemType() As Integer
        Get
            VoucherItemType = lVoucherItemType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherItemType <> Value Then
                lVoucherItemType = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCacuType() As Integer
        Get
            ItemCacuType = lItemCacuType
        End Get
        Set(ByVal Value As Integer)
            If lItemCacuType <> Value Then
                lItemCacuType = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemTaxRate() As Integer
        Get
            ItemTaxRate = lItemTaxRate
        End Get
        Set(ByVal Value As Integer)
            If lItemTaxRate <> Value Then
                lItemTaxRate = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCurrency() As Integer
        Get
            ItemCurrency = lItemCurrency
        End Get
        Set(ByVal Value As Integer)
            If lItemCurrency <> Value Then
                lItemCurrency = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemPrepayFlag() As Integer
        Get
            ItemPrepayFlag = lItemPrepayFlag
        End Get
        Set(ByVal Value As Integer)
            If lItemPrepayFlag <> Value Then
                lItemPrepayFlag = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemAccType() As Integer
        Get
            ItemAccType = lItemAccType
        End Get
        Set(ByVal Value As Integer)
            If lItemAccType <> Value Then
                lItemAccType = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCdtDbtType() As Integer
        Get
            ItemCdtDbtType = lItemCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lItemCdtDbtType <> Value Then
                lItemCdtDbtType = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemDisRate() As Decimal
        Get
            ItemDisRate = cItemDisRate
        End Get
        Set(ByVal Value As Decimal)
            If cItemDisRate <> Value Then
                cItemDisRate = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemOrderIdx() As Integer
        Get
            ItemOrderIdx = lItemOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lItemOrderIdx <> Value Then
                lItemOrderIdx = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeTypeScript() As String
        Get
            ItemFeeTypeScript = strItemFeeTypeScript
        End Get
        Set(ByVal Value As String)
            If strItemFeeTypeScript <> Value Then
                strItemFeeTypeScript = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeTypeNo() As String
        Get
            ItemFeeTypeNo = strItemFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strItemFeeTypeNo <> Value Then
                strItemFeeTypeNo = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeNote() As String
        Get
            ItemFeeNote = strItemFeeNote
        End Get
        Set(ByVal Value As String)
            If strItemFeeNote <> Value Then
                strItemFeeNote = Value
                'call other update function

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalFeeAmount() As Single
        Get
            TotalFeeAmount = dTotalFeeAmount
        End Get
        Set(ByVal Value As Single)
            If dTotalFeeAmount <> Value Then
                dTotalFeeAmount = Value
            End If
        End Set
    End Property

    Public Property TotalCount() As Integer
        Get
            TotalCount = lTotalCount
        End Get
        Set(ByVal Value As Integer)
            If lTotalCount <> Value Then
                lTotalCount = Value
            End If
        End Set
    End Property

    Public Property ArrIdx() As Integer
        Get
            ArrIdx = lArrIdx
        End Get
        Set(ByVal Value As Integer)
            If lArrIdx <> Value Then
                lArrIdx = Value
            End If
        End Set
    End Property

    '----------------------------------------------------------------------------
    ' Function Name   : LoadFromDB(Optional lKey as Integer = -1) as Boolean
    ' Function Purpose: Load the Object from DB
    '----------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error in the body jumps to ErrLoad, which clears the object. This includes a
        ' call on G_objService before SetService has stored one.
        On Error GoTo ErrLoad

        ' A negative key means reload the current row. Trace: on a fresh object both lKey and
        ' lVoucherItemID are -1, so the second test returns False before any database access and
        ' without touching strErrorMsg.
        If lKey < 0 Then lKey = lVoucherItemID
        If lKey < 0 Then Return False
        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            ' A missing row and a read error inside LoadDataFromDB both come back as False here
            ' and are handled alike by going to ErrLoad.
            If LoadDataFromDB(lKey) Then

                lVoucherItemID = lKey
                LoadFromDB = True

            Else
                GoTo ErrLoad

            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrLoad

        End If

        ' The status is set only on the success path; the field values were already filled in by
        ' LoadDataFromDB.
        lObjStatus = SysObjStatusConstants.IsLoaded
        Exit Function

        ErrLoad:

        ' A failed load resets every field, sets the status to IsNew and the key to -1, so the
        ' object never keeps half-read or earlier values. For example, LoadFromDB(42) with no row
        ' 42 leaves an empty new object.
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString
        Return False

    End Function

    '----------------------------------------------------------------------------
    ' Function Name   : CopyFromDB(Optional lKey As Integer = -1) As Boolean
    ' Function Purpose: Copy the Object from DB
    '----------------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Copying reads a row and then detaches it: the key becomes -1 and the status IsNew, so
        ' the next SaveToDB inserts these values as a new row instead of updating the source row.
        If lKey < 0 Then lKey = lVoucherItemID
        If lKey < 0 Then Return False

        ' Shortcut when the requested row is already loaded and unedited. Trace: after
        ' LoadFromDB(42), CopyFromDB() takes lKey 42, matches, and detaches without a second
        ' query. An IsChanged object with the same key falls through and is reread, so its unsaved
        ' edits are replaced by the stored row.
        If lKey = lVoucherItemID And lObjStatus = SysObjStatusConstants.IsLoaded Then
            lVoucherItemID = -1
            lObjStatus = SysObjStatusConstants.IsNew
            Return True
        End If

        ' If this load fails, LoadFromDB's error path has already cleared the object, so False
        ' here also means the previous contents are gone.
        If LoadFromDB(lKey) Then
            lVoucherItemID = -1
            lObjStatus = SysObjStatusConstants.IsNew
            Return True
        Else
            Return False
        End If

    End Function

    '----------------------------------------------------------------------------
    ' Function Name   : SaveToDB() as Boolean
    ' Function Purpose: Save the Object to DB
    '----------------------------------------------------------------------------
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrUpdate

        If G_objService.DB_IsConnect Then

            ' The status set by LoadFromDB, ClearData and ChangeObjStatus decides the statement.
            ' IsNew inserts, IsChanged updates, and IsLoaded writes nothing and succeeds. Any
            ' other status, such as IsDeleted, fails.
            Select Case (lObjStatus)

                Case SysObjStatusConstants.IsNew
                    strSQL = GetInsertSQL()
                    ' The new key comes back from DB_GetInsertID, since GetInsertSQL leaves
                    ' VoucherItemID out; a result of zero or less is treated as a failed insert.
                    lVoucherItemID = G_objService.DB_GetInsertID(strSQL, False)

                    If lVoucherItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.IsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrUpdate
                    End If

                Case SysObjStatusConstants.IsChanged
                    strSQL = GetUpdateSQL()

                    ' After a successful UPDATE the object counts as matching its row again, so
                    ' further edits are needed before the next save writes anything.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.IsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrUpdate
                    End If

                Case SysObjStatusConstants.IsLoaded
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrUpdate

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrUpdate

        End If

        Exit Function

        ErrUpdate:

        ' Failure paths end here with the status unchanged, so a retried SaveToDB repeats the same
        ' INSERT or UPDATE.
        strErrorMsg = strErrorMsg & ErrorToString
        Return False

    End Function

    '----------------------------------------------------------------------------
    ' Function Name   : Delete(Optional lKey as Integer = -1) as Boolean
    ' Function Purpose: Delete the Object
    '----------------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String
        On Error GoTo ErrDelete

        ' An explicit key may name a row other than the current one. This object is cleared
        ' afterwards only when its own row was deleted.
        If lKey < 0 Then lKey = lVoucherItemID
        ' With no explicit key and no current row (key -1), nothing is sent to the database.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' Only the row with this primary key is removed. The object's status is not consulted,
            ' so this works the same on a new, loaded or changed object.
            strSQL = "Delete From FinTsVoucherItem Where VoucherItemID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrDelete
            End If

            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrDelete

        End If

        ' After deleting its own row the object returns to IsNew with cleared fields, not
        ' IsDeleted, so it can be filled and saved as a new row.
        If lKey = lVoucherItemID Then ClearData()
        Exit Function

        ErrDelete:
        strErrorMsg = strErrorMsg & ErrorToString
        Return False

    End Function

    '----------------------------------------------------------------------------
    ' Sub-procedure  : LoadDataFromDB(lKey As Integer) As Boolean
    ' Purpose        : Load Data From Database
    '----------------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rs As ADODB.Recordset

        On Error GoTo ErrLoadData

        ' The key is matched by equality on VoucherItemID, and only the first row of the result is
        ' read below.
        rs = G_objService.DB_ExecSelectSQL("Select * From FinTsVoucherItem Where VoucherItemID = " & lKey, False)

        ' EOF on the fresh recordset means there is no such row. The fields are then left
        ' untouched, and the recordset is closed before returning False.
        If rs.EOF Then
            LoadDataFromDB = False
            CloseRecordset(rs)
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim. With Option
        ' Strict Off, their results are converted implicitly to the Integer, Decimal and String
        ' fields.
        lVoucherItemID = G_objService.SB_MyVal(rs.Fields("VoucherItemID").Value)
        lVoucherMainID = G_objService.SB_MyVal(rs.Fields("VoucherMainID").Value)
        lVoucherItemType = G_objService.SB_MyVal(rs.Fields("VoucherItemType").Value)
        lItemCacuType = G_objService.SB_MyVal(rs.Fields("ItemCacuType").Value)
        lItemTaxRate = G_objService.SB_MyVal(rs.Fields("ItemTaxRate").Value)
        lItemCurrency = G_objService.SB_MyVal(rs.Fields("ItemCurrency").Value)
        lItemPrepayFlag = G_objService.SB_MyVal(rs.Fields("ItemPrepayFlag").Value)
        lItemAccType = G_objService.SB_MyVal(rs.Fields("ItemAccType").Value)
        lItemCdtDbtType = G_objService.SB_MyVal(rs.Fields("ItemCdtDbtType").Value)
        cItemDisRate = G_objService.SB_MyVal(rs.Fields("ItemDisRate").Value)
        lItemOrderIdx = G_objService.SB_MyVal(rs.Fields("ItemOrderIdx").Value)
        strItemFeeTypeScript = G_objService.SB_MyTrim(rs.Fields("ItemFeeTypeScript").Value)
        strItemFeeTypeNo = G_objService.SB_MyTrim(rs.Fields("ItemFeeTypeNo").Value)
        strItemFeeNote = G_objService.SB_MyTrim(rs.Fields("ItemFeeNote").Value)
        CloseRecordset(rs)
        Exit Function

        ErrLoadData:

        strErrorMsg = strErrorMsg & ErrorToString
        ' rs can still be Nothing here if DB_ExecSelectSQL itself failed, which is why
        ' CloseRecordset checks for Nothing first.
        CloseRecordset(rs)
        Return False

    End Function

    ''' <summary>
    ''' Shared by the success and error paths of LoadDataFromDB, so it must tolerate a recordset
    ''' that was never assigned or is already closed.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rs As ADODB.Recordset)
        If Not rs Is Nothing Then
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        End If
    End Sub

    '----------------------------------------------------------------------------
    ' Function Name  : GetUpdateSQL() As String
    ' Function Purpose: Get Update String
    '----------------------------------------------------------------------------
    Private Function GetUpdateSQL() As String

        'Generate Update SQL Script
        GetUpdateSQL = "Update FinTsVoucherItem Set "
        ' Every persisted column except the key is written on each update, whichever property
        ' actually changed, so the row ends up matching all current field values.
        GetUpdateSQL = GetUpdateSQL & "VoucherMainID=" & lVoucherMainID & ","
        GetUpdateSQL = GetUpdateSQL & "VoucherItemType=" & lVoucherItemType & ","
        GetUpdateSQL = GetUpdateSQL & "ItemCacuType=" & lItemCacuType & ","
        GetUpdateSQL = GetUpdateSQL & "ItemTaxRate=" & lItemTaxRate & ","
        GetUpdateSQL = GetUpdateSQL & "ItemCurrency=" & lItemCurrency & ","
        GetUpdateSQL = GetUpdateSQL & "ItemPrepayFlag=" & lItemPrepayFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ItemAccType=" & lItemAccType & ","
        GetUpdateSQL = GetUpdateSQL & "ItemCdtDbtType=" & lItemCdtDbtType & ","
        GetUpdateSQL = GetUpdateSQL & "ItemDisRate=" & cItemDisRate & ","
        GetUpdateSQL = GetUpdateSQL & "ItemOrderIdx=" & lItemOrderIdx & ","
        ' Text values are passed through SB_FormatSQLString and wrapped in single quotes, while
        ' numbers are concatenated bare.
        GetUpdateSQL = GetUpdateSQL & "ItemFeeTypeScript='" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        GetUpdateSQL = GetUpdateSQL & "ItemFeeTypeNo='" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ItemFeeNote='" & G_objService.SB_FormatSQLString(strItemFeeNote) & "'"
        ' The WHERE clause uses the current lVoucherItemID, so the update hits whichever row that
        ' key names at save time.
        GetUpdateSQL = GetUpdateSQL & " Where VoucherItemID=" & lVoucherItemID
    End Function

    '----------------------------------------------------------------------------
    ' Function Name  : GetInsertSQL() As String
    ' Function Purpose: Get Insert String
    '----------------------------------------------------------------------------
    Private Function GetInsertSQL() As String

        'Generate New Data Insert SQL Script
        GetInsertSQL = "Insert Into FinTsVoucherItem ("
        ' VoucherItemID is left out of the column list; SaveToDB obtains it from DB_GetInsertID.
        GetInsertSQL = GetInsertSQL & "VoucherMainID,"
        GetInsertSQL = GetInsertSQL & "VoucherItemType,"
        GetInsertSQL = GetInsertSQL & "ItemCacuType,"
        GetInsertSQL = GetInsertSQL & "ItemTaxRate,"
        GetInsertSQL = GetInsertSQL & "ItemCurrency,"
        GetInsertSQL = GetInsertSQL & "ItemPrepayFlag,"
        GetInsertSQL = GetInsertSQL & "ItemAccType,"
        GetInsertSQL = GetInsertSQL & "ItemCdtDbtType,"
        GetInsertSQL = GetInsertSQL & "ItemDisRate,"
        GetInsertSQL = GetInsertSQL & "ItemOrderIdx,"
        GetInsertSQL = GetInsertSQL & "ItemFeeTypeScript,"
        GetInsertSQL = GetInsertSQL & "ItemFeeTypeNo,"
        GetInsertSQL = GetInsertSQL & "ItemFeeNote"
        GetInsertSQL = GetInsertSQL & ") Values("
        ' Values must follow the same order as the column list above: thirteen columns and
        ' thirteen values, from VoucherMainID to ItemFeeNote. A new column has to be added at the
        ' same position in both lists, and also in GetUpdateSQL and LoadDataFromDB.
        GetInsertSQL = GetInsertSQL & lVoucherMainID & ","
        GetInsertSQL = GetInsertSQL & lVoucherItemType & ","
        GetInsertSQL = GetInsertSQL & lItemCacuType & ","
        GetInsertSQL = GetInsertSQL & lItemTaxRate & ","
        GetInsertSQL = GetInsertSQL & lItemCurrency & ","
        GetInsertSQL = GetInsertSQL & lItemPrepayFlag & ","
        GetInsertSQL = GetInsertSQL & lItemAccType & ","
        GetInsertSQL = GetInsertSQL & lItemCdtDbtType & ","
        GetInsertSQL = GetInsertSQL & cItemDisRate & ","
        GetInsertSQL = GetInsertSQL & lItemOrderIdx & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strItemFeeNote) & "'"
        GetInsertSQL = GetInsertSQL & ")"

    End Function

    '----------------------------------------------------------------------------
    ' Function Name  : ClearData(Optional bCopy As Boolean = False) 
    ' Function Purpose: Clear All Data
    '----------------------------------------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' IsNew together with key -1 is the state that LoadFromDB, CopyFromDB and Delete treat as
        ' having no current row, and that makes SaveToDB insert.
        lObjStatus = SysObjStatusConstants.IsNew
        'Clear Variables
        lVoucherItemID = -1
        ' The parent key is reset to -1 like the item key, while the other numeric columns reset
        ' to 0.
        lVoucherMainID = -1
        lVoucherItemType = 0
        lItemCacuType = 0
        lItemTaxRate = 0
        lItemCurrency = 0
        lItemPrepayFlag = 0
        lItemAccType = 0
        lItemCdtDbtType = 0
        cItemDisRate = 0
        lItemOrderIdx = 0
        strItemFeeTypeScript = ""
        strItemFeeTypeNo = ""
        strItemFeeNote = ""

        ' The in-memory totals and index are cleared too, so an object reused after Delete or a
        ' failed load starts these at zero.
        dTotalFeeAmount = 0
        lTotalCount = 0
        lArrIdx = 0

    End Sub

    '----------------------------------------------------------------------------
    ' Sub-procedure  : SetDefaultNew() 
    ' Purpose        : Set Default Value to New Data
    '----------------------------------------------------------------------------
    Private Sub SetDefaultNew()
        ' Called from the constructor, so every new instance starts IsNew with key -1 and empty
        ' strings.
        ClearData()
    End Sub

    '----------------------------------------------------------------------------
    ' Sub-procedure  : ChangeObjStatus()
    ' Purpose        : Process the Obj Status when the property is changed
    '----------------------------------------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only IsLoaded moves to IsChanged. A new object stays IsNew when edited, so SaveToDB
        ' still inserts it, and an already changed one stays IsChanged. IsDeleted is left alone,
        ' so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.IsNew        'New Data
                'DO Nothing
            Case SysObjStatusConstants.IsChanged    'Changed from Load or ...
                'DO Nothing
            Case SysObjStatusConstants.IsLoaded     'Loaded from DB or ...
                lObjStatus = SysObjStatusConstants.IsChanged
            Case SysObjStatusConstants.IsDeleted    'Deleted from DB or ...
                'DO Nothing
        End Select

    End Sub
End Class
