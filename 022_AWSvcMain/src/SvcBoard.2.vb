' Keeps one row of the SvcBoard table in memory as an editable object and moves it to and from the
' database through G_objService, which SetService assigns. Property setters mark a loaded object
' as edited, and SaveToDB uses that status to choose an INSERT, an UPDATE or no write at all.
' LoadFromDB, CopyFromDB, Delete and ClearData each set or reset the status as they go. MakeBoard
' builds a new board from a comma-separated list of order bill IDs. It saves the header first,
' then one SvcBoardDetail row per bill, then saves the header again with values copied from the
' bills.
Imports CalvoBex
Imports ADODB
Public Class SvcBoard
    Inherits SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: Clear means insert, Editing means update, Existing means nothing to write,
    ''' and any other value is refused.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Failure text that the load, save and delete paths append to; nothing in this class empties
    ''' it, so messages from earlier calls stay in front of new ones.
    ''' </summary>
    Private strErrorMsg As String

#Region "Define Col"

    '舱单号,
    Private lBoardID As Integer
    '舱单号码,
    Private strBoardCode As String
    '舱单类型,
    Private lBoardType As Integer
    '制单日期,
    Private dtMakingDate As Date
    '制单人工号,
    Private strMakingPersonNo As String
    '最后修改日期,
    Private dtLatestDate As Date
    '最后修改人工号,
    Private strLatestPersonNo As String
    '船名,
    Private strStockNo As String
    '航次,
    Private strVoyage As String
    '开航日期,
    Private dtShippingDate As Date
    '船代,
    Private strCarrierNo As String
    '件数统计,
    Private lBDQtyCount As Integer
    '毛重统计,
    Private cBDWTCount As Decimal
    '体积统计,
    Private cBDVolCount As Decimal
    '计费重量统计,
    Private cBDFeeWTCount As Decimal
    '是否已出结,
    Private lOverFlag As Integer
    '出结日期,
    Private dtOverDate As Date
    '出结操作人,
    Private strOverPersonNo As String
    '制单备注,
    Private strBoardNote As String
    '关联主单号
    Private lOrderBillID As Integer
#End Region

    Public Sub New()
        MyBase.New()
        ' Every new object starts in the Clear state with BoardID -1, so its first SaveToDB
        ' inserts.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise the previously assigned
    ''' service is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "Define Property"

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus, so a caller can force Clear to
            ' make SaveToDB insert, or Existing to suppress a write.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property BoardID() As Integer
        Get
            Return lBoardID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this one leaves the status alone, so changing the key of an
            ' Existing object writes nothing on SaveToDB, while on an Editing object the UPDATE
            ' targets the new key.
            lBoardID = Value
        End Set
    End Property

    Public Property BoardCode() As String
        Get
            Return strBoardCode
        End Get
        Set(ByVal Value As String)
            ' The equality check keeps an unchanged assignment from turning an Existing object
            ' into Editing; every setter below follows the same pattern.
            If strBoardCode = Value Then Exit Property
            strBoardCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BoardType() As Integer
        Get
            Return lBoardType
        End Get
        Set(ByVal Value As Integer)
            If lBoardType = Value Then Exit Property
            lBoardType = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate = Value Then Exit Property
            dtLatestDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo = Value Then Exit Property
            strLatestPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property StockNo() As String
        Get
            Return strStockNo
        End Get
        Set(ByVal Value As String)
            If strStockNo = Value Then Exit Property
            strStockNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage = Value Then Exit Property
            strVoyage = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate = Value Then Exit Property
            dtShippingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo = Value Then Exit Property
            strCarrierNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BDQtyCount() As Integer
        Get
            Return lBDQtyCount
        End Get
        Set(ByVal Value As Integer)
            If lBDQtyCount = Value Then Exit Property
            lBDQtyCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BDWTCount() As Decimal
        Get
            Return cBDWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cBDWTCount = Value Then Exit Property
            cBDWTCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BDVolCount() As Decimal
        Get
            Return cBDVolCount
        End Get
        Set(ByVal Value As Decimal)
            If cBDVolCount = Value Then Exit Property
            cBDVolCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BDFeeWTCount() As Decimal
        Get
            Return cBDFeeWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cBDFeeWTCount = Value Then Exit Property
            cBDFeeWTCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag = Value Then Exit Property
            lOverFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate = Value Then Exit Property
            dtOverDate = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo = Value Then Exit Property
            strOverPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BoardNote() As String
        Get
            Return strBoardNote
        End Get
        Set(ByVal Value As String)
            If strBoardNote = Value Then Exit Property
            strBoardNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            ChangeObjStatus()
        End Set
    End Property

#End Region

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' A negative argument falls back to the current BoardID; when both are negative, as after
        ' ClearData, nothing is read and the error text is left unchanged.
        If lKey < 0 Then lKey = lBoardID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' LoadDataFromDB never fills the key, so it is set here, and only after a row was
                ' found.
                lBoardID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The fields were assigned directly, bypassing the setters, so the status is set by hand
        ' to mark the object as matching its stored row.
        lObjStatus = SysConst.SysObjStatusConstants.SysStatusExisting
        Exit Function
L1:
        ' Any failure, including a missing row, wipes every field back to defaults, so a failed
        ' load never leaves a mix of old and new values.
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a stored board as a template for a new one. After a successful read the key drops to
    ''' -1 and the status becomes Clear, so the next SaveToDB inserts a fresh row with the same
    ''' values. For example, CopyFromDB(7) followed by SaveToDB leaves BoardID holding the newly
    ''' inserted key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lBoardID
        If lKey < 0 Then Return False
        ' Same key already loaded and unchanged: a second read is skipped, and as on the reload
        ' path BoardID drops to -1 and the status flips. An Editing object with the same key is
        ' reloaded, discarding unsaved edits.
        If lKey = lBoardID And lObjStatus = SysConst.SysObjStatusConstants.SysStatusExisting Then
            lBoardID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysStatusClear
            Return True
        End If
        If LoadFromDB(lKey) = True Then
            lBoardID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysStatusClear
            Return True
        Else
            ' A failed load has already run ClearData inside LoadFromDB.
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysStatusClear
                    '一个尚未保存的全新对象，需进行Insert操作
                    strSQL = GetInsertSQL()
                    ' The INSERT never names BoardID; the key comes back from DB_GetInsertID, and
                    ' only a positive value counts as success.
                    lBoardID = G_objService.DB_GetInsertID(strSQL, False)
                    If lBoardID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysStatusExisting
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysStatusEditing
                    '已经修改过的对象，需要进行Update操作
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysStatusExisting
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysStatusExisting
                    '已从数据库加载没有修改过的对象，保存成功
                    SaveToDB = True
                ' Reached by SysStatusDeleted or by any other value set through ObjStatus.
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
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lBoardID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' Header and detail deletes go out as one batch separated by a newline, so the board
            ' and all its SvcBoardDetail lines are removed in the same call.
            strSQL = "Delete From SvcBoard Where BoardID= " & lKey & vbNewLine
            strSQL &= "Delete From SvcBoardDetail Where BoardID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' Together with ClearData below, this resets the object, so a later SaveToDB
                ' inserts a new row rather than updating the deleted one.
                lObjStatus = SysConst.SysObjStatusConstants.SysStatusClear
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
        ' The fields are cleared even when an explicit key named a different board from the one
        ' held here.
        ClearData()
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one SvcBoard row by key into the fields, passing each value through the service's
    ''' conversion helpers. It returns False with the fields untouched when no row matches, and it
    ''' does not read the key from the row.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim myRs As Recordset = G_objService.DB_ExecSelectSQL("Select * From SvcBoard Where BoardID = " & lKey, False)
        If myRs.EOF Then
            LoadDataFromDB = False
            myRs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strBoardCode = G_objService.SB_MyTrim(myRs.Fields("BoardCode").Value)
        lBoardType = G_objService.SB_MyVal(myRs.Fields("BoardType").Value)
        dtMakingDate = G_objService.DB_MyDate(myRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(myRs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(myRs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(myRs.Fields("LatestPersonNo").Value)
        strStockNo = G_objService.SB_MyTrim(myRs.Fields("StockNo").Value)
        strVoyage = G_objService.SB_MyTrim(myRs.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(myRs.Fields("ShippingDate").Value)
        strCarrierNo = G_objService.SB_MyTrim(myRs.Fields("CarrierNo").Value)
        lBDQtyCount = G_objService.SB_MyVal(myRs.Fields("BDQtyCount").Value)
        cBDWTCount = G_objService.SB_MyVal(myRs.Fields("BDWTCount").Value)
        cBDVolCount = G_objService.SB_MyVal(myRs.Fields("BDVolCount").Value)
        cBDFeeWTCount = G_objService.SB_MyVal(myRs.Fields("BDFeeWTCount").Value)
        lOverFlag = G_objService.SB_MyVal(myRs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(myRs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(myRs.Fields("OverPersonNo").Value)
        strBoardNote = G_objService.SB_MyTrim(myRs.Fields("BoardNote").Value)
        lOrderBillID = G_objService.SB_MyVal(myRs.Fields("OrderBillID").Value)
        myRs.Close()
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' The recordset is closed only if it exists and is still open, because the error may come
        ' before it was opened or after it was closed.
        If Not myRs Is Nothing AndAlso myRs.State <> ObjectStateEnum.adStateClosed Then myRs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes all nineteen non-key columns from the current fields. Strings go through
    ''' SB_FormatSQLString inside quotes, dates are quoted as yyyy-MM-dd HH:mm:ss and numbers are
    ''' concatenated bare. For example, a cleared MakingDate becomes MakingDate='1900-01-01
    ''' 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcBoard Set "
        strSQL &= "BoardCode='" & G_objService.SB_FormatSQLString(strBoardCode) & "',"
        strSQL &= "BoardType=" & lBoardType & ","
        strSQL &= "MakingDate='" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "LatestDate='" & Format$(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "StockNo='" & G_objService.SB_FormatSQLString(strStockNo) & "',"
        strSQL &= "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL &= "ShippingDate='" & Format$(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL &= "BDQtyCount=" & lBDQtyCount & ","
        strSQL &= "BDWTCount=" & cBDWTCount & ","
        strSQL &= "BDVolCount=" & cBDVolCount & ","
        strSQL &= "BDFeeWTCount=" & cBDFeeWTCount & ","
        strSQL &= "OverFlag=" & lOverFlag & ","
        strSQL &= "OverDate='" & Format$(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL &= "BoardNote='" & G_objService.SB_FormatSQLString(strBoardNote) & "',"
        strSQL &= "OrderBillID=" & lOrderBillID & ""
        ' The WHERE clause uses the in-memory key, which SaveToDB relies on being the loaded row's
        ' key.
        strSQL &= " Where BoardID=" & lBoardID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the VALUES list are built in the same order and must stay aligned one
    ''' for one. Adding a column means adding it at the same position in both lists, and also in
    ''' GetUpdateSQL and LoadDataFromDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcBoard ("
        strSQL &= "BoardCode,"
        strSQL &= "BoardType,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "LatestDate,"
        strSQL &= "LatestPersonNo,"
        strSQL &= "StockNo,"
        strSQL &= "Voyage,"
        strSQL &= "ShippingDate,"
        strSQL &= "CarrierNo,"
        strSQL &= "BDQtyCount,"
        strSQL &= "BDWTCount,"
        strSQL &= "BDVolCount,"
        strSQL &= "BDFeeWTCount,"
        strSQL &= "OverFlag,"
        strSQL &= "OverDate,"
        strSQL &= "OverPersonNo,"
        strSQL &= "BoardNote,"
        strSQL &= "OrderBillID"
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strBoardCode) & "',"
        strSQL &= lBoardType & ","
        strSQL &= "'" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format$(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strStockNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL &= "'" & Format$(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL &= lBDQtyCount & ","
        strSQL &= cBDWTCount & ","
        strSQL &= cBDVolCount & ","
        strSQL &= cBDFeeWTCount & ","
        strSQL &= lOverFlag & ","
        strSQL &= "'" & Format$(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strBoardNote) & "',"
        strSQL &= lOrderBillID & ""
        strSQL &= ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the status to Clear. BoardID and OrderBillID use
    ''' -1 as no value, and the negative-key checks in LoadFromDB, CopyFromDB and Delete treat the
    ''' -1 BoardID as missing. Dates are set to 1900-01-01 through string conversion, and the error
    ''' message is left as it was.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysStatusClear

        lBoardID = -1
        strBoardCode = ""
        lBoardType = 0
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
    ''' Only Existing moves, to Editing. A Clear object stays Clear so that it is still inserted,
    ''' and Editing and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysStatusClear
                '一个尚未保存的全新对象
            Case SysConst.SysObjStatusConstants.SysStatusEditing
                '已经修改过的对象
            Case SysConst.SysObjStatusConstants.SysStatusExisting
                '已从数据库加载过的对象
                lObjStatus = SysConst.SysObjStatusConstants.SysStatusEditing
            Case SysConst.SysObjStatusConstants.SysStatusDeleted
                '已从数据库加载后又删除的对象
        End Select
    End Sub

    ''' <summary>
    ''' Returns the new BoardID, the ID of a board that already holds one of the bills, or a value
    ''' of zero or below on failure. For "12,15" where neither bill has a detail row, the header is
    ''' inserted (say as BoardID 40) and rows (40,12) and (40,15) are added. The header then takes
    ''' bill 15's voyage, shipping date and carrier, and 40 is returned.
    ''' </summary>
    Public Function MakeBoard(ByVal strOBLIDs As String) As Integer
        Dim IRet As Integer, ILoop As Integer, lTmp As Integer
        Dim ObjBoardDet As SvcBoardDetail, objOBL As SvcOrderBill
        ' An empty list returns -1 before anything is cleared or written.
        If G_objService.SB_SeperateGetCount(strOBLIDs, ",") = 0 Then
            MakeBoard = -1
            strErrorMsg = "必须选择主单!"
            Exit Function
        End If
        ' A loaded or edited board is wiped first, so the new board never reuses an existing key
        ' and SaveToDB inserts.
        If lObjStatus <> SysConst.SysObjStatusConstants.SysStatusClear Then ClearData()
        IRet = -1
        ' This first pass only checks. If any listed bill already has a detail row with a positive
        ' BoardID, that board's ID is returned and nothing is written, though the object has
        ' already been cleared. CInt on an item that is not a number raises an exception out of
        ' this function, which has no error handler.
        For ILoop = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
            lTmp = CInt(G_objService.SB_SeperateGetItem(strOBLIDs, ILoop, ","))
            IRet = IsOBLMakeBoard(lTmp)
            If IRet > 0 Then
                MakeBoard = IRet
                GoTo L1
            End If
        Next ILoop

        objOBL = New SvcOrderBill
        ObjBoardDet = New SvcBoardDetail
        objOBL.SetService(G_objService)
        ObjBoardDet.SetService(G_objService)

        dtMakingDate = Today
        strMakingPersonNo = G_objService.LG_GetParaStr(101)
        ' The header is inserted before any detail so that lBoardID holds the new key the detail
        ' rows point to.
        If SaveToDB() = True Then
            For ILoop = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
                lTmp = G_objService.SB_SeperateGetItem(strOBLIDs, ILoop, ",")
                ' A bill that fails to load is skipped without error and gets no detail row.
                If objOBL.LoadFromDB(lTmp) = True Then
                    ' Each loaded bill overwrites these three values, so the last loaded bill in
                    ' the list decides them. Because the header is now Existing, the first real
                    ' change flips it to Editing for the second save.
                    Voyage = objOBL.Voyage
                    ShippingDate = objOBL.ShippingDate
                    CarrierNo = objOBL.CarrierNo
                    ObjBoardDet.ClearData()
                    ObjBoardDet.BoardID = lBoardID
                    ObjBoardDet.OrderBillID = lTmp
                    ' If any detail fails, the header and every detail saved so far are deleted
                    ' together and -1 is returned.
                    If ObjBoardDet.SaveToDB() = False Then
                        Delete(lBoardID)
                        strErrorMsg &= "新增数据错误!"
                        MakeBoard = -1
                        Exit Function
                    End If
                End If
            Next ILoop
            ' The second save writes the copied bill values into the header. If it fails, the
            ' whole board is deleted and IRet keeps the last result of the first pass, which is
            ' not positive.
            If SaveToDB() = True Then
                IRet = lBoardID
            Else
                Delete(lBoardID)
            End If
        End If
        MakeBoard = IRet
L1:
    End Function

    ''' <summary>
    ''' Returns the BoardID of the first SvcBoardDetail row that references the bill, or -1 when
    ''' none does; MakeBoard treats only a positive result as meaning the bill is already on a
    ''' board.
    ''' </summary>
    Private Function IsOBLMakeBoard(ByVal lOBLID As Integer) As Integer
        Dim myRs As ADODB.Recordset
        myRs = G_objService.DB_ExecSelectSQL("Select * from SvcBoardDetail Where OrderBillID=" & lOBLID, False)
        If myRs.EOF = False Then
            IsOBLMakeBoard = G_objService.SB_MyVal(myRs.Fields("BoardID").Value)
        Else
            IsOBLMakeBoard = -1
        End If
    End Function

End Class
