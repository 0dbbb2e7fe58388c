Imports ADODB
Imports System.Windows.Forms
Imports CalvoBex
Imports CalvoBex.SysConst
Public Class WMSInventoryItemDtl
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that decides what SaveToDB does: NEW means the next save inserts a row,
    ''' UPDATE means it updates the row by InventoryItemDtlID, and FREE means memory already matches
    ''' the database. The object starts as NEW, and ClearData always puts it back to NEW.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
    ''' <summary>
    ''' Error text collected by the database methods. Each failure appends to the text already here,
    ''' and ClearData does not reset it, so a caller can see messages left over from earlier failed
    ''' calls.
    ''' </summary>
    Private strErrorMsg As String = ""
    
    ''' <summary>
    ''' Record key. ClearData sets it to -1 to mean there is no row yet, and the load, copy and
    ''' delete methods treat any negative value as a missing key.
    ''' </summary>
    Private lInventoryItemDtlID As Integer
    Private lInventoryID As Integer
    Private lInventoryPalletID As Integer
    Private lInventoryPalletDtlID As Integer
    Private lInItemDtlID As Integer
    ''' <summary>
    ''' Both quantities are 0 after ClearData, and the SQL builders write them into the statement as
    ''' bare integers.
    ''' </summary>
    Private lInItemDtlRestQty As Integer
    Private lInItemDtlRealQty As Integer
    Private lCheckFlag As Integer
    ''' <summary>
    ''' Both dates are 1900-01-01 after ClearData. They are saved as text in yyyy-MM-dd HH:mm:ss
    ''' form, so that default reaches the database as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strInItemDtlRealLoctionNo As String
    Private lInItemDtlFromType As Integer
    
    Public Sub New()
        ' Starts every instance in a cleared NEW state, with -1 ids, so that loading or saving has
        ' a known starting point.
        SetDefaultNew()
    End Sub
    
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it is already connected. Every database method in this
        ' class goes through G_objService, so SetService must succeed before they are called.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    
    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns the state directly, without going through ChangeObjStatus, so a caller can
            ' force any state. For example, setting FREE makes the next SaveToDB skip writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    
    '操作错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    
    '编号.
    Public Property InventoryItemDtlID() As Integer
        Get
            InventoryItemDtlID = lInventoryItemDtlID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
            ' the key never marks the object as UPDATE. If an update is pending, SaveToDB uses the
            ' new key in its Where clause.
            lInventoryItemDtlID = Value
        End Set
    End Property
    
    '库存ID
    Public Property InventoryID() As Integer
        Get
            InventoryID = lInventoryID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryID <> Value Then
                lInventoryID = Value
                ' Moves a loaded (FREE) object to UPDATE. Assigning the value it already holds is
                ' caught by the comparison, so the state stays as it is.
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '库存PalletID
    Public Property InventoryPalletID() As Integer
        Get
            InventoryPalletID = lInventoryPalletID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryPalletID <> Value Then
                lInventoryPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '库存PalletDtlID
    Public Property InventoryPalletDtlID() As Integer
        Get
            InventoryPalletDtlID = lInventoryPalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lInventoryPalletDtlID <> Value Then
                lInventoryPalletDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '入库ID
    Public Property InItemDtlID() As Integer
        Get
            InItemDtlID = lInItemDtlID
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlID <> Value Then
                lInItemDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '入库剩余数量
    Public Property InItemDtlRestQty() As Integer
        Get
            InItemDtlRestQty = lInItemDtlRestQty
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlRestQty <> Value Then
                lInItemDtlRestQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '入库实际数量
    Public Property InItemDtlRealQty() As Integer
        Get
            InItemDtlRealQty = lInItemDtlRealQty
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlRealQty <> Value Then
                lInItemDtlRealQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '检查标志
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
    
    '检查时间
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
    
    '检查人
    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field does not mark the object as changed.
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '制作时间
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
    
    '制作人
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
    
    '实际货位编号
    Public Property InItemDtlRealLoctionNo() As String
        Get
            InItemDtlRealLoctionNo = strInItemDtlRealLoctionNo
        End Get
        Set(ByVal Value As String)
            If strInItemDtlRealLoctionNo <> Value Then
                strInItemDtlRealLoctionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '入库明细来源类型
    Public Property InItemDtlFromType() As Integer
        Get
            InItemDtlFromType = lInItemDtlFromType
        End Get
        Set(ByVal Value As Integer)
            If lInItemDtlFromType <> Value Then
                lInItemDtlFromType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    '从数据库装载当前对象数据.
    '返回:0-失败,1-成功
    ' lKey：编号
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        
        Dim bRtn As Boolean
        Dim strSQL As String
        Dim rdoTable As Recordset
        ' With the default -1, the current key is used instead. On a freshly cleared object that
        ' key is also -1, so LoadFromDB() returns False without touching the database or the error
        ' text.
        If lKey < 0 Then
            lKey = lInventoryItemDtlID
        End If
        If lKey < 0 Then
            Return False
        End If
        bRtn = False
        ' Requires G_objService to have been set through SetService; the connection check itself
        ' runs against that service.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lInventoryItemDtlID = lKey
                bRtn = True
            Else
                ' Reached when no row matches or LoadDataFromDB fails. When no runtime error is
                ' pending, ErrorToString adds nothing, so a missing row leaves no message of its
                ' own.
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Reached only on success: the object now mirrors the row, so the next property change
        ' turns it into UPDATE.
        lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_FREE
        LoadFromDB = bRtn
        Exit Function
ErrorHandler: 
        ' On any failure, all fields are wiped and the state returns to NEW, so a failed load
        ' never leaves a half-filled object carrying the old key.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString
        LoadFromDB = False
    End Function
    
    '从数据库装载副本数据,内存有实例则生成副本,内存没有实例则从数据库加载.
    '返回:0-失败,1-成功
    ' lKey：编号
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key rule as LoadFromDB: a negative lKey falls back to the current key, and if that
        ' is also negative the call fails without setting any message.
        If lKey < 0 Then
            lKey = lInventoryItemDtlID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lInventoryItemDtlID And lObjStatus = SysObjStatusConstants.LNS_OBJ_STATUS_FREE Then
            lInventoryItemDtlID = -1
            lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Otherwise the row is loaded and its key dropped. For example, CopyFromDB(42) fills
            ' the fields from row 42, sets the key to -1 and the state to NEW, so the next save
            ' adds a separate row with the same values.
            lInventoryItemDtlID = -1
            lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    
    
    '保存对象到数据库.
    '返回:0-失败,1-成功
    ' 副作用:执行成功后，对象转化为LNS_OBJ_STATUS_FREE状态
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        
        Dim bRtn As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            bRtn = False
            ' The state set by load, copy, ClearData and ChangeObjStatus alone picks the
            ' statement; the fields are not compared with the database.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
                    strSQL = GetInsertSQL
                    ' The insert leaves out InventoryItemDtlID, so the database assigns it and
                    ' DB_GetInsertID returns it. A result of 0 or less is treated as a failure,
                    ' and the key field keeps that value.
                    lInventoryItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInventoryItemDtlID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_FREE
                        bRtn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_UPDATE
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_FREE
                        bRtn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' still reports success.
                Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_FREE
                    bRtn = True
                ' Reached for LNS_OBJ_STATUS_DELETE or any other value; an object in such a state
                ' cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        SaveToDB = bRtn
        Exit Function
ErrorHandler: 
        strErrorMsg = strErrorMsg & ErrorToString
        SaveToDB = False
        
    End Function
    
    '删除数据库记录.
    '返回:0-失败,1-成功
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        
        Dim bRtn As Boolean
        Dim strSQL As String
        ' With the default -1, the row for the current key is deleted. A negative key fails early
        ' with its own message and never reaches the error handler.
        If lKey < 0 Then
            lKey = lInventoryItemDtlID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bRtn = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From WMSInventoryItemDtl Where InventoryItemDtlID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
                bRtn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            bRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Resets every field, the key and the state, even when lKey named a row other than the one
        ' held in memory.
        Call ClearData()
        Delete = bRtn
        Exit Function
ErrorHandler: 
        strErrorMsg = strErrorMsg & ErrorToString
        Delete = False
    End Function
    
    ''' <summary>
    ''' Reads the row with the given key into the fields. It returns False when no row matches,
    ''' without touching any field, or when a runtime error occurs. Clearing after a failure is left
    ''' to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        
        Dim rdoTable As Recordset
        On Error GoTo ErrorHandler
        rdoTable = G_objService.DB_ExecSelectSQL("Select * From WMSInventoryItemDtl" & " Where InventoryItemDtlID = " & lKey, False)
        If rdoTable.EOF Then
            LoadDataFromDB = False
            rdoTable.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Numeric columns pass through SB_MyVal, dates through DB_MyDate and strings through
        ' SB_MyTrim. The key column is read too, and LoadFromDB then sets the key to lKey again.
        lInventoryItemDtlID = G_objService.SB_MyVal(rdoTable.Fields("InventoryItemDtlID").Value)
        lInventoryID = G_objService.SB_MyVal(rdoTable.Fields("InventoryID").Value)
        lInventoryPalletID = G_objService.SB_MyVal(rdoTable.Fields("InventoryPalletID").Value)
        lInventoryPalletDtlID = G_objService.SB_MyVal(rdoTable.Fields("InventoryPalletDtlID").Value)
        lInItemDtlID = G_objService.SB_MyVal(rdoTable.Fields("InItemDtlID").Value)
        lInItemDtlRestQty = G_objService.SB_MyVal(rdoTable.Fields("InItemDtlRestQty").Value)
        lInItemDtlRealQty = G_objService.SB_MyVal(rdoTable.Fields("InItemDtlRealQty").Value)
        lCheckFlag = G_objService.SB_MyVal(rdoTable.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rdoTable.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rdoTable.Fields("CheckPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rdoTable.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdoTable.Fields("MakingPersonNo").Value)
        strInItemDtlRealLoctionNo = G_objService.SB_MyTrim(rdoTable.Fields("InItemDtlRealLoctionNo").Value)
        lInItemDtlFromType = G_objService.SB_MyVal(rdoTable.Fields("InItemDtlFromType").Value)
        rdoTable.Close()
        
        Exit Function
ErrorHandler: 
        strErrorMsg = strErrorMsg & ErrorToString
        LoadDataFromDB = False
        If rdoTable IsNot Nothing AndAlso rdoTable.State <> ObjectStateEnum.adStateClosed Then
            rdoTable.Close()
        End If
    End Function
    
    
    '生成更新字符串.
    '返回:SQL String
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInventoryItemDtl Set "
        strSQL = strSQL & "InventoryID=" & lInventoryID & ","
        strSQL = strSQL & "InventoryPalletID=" & lInventoryPalletID & ","
        strSQL = strSQL & "InventoryPalletDtlID=" & lInventoryPalletDtlID & ","
        strSQL = strSQL & "InItemDtlID=" & lInItemDtlID & ","
        strSQL = strSQL & "InItemDtlRestQty=" & lInItemDtlRestQty & ","
        strSQL = strSQL & "InItemDtlRealQty=" & lInItemDtlRealQty & ","
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        ' Dates are written as quoted yyyy-MM-dd HH:mm:ss text, the same form that GetInsertSQL
        ' uses.
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Strings pass through SB_FormatSQLString inside single quotes, while the integer columns
        ' are concatenated without quotes.
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InItemDtlRealLoctionNo='" & G_objService.SB_FormatSQLString(strInItemDtlRealLoctionNo) & "',"
        strSQL = strSQL & "InItemDtlFromType=" & lInItemDtlFromType & ""
        strSQL = strSQL & " Where InventoryItemDtlID=" & lInventoryItemDtlID
        GetUpdateSQL = strSQL
    End Function
    
    
    '生成插入字符串.
    '返回:SQL String
    Friend Function GetInsertSQL() As String
        ' The column list and the value list are built in the same order and must stay aligned. A
        ' new column has to be added to both lists, and also to GetUpdateSQL, LoadDataFromDB and
        ' ClearData.
        Dim strSQL As String
        strSQL = "Insert Into WMSInventoryItemDtl ("
        strSQL = strSQL & "InventoryID,"
        strSQL = strSQL & "InventoryPalletID,"
        strSQL = strSQL & "InventoryPalletDtlID,"
        strSQL = strSQL & "InItemDtlID,"
        strSQL = strSQL & "InItemDtlRestQty,"
        strSQL = strSQL & "InItemDtlRealQty,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InItemDtlRealLoctionNo,"
        strSQL = strSQL & "InItemDtlFromType"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lInventoryID & ","
        strSQL = strSQL & "" & lInventoryPalletID & ","
        strSQL = strSQL & "" & lInventoryPalletDtlID & ","
        strSQL = strSQL & "" & lInItemDtlID & ","
        strSQL = strSQL & "" & lInItemDtlRestQty & ","
        strSQL = strSQL & "" & lInItemDtlRealQty & ","
        strSQL = strSQL & "" & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDtlRealLoctionNo) & "',"
        strSQL = strSQL & "" & lInItemDtlFromType & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    
    ' 清除数据.
    ' Boolean bCopy
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        
        ' Any cleared object becomes NEW, so a save after a clear inserts a row instead of
        ' updating one.
        lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
        
        ' Ids are set to -1 as the "no record" marker that the key checks test for, while counts,
        ' flags and the source type go to 0.
        lInventoryItemDtlID = -1
        lInventoryID = -1
        lInventoryPalletID = -1
        lInventoryPalletDtlID = -1
        lInItemDtlID = -1
        lInItemDtlRestQty = 0
        lInItemDtlRealQty = 0
        lCheckFlag = 0
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strInItemDtlRealLoctionNo = ""
        lInItemDtlFromType = 0
    End Sub
    
    '设置缺省值
    Private Sub SetDefaultNew()
        
        ' Gives a new instance the same defaults that ClearData applies after a failed load or a
        ' delete.
        ClearData()
    End Sub
    '状态转换,OBJ_STATUS_FREE,转为OBJ_STATUS_UPDATE
    Private Sub ChangeObjStatus()
        ' Only FREE moves to UPDATE. A NEW object stays NEW, so its edits are still saved by an
        ' insert, and UPDATE or DELETE states are left unchanged.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_NEW
            Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_UPDATE
            Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_FREE
                lObjStatus = SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_UPDATE
            Case SysConst.SysObjStatusConstants.LNS_OBJ_STATUS_DELETE
        End Select
    End Sub
End Class
