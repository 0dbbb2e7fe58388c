' Holds one row of the SvcOrderStock table in memory and moves it to and from the database through
' the G_objService object. SetService must supply a connected service before any load, save or
' delete runs. LoadDataFromDB reads a row into the fields and GetInsertSQL and GetUpdateSQL turn
' the fields back into SQL text. lObjStatus ties the parts together: property setters move it from
' syOSFromDB to syOSDirty, and SaveToDB reads it to choose between an insert, an update or doing
' nothing. On failure, methods append to strErrorMsg and return False instead of raising.
Imports CalvoBex.SysConst
Imports CalvoBex.SysDefine

Public Class SvcOrderStock
    Inherits CalvoBex.SysBaseCargo

    '对象状态
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '错误信息
    Dim strErrorMsg As String

    '类本地变量
    Private lOrderStockID As Integer       '配货单编号

    ''' <summary>
    ''' Each field from here down maps to the SvcOrderStock column of the same name without its type
    ''' prefix, in the order used by both SQL builders and by LoadDataFromDB.
    ''' </summary>
    Private lOrderBillID As Integer       '委托单编号
    Private lHBillID As Integer       '调度编号
    Private strStockCode As String '库存申请编号
    Private strStockCompanyNo As String       '配货公司
    Private dtStockDate As Date       '出库日期
    Private lStatusStockType As Integer '货物出库类型	1=调度
    Private strStockNote As String '出库备注
    Private strBadNote As String '违例备注
    Private dtStockOutDate As Date       '出库时间
    Private dtStockCutDate As Date       '切单时间
    Private lStkGetType As Integer '提货类型
    Private strStkGetTime As String '提货时间
    Private strStkGetContactor As String '提货联系人
    Private strStkGetAddress As String '提货地点
    Private strStkGetTel As String '提货电话
    Private strStockSysNote As String '系统备注
    Private lStockResultType As Integer '结果类型 1=调度完成
    Private lStockOptType As Integer '操作类型 1=自动调度 2=二次调度
    Private lStockBreakCount As Integer '干预类型
    Private lTruckResultType As Integer '运输结果类型
    Private lTruckOptType As Integer '运输接收类型
    Private strTruckCompanyNo As String '运输公司
    Private strTruckNote As String '运输备注

    '类COM接口
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Stores the service only when it reports a live connection, so a disconnected service
        ' never replaces one already set.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
            Return True
        End If

        ' The integer 0 converts to False, so a disconnected service gives the same result as a
        ' failed call.
        Return 0
    End Function

    '对象状态属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so a caller can force a status,
            ' for example to make SaveToDB insert or skip.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '错误信息属性：只读
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The key setter neither compares values nor calls ChangeObjStatus, so changing the ID does
    ''' not mark the object dirty. GetUpdateSQL uses this value in its Where clause.
    ''' </summary>
    Public Property OrderStockID() As Integer   '配货单编号
        Get
            Return lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            lOrderStockID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer   '委托单编号
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' An assignment that equals the current value exits early, so it leaves the status
            ' unchanged. Every setter below follows the same pattern.
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            ' Marks the object dirty only if it was loaded from the database. A new object stays
            ' new so that SaveToDB still inserts it.
            ChangeObjStatus()
        End Set
    End Property
    Public Property HBillID() As Integer   '调度编号
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID = Value Then Exit Property
            lHBillID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockCode() As String  '库存申请编号
        Get
            Return strStockCode
        End Get
        Set(ByVal Value As String)
            If strStockCode = Value Then Exit Property
            strStockCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockCompanyNo() As String  '配货公司
        Get
            Return strStockCompanyNo
        End Get
        Set(ByVal Value As String)
            If strStockCompanyNo = Value Then Exit Property
            strStockCompanyNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockDate() As Date  '出库日期
        Get
            Return dtStockDate
        End Get
        Set(ByVal Value As Date)
            If dtStockDate = Value Then Exit Property
            dtStockDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StatusStockType() As Integer '货物出库类型	1=调度
        Get
            Return lStatusStockType
        End Get
        Set(ByVal Value As Integer)
            If lStatusStockType = Value Then Exit Property
            lStatusStockType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockNote() As String  '出库备注
        Get
            Return strStockNote
        End Get
        Set(ByVal Value As String)
            If strStockNote = Value Then Exit Property
            strStockNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property BadNote() As String  '违例备注
        Get
            Return strBadNote
        End Get
        Set(ByVal Value As String)
            If strBadNote = Value Then Exit Property
            strBadNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockOutDate() As Date  '出库时间
        Get
            Return dtStockOutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockOutDate = Value Then Exit Property
            dtStockOutDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockCutDate() As Date  '切单时间
        Get
            Return dtStockCutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockCutDate = Value Then Exit Property
            dtStockCutDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkGetType() As Integer  '提货类型
        Get
            Return lStkGetType
        End Get
        Set(ByVal Value As Integer)
            If lStkGetType = Value Then Exit Property
            lStkGetType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkGetTime() As String  '提货时间
        Get
            Return strStkGetTime
        End Get
        Set(ByVal Value As String)
            If strStkGetTime = Value Then Exit Property
            strStkGetTime = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkGetContactor() As String  '提货联系人
        Get
            Return strStkGetContactor
        End Get
        Set(ByVal Value As String)
            If strStkGetContactor = Value Then Exit Property
            strStkGetContactor = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkGetAddress() As String  '提货地点
        Get
            Return strStkGetAddress
        End Get
        Set(ByVal Value As String)
            If strStkGetAddress = Value Then Exit Property
            strStkGetAddress = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkGetTel() As String  '提货电话
        Get
            Return strStkGetTel
        End Get
        Set(ByVal Value As String)
            If strStkGetTel = Value Then Exit Property
            strStkGetTel = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockSysNote() As String  '系统备注
        Get
            Return strStockSysNote
        End Get
        Set(ByVal Value As String)
            If strStockSysNote = Value Then Exit Property
            strStockSysNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockResultType() As Integer  '结果类型 1=调度完成
        Get
            Return lStockResultType
        End Get
        Set(ByVal Value As Integer)
            If lStockResultType = Value Then Exit Property
            lStockResultType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockOptType() As Integer  '操作类型 1=自动调度 2=二次调度
        Get
            Return lStockOptType
        End Get
        Set(ByVal Value As Integer)
            If lStockOptType = Value Then Exit Property
            lStockOptType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StockBreakCount() As Integer  '干预类型
        Get
            Return lStockBreakCount
        End Get
        Set(ByVal Value As Integer)
            If lStockBreakCount = Value Then Exit Property
            lStockBreakCount = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TruckResultType() As Integer  '运输结果类型
        Get
            Return lTruckResultType
        End Get
        Set(ByVal Value As Integer)
            If lTruckResultType = Value Then Exit Property
            lTruckResultType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TruckOptType() As Integer  '运输接收类型
        Get
            Return lTruckOptType
        End Get
        Set(ByVal Value As Integer)
            If lTruckOptType = Value Then Exit Property
            lTruckOptType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TruckCompanyNo() As String  '运输公司
        Get
            Return strTruckCompanyNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyNo = Value Then Exit Property
            strTruckCompanyNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TruckNote() As String  '运输备注
        Get
            Return strTruckNote
        End Get
        Set(ByVal Value As String)
            If strTruckNote = Value Then Exit Property
            strTruckNote = Value
            ChangeObjStatus()
        End Set
    End Property

    '数据库操作：装载
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including one from a call on a G_objService that SetService never
        ' set, jumps to the handler below and clears the object.
        On Error GoTo LErrorHandle
        Dim bRet As Boolean
        ' A missing key falls back to the current ID. A cleared object has ID -1, so a call with
        ' no argument returns False right away and leaves strErrorMsg unchanged.
        If lKey < 0 Then lKey = lOrderStockID
        If lKey < 0 Then Return False
        bRet = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every column field but not the key, so the key is set here only
            ' after a row was really found.
            If LoadDataFromDB(lKey) Then
                lOrderStockID = lKey
                bRet = True
            Else
                ' A missing row goes to the handler, which wipes the whole object. A failed load
                ' therefore never leaves old values behind with a new ID.
                GoTo LErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle
        End If
        ' Marks the object as just loaded, which is the status ChangeObjStatus is meant to turn
        ' into dirty.
        lObjStatus = 1
        Return bRet
LErrorHandle:
        ' ClearData puts the ID back to -1 and the status to 0 before the error text is added.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Makes the object hold a row's values with no key, so that it can later be saved as a
    ''' separate record.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        bRet = (lKey < 0)
        If bRet Then lKey = lOrderStockID

        ' After the fallback, a key that is still negative means there is nothing to copy from.
        bRet = (lKey < 0)
        If bRet Then
            Return False
        ElseIf lKey = lOrderStockID And lObjStatus = 1 Then
            lOrderStockID = -1
            lObjStatus = 0
            Return True
        End If

        ' For any other key the row is loaded first. On failure LoadFromDB has already cleared the
        ' object and set the error text.
        bRet = LoadFromDB(lKey)
        If bRet Then
            ' Drops the key and resets the status so that the copied values no longer point at the
            ' stored row.
            lOrderStockID = -1
            lObjStatus = 0
            Return True
        Else
            Return False
        End If

    End Function

    '数据库操作：保存
    Public Function SaveToDB() As Boolean
        On Error GoTo LErrorHandle

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The status decides the action: new objects are inserted, dirty ones are updated, and
            ' loaded, unchanged ones need no write. Any other value is an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.syOSNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. Only a positive
                    ' result counts as success, but the returned value stays in lOrderStockID even
                    ' when the insert fails.
                    lOrderStockID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderStockID > 0 Then
                        lObjStatus = 1 '已存入数据库
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.syOSDirty
                    ' The update targets the row whose key is the current lOrderStockID, so that
                    ' key must still be the stored one.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1 '已存入数据库
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.syOSFromDB
                    ' An unchanged loaded object reports success without touching the database.
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LErrorHandle
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle
        End If
        ' Exits here because the success paths set the return value through the function name, and
        ' the handler below would turn it into False.
        Exit Function
LErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    '数据库操作：删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LErrorHandle
        Dim bRet, bLoad As Boolean

        ' As in LoadFromDB, a negative key falls back to the current ID. A cleared object has no
        ' key, so the call fails here with a prompt for an ID.
        If lKey < 0 Then lKey = lOrderStockID
        bRet = (lKey < 0)
        If bRet Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Checks that the row exists before deleting it. This reads the row's values into this
        ' object's fields, even when lKey differs from the current ID, and those fields are then
        ' wiped by ClearData on success.
        bLoad = LoadDataFromDB(lKey)
        If Not bLoad Then
            ' Replaces rather than appends to the error text, unlike the other failure paths.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The key is an Integer joined with CStr, so the text can hold only digits and a sign.
            strSQL = "Delete From SvcOrderStock Where OrderStockID= " & CStr(lKey)
            bRet = G_objService.DB_ExecUpdateSQL(strSQL, False)

            If bRet Then
                lObjStatus = 0
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo LErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LErrorHandle
        End If
        ' After a successful delete the object is reset to empty defaults with ID -1, so it no
        ' longer refers to the removed row.
        ClearData()
        Exit Function
LErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into every column field. It leaves lOrderStockID and lObjStatus to its
    ''' callers, LoadFromDB and Delete.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LErrorHandle

        Dim rsData As ADODB.Recordset
        Dim bEOF As Boolean

        ' The query selects by primary key value, so at most the first record is read. Any further
        ' records would be ignored.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcOrderStock Where OrderStockID= " & CStr(lKey), False)
        bEOF = rsData.EOF
        ' An empty result returns False and leaves all fields untouched. Neither case raises an
        ' error.
        If bEOF Then
            rsData.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' The return value is set before the field reads. If a conversion raises, the handler
        ' still returns False.
        LoadDataFromDB = True
        ' Numbers go through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate, so each
        ' database value is converted by the service before it is stored. Column names must match
        ' the table exactly or the Fields lookup raises and the handler returns False.
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        strStockCode = G_objService.SB_MyTrim(rsData.Fields("StockCode").Value)
        strStockCompanyNo = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
        dtStockDate = G_objService.DB_MyDate(rsData.Fields("StockDate").Value)
        lStatusStockType = G_objService.SB_MyVal(rsData.Fields("StatusStockType").Value)
        strStockNote = G_objService.SB_MyTrim(rsData.Fields("StockNote").Value)
        strBadNote = G_objService.SB_MyTrim(rsData.Fields("BadNote").Value)
        dtStockOutDate = G_objService.DB_MyDate(rsData.Fields("StockOutDate").Value)
        dtStockCutDate = G_objService.DB_MyDate(rsData.Fields("StockCutDate").Value)
        lStkGetType = G_objService.SB_MyVal(rsData.Fields("StkGetType").Value)
        strStkGetTime = G_objService.SB_MyTrim(rsData.Fields("StkGetTime").Value)
        strStkGetContactor = G_objService.SB_MyTrim(rsData.Fields("StkGetContactor").Value)
        strStkGetAddress = G_objService.SB_MyTrim(rsData.Fields("StkGetAddress").Value)
        strStkGetTel = G_objService.SB_MyTrim(rsData.Fields("StkGetTel").Value)
        strStockSysNote = G_objService.SB_MyTrim(rsData.Fields("StockSysNote").Value)
        lStockResultType = G_objService.SB_MyVal(rsData.Fields("StockResultType").Value)
        lStockOptType = G_objService.SB_MyVal(rsData.Fields("StockOptType").Value)
        lStockBreakCount = G_objService.SB_MyVal(rsData.Fields("StockBreakCount").Value)
        lTruckResultType = G_objService.SB_MyVal(rsData.Fields("TruckResultType").Value)
        lTruckOptType = G_objService.SB_MyVal(rsData.Fields("TruckOptType").Value)
        strTruckCompanyNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyNo").Value)
        strTruckNote = G_objService.SB_MyTrim(rsData.Fields("TruckNote").Value)
        rsData.Close()

        Exit Function
LErrorHandle:
        ' The recordset may still be open if an error happened partway through reading, so it is
        ' closed here. The Nothing test covers an error raised before the query returned.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then
            rsData.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update statement over all 23 data columns. Text values are passed through
    ''' SB_FormatSQLString and wrapped in single quotes, numbers are joined with CStr, and dates are
    ''' written with the yyyy-MM-dd HH:mm:ss pattern. For example, lOrderBillID 15 and lStkGetType
    ''' -1 give OrderBillID =15 and StkGetType =-1.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderStock Set "
        strSQL = strSQL & "OrderBillID =" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "HBillID =" & CStr(lHBillID) & ","
        strSQL = strSQL & "StockCode ='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "StockCompanyNo ='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & "StockDate ='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusStockType =" & CStr(lStatusStockType) & ","
        strSQL = strSQL & "StockNote ='" & G_objService.SB_FormatSQLString(strStockNote) & "',"
        strSQL = strSQL & "BadNote ='" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL = strSQL & "StockOutDate ='" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StockCutDate ='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkGetType =" & CStr(lStkGetType) & ","
        strSQL = strSQL & "StkGetTime ='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "StkGetContactor ='" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
        strSQL = strSQL & "StkGetAddress ='" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
        strSQL = strSQL & "StkGetTel ='" & G_objService.SB_FormatSQLString(strStkGetTel) & "',"
        strSQL = strSQL & "StockSysNote ='" & G_objService.SB_FormatSQLString(strStockSysNote) & "',"
        strSQL = strSQL & "StockResultType =" & CStr(lStockResultType) & ","
        strSQL = strSQL & "StockOptType =" & CStr(lStockOptType) & ","
        strSQL = strSQL & "StockBreakCount =" & CStr(lStockBreakCount) & ","
        strSQL = strSQL & "TruckResultType =" & CStr(lTruckResultType) & ","
        strSQL = strSQL & "TruckOptType =" & CStr(lTruckOptType) & ","
        strSQL = strSQL & "TruckCompanyNo ='" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        ' The last column has no trailing comma, so the Where clause attaches cleanly. A column
        ' added after it must put the comma back here.
        strSQL = strSQL & "TruckNote ='" & G_objService.SB_FormatSQLString(strTruckNote) & "'"
        ' Only the key limits the update. A cleared object with ID -1 would match no row, unless a
        ' row with that key exists.
        strSQL = strSQL & " Where OrderStockID =" & CStr(lOrderStockID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an Insert whose column list and value list must stay in the same order and number, 23
    ''' each. The key column is left out because SaveToDB gets it back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderStock ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "StockCode,"
        strSQL = strSQL & "StockCompanyNo,"
        strSQL = strSQL & "StockDate,"
        strSQL = strSQL & "StatusStockType,"
        strSQL = strSQL & "StockNote,"
        strSQL = strSQL & "BadNote,"
        strSQL = strSQL & "StockOutDate,"
        strSQL = strSQL & "StockCutDate,"
        strSQL = strSQL & "StkGetType,"
        strSQL = strSQL & "StkGetTime,"
        strSQL = strSQL & "StkGetContactor,"
        strSQL = strSQL & "StkGetAddress,"
        strSQL = strSQL & "StkGetTel,"
        strSQL = strSQL & "StockSysNote,"
        strSQL = strSQL & "StockResultType,"
        strSQL = strSQL & "StockOptType,"
        strSQL = strSQL & "StockBreakCount,"
        strSQL = strSQL & "TruckResultType,"
        strSQL = strSQL & "TruckOptType,"
        strSQL = strSQL & "TruckCompanyNo,"
        strSQL = strSQL & "TruckNote"
        ' Values below repeat the quoting and formatting rules of GetUpdateSQL, in the same order
        ' as the column names above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lStatusStockType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL = strSQL & "'" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lStkGetType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockSysNote) & "',"
        strSQL = strSQL & CStr(lStockResultType) & ","
        strSQL = strSQL & CStr(lStockOptType) & ","
        strSQL = strSQL & CStr(lStockBreakCount) & ","
        strSQL = strSQL & CStr(lTruckResultType) & ","
        strSQL = strSQL & CStr(lTruckOptType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Puts every field back to a blank default: integers -1, text empty, dates the day given by
    ''' the string 1900-01-01, which is converted implicitly to Date. The ID becomes -1 and the
    ''' status 0. LoadFromDB and CopyFromDB treat a negative ID as no key.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lOrderStockID = -1
        lOrderBillID = -1
        lHBillID = -1
        strStockCode = ""
        strStockCompanyNo = ""
        dtStockDate = "1900-01-01"
        lStatusStockType = -1
        strStockNote = ""
        strBadNote = ""
        dtStockOutDate = "1900-01-01"
        dtStockCutDate = "1900-01-01"
        lStkGetType = -1
        strStkGetTime = ""
        strStkGetContactor = ""
        strStkGetAddress = ""
        strStkGetTel = ""
        strStockSysNote = ""
        lStockResultType = -1
        lStockOptType = -1
        lStockBreakCount = -1
        lTruckResultType = -1
        lTruckOptType = -1
        strTruckCompanyNo = ""
        strTruckNote = ""
    End Sub

    ''' <summary>
    ''' Sets up a fresh object by calling ClearData, so a new instance and a cleared one look the
    ''' same.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Handles only one transition: syOSFromDB becomes syOSDirty. New and already dirty objects
    ''' keep their status, so one SaveToDB still inserts or updates them. syOSUpdate is also left as
    ''' it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.syOSNew
            Case CalvoBex.SysConst.SysObjStatusConstants.syOSDirty
            Case CalvoBex.SysConst.SysObjStatusConstants.syOSFromDB
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.syOSDirty
            Case CalvoBex.SysConst.SysObjStatusConstants.syOSUpdate
        End Select
    End Sub

    ''' <summary>
    ''' A new instance starts cleared, with ID -1 and status 0, and has no database row until
    ''' SaveToDB inserts one.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
End Class
