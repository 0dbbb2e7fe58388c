' Holds one row of the StkCargoDetail table in private fields and keeps an object status that
' decides what SaveToDB writes: a new object is inserted, a loaded object that has been edited is
' updated, and an unedited loaded object is left alone. SetService must store a connected service
' before any database method runs, because LoadFromDB, SaveToDB, Delete and the helpers all go
' through that service. Property setters move a loaded object to Modified through ChangeObjStatus.
' After a successful insert or update, SaveToDB refreshes the linked bill's sub-quantity and calls
' ExecProcedure with the row key. Failures are reported by a False return plus text in
' ErrorMessage rather than by raised errors.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class StkCargoDetail
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modified updates, Load writes nothing, and any other value
    ''' (such as Delete, which only the ObjStatus setter can assign) is rejected as an error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set to a fixed message on known failures; the error handlers then append ErrorToString to
    ''' whatever text is already here, and ClearData does not reset it, so text from an earlier
    ''' failure can remain in front.
    ''' </summary>
    Dim strErrorMsg As String

    ' ///表中数据
    Dim lCargoDetailID As Integer
    ''' <summary>
    ''' The three link IDs are -1 after ClearData; on insert CheckData may fill OrderBillID and
    ''' HBillID from the OrderStockID row, and a positive HBillID triggers the bill quantity refresh
    ''' after each save.
    ''' </summary>
    Dim lOrderStockID As Integer
    Dim lOrderBillID As Integer
    Dim lHBillID As Integer
    Dim strStkCustomerNo As String   '收货单位(no)
    Dim strStockCode As String    '标记号码
    Dim strStkDetailCode As String   '分货单号
    Dim strCargoDetaiNote As String  '货物说明
    ''' <summary>
    ''' All three Date fields default to 1900-01-01 and are always written to SQL as "yyyy-MM-dd
    ''' HH:mm:ss", so a never-set date is stored as '1900-01-01 00:00:00'.
    ''' </summary>
    Dim dtStkDetailDate As Date   ' 入库日期
    Dim strStkPersonNo As String   ' 入库人员
    ''' <summary>
    ''' On insert CheckData copies this quantity into lStkRestQty, so the rest quantity starts equal
    ''' to the original quantity.
    ''' </summary>
    Dim lStkSubQuantity As Integer   '件数
    Dim cStkSubWeight As Decimal    '重量
    Dim cStkSubVolumn As Decimal    '体积
    Dim strStkSubPackage As String   '包装
    Dim strStkSubDescrption As String   '物资说明
    Dim lStkSubStatus As Integer   '状态
    Dim strStkCustomerCode As String  ' 上站单位(代码)
    Dim strStkSenderName As String   '上站司机
    Dim dtStkOutDate As Date   ' 分出日期
    Dim strStkOutPersonNo As String   ' 分出人员
    Dim strStkLocateCode As String   ' 货物位置
    Dim dtLatestDate As Date   ' 最近更新日期
    Dim strLatestPersonNo As String   ' 最近更新人员
    Dim strStkSubPackageNo As String ' 内部包装
    ''' <summary>
    ''' Kept as text, not a Date, so it goes through SB_FormatSQLString like the other strings
    ''' instead of the date format.
    ''' </summary>
    Dim strStkDetailTime As String ' 生产时间
    Dim strStkSubMark As String  ' 物资标记
    Dim lStkRestQty As Integer  ' 剩余件数

    ''' <summary>
    ''' ClearData leaves the object in New status with every ID at -1; no service is attached yet,
    ''' so SetService has to be called before any database method.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection; otherwise False is returned
    ''' and whatever service was stored before is kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '/// 对象的状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal vData As SysObjStatusConstants)
            ' Assigning the current status again does nothing, so it neither calls ChangeObjStatus
            ' nor clears data.
            If lObjStatus = vData Then Exit Property
            '/// 如果对原对象数据进行了修改
            '/// 转入修改状态
            ChangeObjStatus()
            lObjStatus = vData
            '/// 如果设置为新状态
            If lObjStatus = SysObjStatusConstants.ObjStatusNew Then
                ' Switching to New wipes every field, including CargoDetailID back to -1, so the
                ' next SaveToDB inserts a fresh row instead of updating the old one.
                SetDefaultNew()
            End If
        End Set
    End Property

    '/// 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the accumulated text from the last failures of LoadFromDB, SaveToDB, Delete
            ' or LoadDataFromDB.
            ErrorMessage = strErrorMsg
        End Get
    End Property


    '/// 货物分货ID
    Public ReadOnly Property CargoDetailID() As Integer
        Get
            ' Read-only: only a successful LoadFromDB or the ID returned by an insert in SaveToDB
            ' sets it, and -1 means the object has no row.
            CargoDetailID = lCargoDetailID
        End Get
    End Property

    '/// 揽货单明细ID
    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal vData As Integer)
            ' Each data setter follows this pattern: an unchanged value exits early, so assigning
            ' the same value never moves a loaded object to Modified; a real change calls
            ' ChangeObjStatus.
            If lOrderStockID = vData Then Exit Property
            lOrderStockID = vData
            '/// 如果对原对象数据进行了修改
            '/// 转入修改状态
            ChangeObjStatus()
        End Set
    End Property
    '/// 揽货单ID
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal vData As Integer)
            ' If this is still below 1 when a new object with a positive OrderStockID is saved,
            ' CheckData replaces it with the order stock's bill ID.
            If lOrderBillID = vData Then Exit Property
            lOrderBillID = vData
            '/// 如果对原对象数据进行了修改
            '/// 转入修改状态
            ChangeObjStatus()
        End Set
    End Property
    '/// 提单ID
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal vData As Integer)
            ' After each insert or update UpdateHBillSubQty refreshes the bill with this ID, but
            ' only when it is above 0.
            If lHBillID = vData Then Exit Property
            lHBillID = vData
            '/// 如果对原对象数据进行了修改
            '/// 转入修改状态
            ChangeObjStatus()
        End Set
    End Property


    '/// 货物所属客户
    Public Property StkCustomerNo() As String
        Get
            StkCustomerNo = strStkCustomerNo
        End Get
        Set(ByVal vData As String)
            ' VB string = treats Nothing and "" as equal, so assigning Nothing over an empty value
            ' is a no-op and does not mark the object modified.
            If strStkCustomerNo = vData Then Exit Property
            strStkCustomerNo = vData
            ChangeObjStatus()
        End Set
    End Property


    '/// 标志号码
    Public Property StockCode() As String
        Get
            StockCode = strStockCode
        End Get
        Set(ByVal vData As String)
            If strStockCode = vData Then Exit Property
            strStockCode = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 分货单号
    Public Property StkDetailCode() As String
        Get
            StkDetailCode = strStkDetailCode
        End Get
        Set(ByVal vData As String)
            If strStkDetailCode = vData Then Exit Property
            strStkDetailCode = vData
            ChangeObjStatus()
        End Set
    End Property


    '/// 货物说明
    Public Property CargoDetaiNote() As String
        Get
            CargoDetaiNote = strCargoDetaiNote
        End Get
        Set(ByVal vData As String)
            If strCargoDetaiNote = vData Then Exit Property
            strCargoDetaiNote = vData
            ChangeObjStatus()
        End Set
    End Property

    '/// 入库日期
    Public Property StkDetailDate() As Date
        Get
            StkDetailDate = dtStkDetailDate
        End Get
        Set(ByVal vData As Date)
            If dtStkDetailDate = vData Then Exit Property
            dtStkDetailDate = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 入库人员
    Public Property StkPersonNo() As String
        Get
            StkPersonNo = strStkPersonNo
        End Get
        Set(ByVal vData As String)
            If strStkPersonNo = vData Then Exit Property
            strStkPersonNo = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 原件数
    Public Property StkSubQuantity() As Integer
        Get
            StkSubQuantity = lStkSubQuantity
        End Get
        Set(ByVal vData As Integer)
            ' A value set here before the first save also becomes StkRestQty, because CheckData
            ' copies it over on insert.
            If lStkSubQuantity = vData Then Exit Property
            lStkSubQuantity = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 原重量
    Public Property StkSubWeight() As Decimal
        Get
            StkSubWeight = cStkSubWeight
        End Get
        Set(ByVal vData As Decimal)
            If cStkSubWeight = vData Then Exit Property
            cStkSubWeight = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 原体积
    Public Property StkSubVolumn() As Decimal
        Get
            StkSubVolumn = cStkSubVolumn
        End Get
        Set(ByVal vData As Decimal)
            If cStkSubVolumn = vData Then Exit Property
            cStkSubVolumn = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 包装
    Public Property StkSubPackage() As String
        Get
            StkSubPackage = strStkSubPackage
        End Get
        Set(ByVal vData As String)
            If strStkSubPackage = vData Then Exit Property
            strStkSubPackage = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 物资说明
    Public Property StkSubDescrption() As String
        Get
            StkSubDescrption = strStkSubDescrption
        End Get
        Set(ByVal vData As String)
            If strStkSubDescrption = vData Then Exit Property
            strStkSubDescrption = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 状态
    Public Property StkSubStatus() As Integer
        Get
            StkSubStatus = lStkSubStatus
        End Get
        Set(ByVal vData As Integer)
            If lStkSubStatus = vData Then Exit Property
            lStkSubStatus = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 发站处理中心(或客户)
    Public Property StkCustomerCode() As String
        Get
            StkCustomerCode = strStkCustomerCode
        End Get
        Set(ByVal vData As String)
            If strStkCustomerCode = vData Then Exit Property
            strStkCustomerCode = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 发站司机(转运人员)
    Public Property StkSenderName() As String
        Get
            StkSenderName = strStkSenderName
        End Get
        Set(ByVal vData As String)
            If strStkSenderName = vData Then Exit Property
            strStkSenderName = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 分货日期
    Public Property StkOutDate() As Date
        Get
            StkOutDate = dtStkOutDate
        End Get
        Set(ByVal vData As Date)
            If dtStkOutDate = vData Then Exit Property
            dtStkOutDate = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 分货人员
    Public Property StkOutPersonNo() As String
        Get
            StkOutPersonNo = strStkOutPersonNo
        End Get
        Set(ByVal vData As String)
            If strStkOutPersonNo = vData Then Exit Property
            strStkOutPersonNo = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 位置
    Public Property StkLocateCode() As String
        Get
            StkLocateCode = strStkLocateCode
        End Get
        Set(ByVal vData As String)
            If strStkLocateCode = vData Then Exit Property
            strStkLocateCode = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 最近更新日期
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal vData As Date)
            If dtLatestDate = vData Then Exit Property
            dtLatestDate = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 最近更新人员
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal vData As String)
            If strLatestPersonNo = vData Then Exit Property
            strLatestPersonNo = vData
            ChangeObjStatus()
        End Set
    End Property


    '/// 内部包装
    Public Property StkSubPackageNo() As String
        Get
            StkSubPackageNo = strStkSubPackageNo
        End Get
        Set(ByVal vData As String)
            If strStkSubPackageNo = vData Then Exit Property
            strStkSubPackageNo = vData
            ChangeObjStatus()
        End Set
    End Property

    '/// 生产时间
    Public Property StkDetailTime() As String
        Get
            StkDetailTime = strStkDetailTime
        End Get
        Set(ByVal vData As String)
            If strStkDetailTime = vData Then Exit Property
            strStkDetailTime = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 物资标记
    Public Property StkSubMark() As String
        Get
            StkSubMark = strStkSubMark
        End Get
        Set(ByVal vData As String)
            If strStkSubMark = vData Then Exit Property
            strStkSubMark = vData
            ChangeObjStatus()
        End Set
    End Property

    '/// 剩余件数
    Public Property StkRestQty() As Integer
        Get
            StkRestQty = lStkRestQty
        End Get
        Set(ByVal vData As Integer)
            ' On an insert this value is replaced by StkSubQuantity in CheckData; only updates
            ' write a value set here directly.
            If lStkRestQty = vData Then Exit Property
            lStkRestQty = vData
            ChangeObjStatus()
        End Set
    End Property
    '/// 读取
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error below, including a missing service object, jumps to LoadDataErr, which
        ' clears the object.
        On Error GoTo LoadDataErr

        ' -1 means "reload the current key"; a cleared object also has key -1, so the second test
        ' returns False without touching the database or the error text.
        If lKey < 0 Then lKey = lCargoDetailID
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every column but not the key, so the key is stored here only
            ' after the row was found.
            If LoadDataFromDB(lKey) Then
                lCargoDetailID = lKey
                LoadFromDB = True
            Else
                GoTo LoadDataErr
            End If
        Else
            '/// 没有数据库联结,产生错误
            strErrorMsg = "没有数据库联结!"
            GoTo LoadDataErr
        End If
        '/// 读取数据后,转入读出状态
        lObjStatus = SysObjStatusConstants.ObjStatusLoad
        Exit Function
' Every failure lands here, a missing row included: ClearData resets status to New and the key to
' -1, so a SaveToDB after a failed load would insert a new row.
LoadDataErr:
        '/// 清空数据
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '/// 拷贝
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns the object into a copy of an existing row: for example, after loading row 42,
        ' CopyFromDB() keeps the data, sets status to New, and the next SaveToDB inserts a new row
        ' and replaces 42 with the new key.
        If lKey < 0 Then lKey = lCargoDetailID
        If lKey < 0 Then
            Exit Function
        End If
        ' When the requested row is already loaded and unedited, the fields are reused without a
        ' database round trip; an edited (Modified) object is reloaded instead, losing the edits.
        If lKey = lCargoDetailID And lObjStatus = SysObjStatusConstants.ObjStatusLoad Then
            lObjStatus = SysObjStatusConstants.ObjStatusNew
            CopyFromDB = True
            Exit Function
        End If
        ' A failed load has already cleared the object and set its error text, so only the result
        ' needs passing on.
        If LoadFromDB(lKey) Then
            lObjStatus = SysObjStatusConstants.ObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '/// 保存信息
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveDataErr
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatusNew
                    ' CheckData has to run before GetInsertSQL because it sets the rest quantity
                    ' and may fill OrderBillID and HBillID, which the insert reads.
                    Call CheckData()
                    strSQL = GetInsertSQL()
                    ' The key is not part of the insert; the ID returned here becomes the object
                    ' key, and a value of 0 or below is treated as a failed insert.
                    lCargoDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCargoDetailID > 0 Then
                        ' If UpdateHBillSubQty raises an error, status is still New and the
                        ' handler returns False although the row exists, so a retry would insert a
                        ' second row.
                        UpdateHBillSubQty()
                        lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        SaveToDB = True
                        ' ExecProcedure receives 69 and 0 here and 69 and 1 on the update path,
                        ' with the row key; an error from it also reaches the handler and turns
                        ' the result to False after the row was written.
                        ExecProcedure(G_objService, 69, 0, lCargoDetailID, 0, "", "") '更新相应的揽货数据
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveDataErr
                    End If
                ' Updates skip CheckData, so StkRestQty and the link IDs are written exactly as
                ' set.
                Case SysObjStatusConstants.ObjStatusModified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        UpdateHBillSubQty()
                        lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        SaveToDB = True
                        ExecProcedure(G_objService, 69, 1, lCargoDetailID, 0, "", "") '更新相应的揽货数据
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveDataErr
                    End If
                ' A loaded object with no edits counts as saved without any database call.
                Case SysObjStatusConstants.ObjStatusLoad
                    SaveToDB = True
                ' Delete and any other status end up in the handler with a status error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveDataErr
            End Select
        Else
            '/// 没有数据库联结,产生错误
            strErrorMsg = "没有数据库联结!"
            GoTo SaveDataErr
        End If
        Exit Function
SaveDataErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '/// 删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Errors jump to DeleteDataErr, which appends the error text and returns False.
        On Error GoTo DeleteDataErr
        ' -1 falls back to the current key; if that is also -1 nothing is deleted and a message
        ' asks for an ID.
        If lKey < 0 Then lKey = lCargoDetailID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' The load result is not used: if the row is missing, LoadFromDB has already cleared the
        ' object and the delete still runs with lKey.
        If Not LoadFromDB(lKey) Then

        End If
        '/// 删除数据库中的表
        Dim strSQL As String
        Delete = False
        If G_objService.DB_IsConnect Then
            ' lKey is an Integer, so only digits are joined into the statement.
            strSQL = "Delete StkCargoDetail Where CargoDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '/// 用户的工作状态
                '/// 删除后,对象转入新建状态
                lObjStatus = SysObjStatusConstants.ObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteDataErr
            End If
            '/// 转入新建状态,允许用户递增新号
            Delete = True
        Else
            '/// 没有数据库联结,产生错误
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteDataErr
        End If
        ' After a successful delete the object is emptied, leaving status New and key -1 for a
        ' fresh insert.
        ClearData()
        Exit Function

DeleteDataErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    '/// 读取货物信息
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except the key from one row; callers set the key and status
        ' themselves.
        On Error GoTo LoadErr
        Dim rdo As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From StkCargoDetail Where CargoDetailID = " & lKey
        rdo = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No row means False, with the fields left exactly as they were.
        If rdo.EOF Then
            LoadDataFromDB = False
            rdo.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column passes through the service conversion helper for its type before being
        ' stored; the column set matches the one written by GetInsertSQL and GetUpdateSQL.
        lOrderStockID = G_objService.SB_MyVal(rdo.Fields("OrderStockID").Value)
        lOrderBillID = G_objService.SB_MyVal(rdo.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rdo.Fields("HBillID").Value)
        strStkCustomerNo = G_objService.SB_MyTrim(rdo.Fields("StkCustomerNo").Value)
        strStockCode = G_objService.SB_MyTrim(rdo.Fields("StockCode").Value)
        strStkDetailCode = G_objService.SB_MyTrim(rdo.Fields("StkDetailCode").Value)
        strCargoDetaiNote = G_objService.SB_MyTrim(rdo.Fields("CargoDetaiNote").Value)
        dtStkDetailDate = G_objService.DB_MyDate(rdo.Fields("StkDetailDate").Value)
        strStkPersonNo = G_objService.SB_MyTrim(rdo.Fields("StkPersonNo").Value)
        lStkSubQuantity = G_objService.SB_MyVal(rdo.Fields("StkSubQuantity").Value)
        cStkSubWeight = G_objService.SB_MyVal(rdo.Fields("StkSubWeight").Value)
        cStkSubVolumn = G_objService.SB_MyVal(rdo.Fields("StkSubVolumn").Value)
        strStkSubPackage = G_objService.SB_MyTrim(rdo.Fields("StkSubPackage").Value)
        strStkSubDescrption = G_objService.SB_MyTrim(rdo.Fields("StkSubDescrption").Value)
        lStkSubStatus = G_objService.SB_MyVal(rdo.Fields("StkSubStatus").Value)
        strStkCustomerCode = G_objService.SB_MyTrim(rdo.Fields("StkCustomerCode").Value)
        strStkSenderName = G_objService.SB_MyTrim(rdo.Fields("StkSenderName").Value)
        dtStkOutDate = G_objService.DB_MyDate(rdo.Fields("StkOutDate").Value)
        strStkOutPersonNo = G_objService.SB_MyTrim(rdo.Fields("StkOutPersonNo").Value)
        strStkLocateCode = G_objService.SB_MyTrim(rdo.Fields("StkLocateCode").Value)
        dtLatestDate = G_objService.DB_MyDate(rdo.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rdo.Fields("LatestPersonNo").Value)
        strStkSubPackageNo = G_objService.SB_MyTrim(rdo.Fields("StkSubPackageNo").Value)
        strStkDetailTime = G_objService.SB_MyTrim(rdo.Fields("StkDetailTime").Value)
        strStkSubMark = G_objService.SB_MyTrim(rdo.Fields("StkSubMark").Value)
        lStkRestQty = G_objService.SB_MyVal(rdo.Fields("StkRestQty").Value)

        rdo.Close()
        Exit Function

LoadErr:
        ' rdo is still Nothing if the select itself failed, so it is closed only when it exists
        ' and is open.
        If Not rdo Is Nothing AndAlso rdo.State = ADODB.ObjectStateEnum.adStateOpen Then rdo.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '/// 修改SQL
    Private Function GetUpdateSQL() As String
        ' Numbers are joined raw, strings go through SB_FormatSQLString inside quotes and dates
        ' use a fixed format; for example a loaded row 42 with quantity 5 yields
        ' "...StkSubQuantity=5,...Where CargoDetailID=42", so the key field must still hold the
        ' loaded row's ID.
        Dim strSQL As String

        strSQL = "Update StkCargoDetail Set "
        strSQL = strSQL & "OrderStockID=" & lOrderStockID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "StkCustomerNo='" & G_objService.SB_FormatSQLString(strStkCustomerNo) & "',"
        strSQL = strSQL & "StockCode='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "StkDetailCode='" & G_objService.SB_FormatSQLString(strStkDetailCode) & "',"
        strSQL = strSQL & "CargoDetaiNote='" & G_objService.SB_FormatSQLString(strCargoDetaiNote) & "',"
        strSQL = strSQL & "StkDetailDate='" & Format(dtStkDetailDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkPersonNo='" & G_objService.SB_FormatSQLString(strStkPersonNo) & "',"
        strSQL = strSQL & "StkSubQuantity=" & lStkSubQuantity & ","
        strSQL = strSQL & "StkSubWeight=" & cStkSubWeight & ","
        strSQL = strSQL & "StkSubVolumn=" & cStkSubVolumn & ","
        strSQL = strSQL & "StkSubPackage='" & G_objService.SB_FormatSQLString(strStkSubPackage) & "',"
        strSQL = strSQL & "StkSubDescrption='" & G_objService.SB_FormatSQLString(strStkSubDescrption) & "',"
        strSQL = strSQL & "StkSubStatus=" & lStkSubStatus & ","
        strSQL = strSQL & "StkCustomerCode='" & G_objService.SB_FormatSQLString(strStkCustomerCode) & "',"
        strSQL = strSQL & "StkSenderName='" & G_objService.SB_FormatSQLString(strStkSenderName) & "',"
        strSQL = strSQL & "StkOutDate='" & Format(dtStkOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkOutPersonNo='" & G_objService.SB_FormatSQLString(strStkOutPersonNo) & "',"
        strSQL = strSQL & "StkLocateCode='" & G_objService.SB_FormatSQLString(strStkLocateCode) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "StkSubPackageNo='" & G_objService.SB_FormatSQLString(strStkSubPackageNo) & "',"
        strSQL = strSQL & "StkDetailTime='" & G_objService.SB_FormatSQLString(strStkDetailTime) & "',"
        strSQL = strSQL & "StkSubMark='" & G_objService.SB_FormatSQLString(strStkSubMark) & "',"
        ' The last column has no trailing comma, so any column added must go before it or move the
        ' comma.
        strSQL = strSQL & "StkRestQty=" & lStkRestQty & ""
        strSQL = strSQL & " Where CargoDetailID=" & lCargoDetailID
        GetUpdateSQL = strSQL
    End Function
    '/// 插入SQL
    Private Function GetInsertSQL() As String
        ' Lists 26 columns and then 26 values in the same order; the key column is absent because
        ' SaveToDB takes the new ID from DB_GetInsertID, and any added column needs a matching
        ' value at the same position.
        Dim strSQL As String

        strSQL = "Insert Into StkCargoDetail ("
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "StkCustomerNo,"
        strSQL = strSQL & "StockCode,"
        strSQL = strSQL & "StkDetailCode,"
        strSQL = strSQL & "CargoDetaiNote,"
        strSQL = strSQL & "StkDetailDate,"
        strSQL = strSQL & "StkPersonNo,"
        strSQL = strSQL & "StkSubQuantity,"
        strSQL = strSQL & "StkSubWeight,"
        strSQL = strSQL & "StkSubVolumn,"
        strSQL = strSQL & "StkSubPackage,"
        strSQL = strSQL & "StkSubDescrption,"
        strSQL = strSQL & "StkSubStatus,"
        strSQL = strSQL & "StkCustomerCode,"
        strSQL = strSQL & "StkSenderName,"
        strSQL = strSQL & "StkOutDate,"
        strSQL = strSQL & "StkOutPersonNo,"
        strSQL = strSQL & "StkLocateCode,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "StkSubPackageNo,"
        strSQL = strSQL & "StkDetailTime,"
        strSQL = strSQL & "StkSubMark,"
        strSQL = strSQL & "StkRestQty"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lOrderStockID & ","
        strSQL = strSQL & "" & lOrderBillID & ","
        strSQL = strSQL & "" & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkDetailCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoDetaiNote) & "',"
        strSQL = strSQL & "'" & Format(dtStkDetailDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkPersonNo) & "',"
        strSQL = strSQL & "" & lStkSubQuantity & ","
        strSQL = strSQL & "" & cStkSubWeight & ","
        strSQL = strSQL & "" & cStkSubVolumn & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkSubPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkSubDescrption) & "',"
        strSQL = strSQL & "" & lStkSubStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkSenderName) & "',"
        strSQL = strSQL & "'" & Format(dtStkOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkLocateCode) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkSubPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkDetailTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkSubMark) & "',"
        strSQL = strSQL & "" & lStkRestQty & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    '/// 清除对象的所有数据
    Public Sub ClearData()
        ' Also used by LoadFromDB and Delete, not only at construction: it resets status to New,
        ' IDs to -1, numbers to 0, strings to "" and dates to 1900-01-01, but leaves the error
        ' text alone.
        lObjStatus = SysObjStatusConstants.ObjStatusNew
        lCargoDetailID = -1
        lOrderStockID = -1
        lOrderBillID = -1
        lHBillID = -1
        strStkCustomerNo = ""
        strStockCode = ""
        strStkDetailCode = ""
        strCargoDetaiNote = ""
        dtStkDetailDate = CDate("1900-01-01")
        strStkPersonNo = ""
        lStkSubQuantity = 0
        cStkSubWeight = 0
        cStkSubVolumn = 0
        strStkSubPackage = ""
        strStkSubDescrption = ""
        lStkSubStatus = 0
        strStkCustomerCode = ""
        strStkSenderName = ""
        strStkCustomerCode = ""
        strStkSenderName = ""
        dtStkOutDate = CDate("1900-01-01")
        strStkOutPersonNo = ""
        strStkLocateCode = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strStkSubPackageNo = ""
        strStkDetailTime = ""
        strStkSubMark = ""
        lStkRestQty = 0

    End Sub

    '/// 设置对象的初始状态
    Private Sub SetDefaultNew()
        ' New objects start from the same state ClearData produces.
        ClearData()
    End Sub

    '/// 将状态改为修改状态
    Private Sub ChangeObjStatus()
        '/// 根据用户的操作改变用户状态
        '/// 新对象:不会被改变状态
        '/// 删除状态:不再处理
        Select Case lObjStatus
            ' Only Load changes, to Modified; a New object stays New, so edits before its first
            ' save still lead to an insert, and Delete is left as it is.
            Case SysObjStatusConstants.ObjStatusNew
                '/// Nothing to be done
            Case SysObjStatusConstants.ObjStatusModified
                '/// Nothing to be done
            Case SysObjStatusConstants.ObjStatusLoad
                lObjStatus = SysObjStatusConstants.ObjStatusModified
            Case SysObjStatusConstants.ObjStatusDelete
                '/// Nothing to be done
        End Select
    End Sub

    '更新订单中的总分货重量
    Private Sub UpdateHBillSubQty()
        Dim obj As SvcHBill
        ' Val turns an empty or non-numeric setting into 0, so in that case the bill is not
        ' refreshed at all.
        If Val(G_objService.DB_GetSystemValue(218)) = 0 Then Exit Sub
        If lHBillID > 0 Then
            obj = New SvcHBill
            obj.SetService(G_objService)
            ' A fresh SvcHBill on the same service does the recount for this bill ID; its result
            ' is not checked.
            obj.UpdateHBillSubQty(lHBillID)
        End If

    End Sub

    ''' <summary>
    ''' Only acts on objects about to be inserted; SaveToDB calls it just on the New path.
    ''' </summary>
    Private Sub CheckData()
        If lObjStatus = SysObjStatusConstants.ObjStatusNew Then
            ' The rest quantity always starts at the original quantity, e.g. StkSubQuantity 10
            ' gives StkRestQty 10 whatever was set before.
            lStkRestQty = lStkSubQuantity
            ' Example: OrderStockID 15 with OrderBillID -1 loads order stock 15 and copies its
            ' bill ID and HBillID, overwriting any HBillID already set; if that load fails, both
            ' stay unchanged.
            If lOrderStockID > 0 And lOrderBillID < 1 Then
                Dim osSvc As SvcOrderStock = New SvcOrderStock
                osSvc.SetService(G_objService)
                If osSvc.LoadFromDB(lOrderStockID) Then
                    lOrderBillID = osSvc.OrderBillID
                    lHBillID = osSvc.HBillID
                End If
            End If
        End If

    End Sub

End Class
