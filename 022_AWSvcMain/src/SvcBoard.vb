' Keeps one SvcBoard header row in memory as a change-tracked record and moves it to and from the
' database through the service object stored by SetService. Property setters mark a loaded record
' as changed, and SaveToDB reads the status to choose between an INSERT, an UPDATE or no write at
' all. That status is the state all the public methods read or reset. Callers must call SetService
' before any database method, because LoadFromDB, SaveToDB, Delete and MakeBoard all go through
' the inherited G_objService. MakeBoard builds a board from a comma-separated list of order bill
' IDs and writes one SvcBoardDetail row for each bill that loads. Delete removes a board together
' with its detail rows.
Imports CalvoBex
Imports ADODB

Public Class SvcBoard
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW means insert, CHANGED means update and LOADED means there is nothing to
    ''' write. In the shown code it is moved by ChangeObjStatus, LoadFromDB, CopyFromDB, SaveToDB,
    ''' Delete, ClearData and the public ObjStatus setter.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text is only ever appended to and is not reset by ClearData or any other shown method,
    ''' so ErrorMessage may still hold text from earlier failed calls on the same object.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Database key of the header row. The value -1 means the record is not yet stored, and
    ''' LoadFromDB, CopyFromDB and Delete fall back to this field when their own key argument is
    ''' omitted.
    ''' </summary>
    Private lBoardID As Integer
    Private strBoardCode As String
    Private lBoardType As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strStockNo As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private strCarrierNo As String
    Private lBDQtyCount As Integer
    Private cBDWTCount As Decimal
    Private cBDVolCount As Decimal
    Private cBDFeeWTCount As Decimal
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strBoardNote As String
    ''' <summary>
    ''' ClearData resets this field to -1, while the other integer fields reset to 0.
    ''' </summary>
    Private lOrderBillID As Integer


    ''' <summary>
    ''' Every instance starts as a NEW record with BoardID -1 and placeholder values. No service is
    ''' attached yet, so SetService must follow before any database call.
    ''' </summary>
    Sub New()
        'Set Default Value
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports an open connection. On False, any service stored
    ''' earlier is kept as it was.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If (objSvc.DB_IsConnect()) Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can, for
            ' example, set LOADED back to NEW and make the next SaveToDB insert a copy.
            If (lObjStatus <> Value) Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property BoardID() As Integer
        Get
            BoardID = lBoardID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, changing the key does not mark the record as changed. A
            ' LOADED object given a new BoardID is not written by SaveToDB until another field
            ' changes, and that UPDATE then targets the new key.
            lBoardID = Value
        End Set
    End Property

    Public Property BoardCode() As String
        Get
            BoardCode = strBoardCode
        End Get
        Set(ByVal Value As String)
            ' Every data setter below follows this pattern: an equal value is ignored, and a
            ' different value goes through ChangeObjStatus, which only turns LOADED into CHANGED.
            If (strBoardCode <> Value) Then
                strBoardCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BoardType() As Integer
        Get
            BoardType = lBoardType
        End Get
        Set(ByVal Value As Integer)
            If (lBoardType <> Value) Then
                lBoardType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If (dtMakingDate <> Value) Then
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
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If (dtLatestDate <> Value) Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If (strLatestPersonNo <> Value) Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockNo() As String
        Get
            StockNo = strStockNo
        End Get
        Set(ByVal Value As String)
            If (strStockNo <> Value) Then
                strStockNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If (strVoyage <> Value) Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If (dtShippingDate <> Value) Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            If (strCarrierNo <> Value) Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BDQtyCount() As Integer
        Get
            BDQtyCount = lBDQtyCount
        End Get
        Set(ByVal Value As Integer)
            If (lBDQtyCount <> Value) Then
                lBDQtyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BDWTCount() As Decimal
        Get
            BDWTCount = cBDWTCount
        End Get
        Set(ByVal Value As Decimal)
            If (cBDWTCount <> Value) Then
                cBDWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BDVolCount() As Decimal
        Get
            BDVolCount = cBDVolCount
        End Get
        Set(ByVal Value As Decimal)
            If (cBDVolCount <> Value) Then
                cBDVolCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BDFeeWTCount() As Decimal
        Get
            BDFeeWTCount = cBDFeeWTCount
        End Get
        Set(ByVal Value As Decimal)
            If (cBDFeeWTCount <> Value) Then
                cBDFeeWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If (lOverFlag <> Value) Then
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
            If (dtOverDate <> Value) Then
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
            If (strOverPersonNo <> Value) Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BoardNote() As String
        Get
            BoardNote = strBoardNote
        End Get
        Set(ByVal Value As String)
            If (strBoardNote <> Value) Then
                strBoardNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If (lOrderBillID <> Value) Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---------------------------------------------------------------------------------------
    ' Procedure : LoadFromDB
    ' Purpose   : 从数据表中初始化对象
    ' Input     : Key = 关键字，对索引表为索引值，其他表为 -1
    '             默认是使用初始化时提供的 Key 值
    '---------------------------------------------------------------------------------------
    '
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHand

        ' An omitted key (-1) falls back to the object's own BoardID. For a fresh object that is
        ' also -1, so the next check fails.
        If (lKey < 0) Then
            lKey = lBoardID
        End If

        ' With no usable key the method leaves through EndProc and skips ErrorHand, so the current
        ' data and status are left untouched and no message is added.
        If (lKey < 0) Then
            LoadFromDB = False
            GoTo EndProc
        End If

        LoadFromDB = False
        If (G_objService.DB_IsConnect()) Then
            ' The key is stored only after a row is found, so on success BoardID and the loaded
            ' fields describe the same row.
            If (LoadDataFromDB(lKey)) Then
                lBoardID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        'Change Status
        lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED
EndProc:

        Exit Function
ErrorHand:
        ' Any failure, including a key with no matching row, wipes the object to an empty NEW
        ' record, so the previous data is not kept after a failed load.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CopyFromDB
    ' Purpose   : 复制数据从数据表中，作为新记录，不删掉旧记录
    ' Input     : Key = 关键字，对索引表为索引值，其他表为 -1
    '             默认是使用初始化时提供的 Key 值
    '---------------------------------------------------------------------------------------
    '
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If (lKey < 0) Then
            lKey = lBoardID
        End If

        If (lKey < 0) Then
            CopyFromDB = False
        ElseIf ((lKey = lBoardID) And (lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED)) Then
            lBoardID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW
            CopyFromDB = True
        Else
            ' Otherwise the row is read again. This also discards unsaved edits when the status
            ' was CHANGED. If the load fails, LoadFromDB has already cleared the object.
            If (LoadFromDB(lKey)) Then
                'Clear Keyword
                lBoardID = -1
                'Change Object Status
                lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the record according to its status and leaves it LOADED on success. Calling it twice
    ''' in a row writes only once, because the second call finds LOADED.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrorHand
        If (G_objService.DB_IsConnect()) Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The value returned for the INSERT becomes the new key. A value of 0 or less
                    ' counts as a failed insert; BoardID keeps that value and the status stays
                    ' NEW.
                    lBoardID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lBoardID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHand
                    End If
                Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_CHANGED
                    strSQL = GetUpdateSQL()
                    ' The UPDATE is keyed by the current BoardID, so the key must still match the
                    ' row that was loaded or inserted.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHand
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent and success
                ' is reported.
                Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED
                    SaveToDB = True
                ' DEL and any other status are refused, so such a record must be reset with
                ' ClearData or reloaded before it can be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If
        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Removes a board header and its detail rows by key, defaulting to this object's BoardID. On
    ''' success it also clears this object, even when a different key was passed in.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHand

        If (lKey < 0) Then
            lKey = lBoardID
        End If

        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If (G_objService.DB_IsConnect()) Then
                ' The header delete and the detail delete are joined by a line break and sent as
                ' one batch in a single DB_ExecUpdateSQL call.
                Dim strSQL As String = "Delete From " & "SvcBoard" & " Where BoardID= " & lKey & vbNewLine
                strSQL = strSQL & "Delete From SvcBoardDetail Where BoardID= " & lKey
                If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                    ' DEL is set here, but the ClearData call below resets the status to NEW and
                    ' BoardID to -1, so after a successful Delete the object reads as a fresh
                    ' unsaved record.
                    lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_DEL
                    Delete = 0
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHand
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHand
            End If
        End If

        ClearData()

        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one SvcBoard row by key into the data fields without touching BoardID or the status,
    ''' which the callers set. Returns False when no row matches or any error occurs.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHand

        Dim rs As ADODB.Recordset
        ' The integer key is concatenated straight into the WHERE clause, so only the matching
        ' row, or none, comes back.
        rs = G_objService.DB_ExecSelectSQL("Select * From SvcBoard" & " Where " & "BoardID" & " = " & lKey, False)

        ' With no row, the recordset is closed and False is returned. LoadFromDB then treats that
        ' as an error and clears the object.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Each column goes through the service helper for its type: text through SB_MyTrim,
        ' numbers through SB_MyVal and dates through DB_MyDate. A column name missing from the
        ' table raises an error here and sends control to ErrorHand.
        strBoardCode = G_objService.SB_MyTrim(rs.Fields("BoardCode").Value)
        lBoardType = G_objService.SB_MyVal(rs.Fields("BoardType").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rs.Fields("LatestPersonNo").Value)
        strStockNo = G_objService.SB_MyTrim(rs.Fields("StockNo").Value)
        strVoyage = G_objService.SB_MyTrim(rs.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rs.Fields("ShippingDate").Value)
        strCarrierNo = G_objService.SB_MyTrim(rs.Fields("CarrierNo").Value)
        lBDQtyCount = G_objService.SB_MyVal(rs.Fields("BDQtyCount").Value)
        cBDWTCount = G_objService.SB_MyVal(rs.Fields("BDWTCount").Value)
        cBDVolCount = G_objService.SB_MyVal(rs.Fields("BDVolCount").Value)
        cBDFeeWTCount = G_objService.SB_MyVal(rs.Fields("BDFeeWTCount").Value)
        lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
        strBoardNote = G_objService.SB_MyTrim(rs.Fields("BoardNote").Value)
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        rs.Close()

        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only when it exists and is open, so an error raised inside
        ' DB_ExecSelectSQL does not cause a second failure here.
        If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every column except BoardID, keyed by the current BoardID.
    ''' Strings go through SB_FormatSQLString inside quotes, dates are written as quoted yyyy-MM-dd
    ''' HH:mm:ss text, and numbers are left unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update " & "SvcBoard" & " Set "

        strSQL = strSQL & "BoardCode='" & G_objService.SB_FormatSQLString(strBoardCode) & "',"
        strSQL = strSQL & "BoardType=" & lBoardType & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "StockNo='" & G_objService.SB_FormatSQLString(strStockNo) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "BDQtyCount=" & lBDQtyCount & ","
        strSQL = strSQL & "BDWTCount=" & cBDWTCount & ","
        strSQL = strSQL & "BDVolCount=" & cBDVolCount & ","
        strSQL = strSQL & "BDFeeWTCount=" & cBDFeeWTCount & ","
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "BoardNote='" & G_objService.SB_FormatSQLString(strBoardNote) & "',"
        ' The last column has no trailing comma, so a new column added after it needs a comma on
        ' the line before.
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ""

        strSQL = strSQL & " Where " & "BoardID" & "=" & lBoardID

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT for the same columns as GetUpdateSQL and leaves BoardID out. SaveToDB takes
    ''' the new key from DB_GetInsertID instead.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into " & "SvcBoard" & " ("
        strSQL = strSQL & "BoardCode,"
        strSQL = strSQL & "BoardType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "StockNo,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "BDQtyCount,"
        strSQL = strSQL & "BDWTCount,"
        strSQL = strSQL & "BDVolCount,"
        strSQL = strSQL & "BDFeeWTCount,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "BoardNote,"
        strSQL = strSQL & "OrderBillID"
        ' The values must follow the column list above one for one and in the same order, because
        ' nothing pairs them by name.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBoardCode) & "',"
        strSQL = strSQL & lBoardType & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & lBDQtyCount & ","
        strSQL = strSQL & cBDWTCount & ","
        strSQL = strSQL & cBDVolCount & ","
        strSQL = strSQL & cBDFeeWTCount & ","
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBoardNote) & "',"
        strSQL = strSQL & lOrderBillID & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an unsaved empty record: status NEW, BoardID -1, empty text, zero
    ''' numbers, a 1900-01-01 placeholder for every date, and OrderBillID -1.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW
        'Clear Keyword
        lBoardID = -1
        'Clear other data
        strBoardCode = ""
        lBoardType = 0
        ' The string literal becomes a Date through implicit conversion. SaveToDB writes this
        ' placeholder to the database unless a real date has been set.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        strStockNo = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        strCarrierNo = ""
        lBDQtyCount = 0
        cBDWTCount = 0
        cBDVolCount = 0
        cBDFeeWTCount = 0
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strBoardNote = ""
        lOrderBillID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only a LOADED record becomes CHANGED. NEW stays NEW so it is still inserted, CHANGED stays
    ''' CHANGED, and DEL is left as it is, so later edits do not make that record saveable.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW
            Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_CHANGED
            Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_LOADED
                lObjStatus = SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_CHANGED
            Case SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_DEL
        End Select
    End Sub
    '根据所选主单组成货仓
    Public Function MakeBoard(strOBLIDs As String) As Integer
        ' Returns a board ID for the given bills: an existing board if any listed bill already has
        ' a detail row, otherwise a newly created board, or -1 for an empty list or a failed save.
        ' Example: for "5,7,9", where bill 7 already belongs to board 12, the first loop returns
        ' 12 and nothing is written.
        Dim lIndex As Integer
        ' This local shadows the BoardID field. Inside this method, lBoardID is the return value,
        ' and the record's key is reached only as Me.lBoardID.
        Dim lBoardID As Integer
        Dim lOBLID As Integer
        Dim objOBL As SvcOrderBill
        Dim objBD As SvcBoardDetail
        ' The count of comma-separated items decides emptiness, so an empty list returns -1 before
        ' the object or the database is touched.
        If G_objService.SB_SeperateGetCount(strOBLIDs, ",") = 0 Then
            MakeBoard = -1
            strErrorMsg = "必须选择主单!"
            Exit Function
        End If

        ' A NEW object keeps whatever the caller set beforehand, such as BoardCode or BoardType,
        ' and those values go into the insert. Any other status is wiped first.
        If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SYS_CONST_OBJ_STATUS_NEW Then
            ClearData()
        End If
        lBoardID = -1
        For lIndex = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
            lOBLID = G_objService.SB_SeperateGetItem(strOBLIDs, lIndex, ",")
            ' Stops at the first listed bill that already belongs to a board and returns that
            ' board. The remaining listed bills are not added to it.
            lBoardID = IsOBLMakeBoard(lOBLID)
            If lBoardID > 0 Then
                MakeBoard = lBoardID
                Exit Function
            End If
        Next
        ' The helper objects share this object's service, so all their reads and writes use the
        ' same connection.
        objOBL = New SvcOrderBill()
        objBD = New SvcBoardDetail()
        objOBL.SetService(G_objService)
        objBD.SetService(G_objService)
        ' These are set on the fields directly. The status is NEW at this point, so going through
        ' ChangeObjStatus would change nothing anyway.
        dtMakingDate = Today
        strMakingPersonNo = G_objService.LG_GetParaStr(101)
        ' The header is inserted first because each detail row needs its BoardID. After a
        ' successful insert the status is LOADED.
        If SaveToDB() Then
            For lIndex = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                lOBLID = G_objService.SB_SeperateGetItem(strOBLIDs, lIndex, ",")
                ' A bill that fails to load gets no detail row and leaves the header fields as
                ' they were. A failed detail save removes the new board and -1 is returned.
                If objOBL.LoadFromDB(lOBLID) Then
                    ' These go through the setters, so a changed value turns the LOADED header
                    ' into CHANGED. With several bills, the last bill that loads supplies these
                    ' three fields.
                    Me.Voyage = objOBL.Voyage
                    Me.ShippingDate = objOBL.ShippingDate
                    Me.CarrierNo = objOBL.CarrierNo
                    objBD.ClearData()
                    objBD.BoardID = Me.lBoardID
                    objBD.OrderBillID = lOBLID
                    If Not objBD.SaveToDB() Then
                        ' Delete removes the header and any detail rows already written for this
                        ' board, and it also clears this object.
                        Delete(Me.lBoardID)
                        strErrorMsg = strErrorMsg & "新增数据错误!"
                        MakeBoard = -1
                        Exit Function
                    End If
                End If
            Next
            ' Writes the copied voyage, shipping date and carrier with an UPDATE when any of them
            ' changed. If none changed or no bill loaded, the status is still LOADED and this
            ' returns True without a query.
            If Me.SaveToDB() Then
                lBoardID = Me.lBoardID
            Else
                ' A failed update also removes the board and its detail rows, so no partly filled
                ' board is left behind.
                Delete(Me.lBoardID)
                lBoardID = -1
            End If
        End If
        ' This is -1 when a save fails, otherwise the new board's ID.
        MakeBoard = lBoardID
    End Function

    ''' <summary>
    ''' Returns the BoardID of a detail row for the bill, or -1 when the bill belongs to no board.
    ''' When several rows match, the first row the query returns is used.
    ''' </summary>
    Private Function IsOBLMakeBoard(lOBLID As Integer) As Integer
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * from SvcBoardDetail Where OrderBillID=" & lOBLID, False)
        If Not rs.EOF Then
            IsOBLMakeBoard = G_objService.SB_MyVal(rs.Fields("BoardID").Value)
        Else
            IsOBLMakeBoard = -1
        End If
    End Function
End Class
