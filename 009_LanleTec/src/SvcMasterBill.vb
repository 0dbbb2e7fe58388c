' Holds one row of the SvcMasterBill table in private fields and moves it between memory and the
' database through the G_objService connection that SetService assigns, so SetService must succeed
' before any load, save or delete. Behaviour is driven by lObjStatus: ClearData sets New, a
' successful load sets View, and any setter that changes a value turns View into Edit through
' ChangeObjStatus. SaveToDB then issues an INSERT for New or an UPDATE for Edit and returns to
' View; Delete ends in a blank New object. CopyFromDB loads a row, then drops its key and sets
' New, so the next save inserts a duplicate. Failures return False and leave a message in
' ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcMasterBill
    Inherits CalvoBex.SysBaseCargo
    '------------------------------------------------------------------------------------------------------------------------
    '仓库操作中所使用的单证主头数据属性的定义及其基础操作
    '------------------------------------------------------------------------------------------------------------------------
    Private lObjStatus As SysObjStatusConstants     '该信息结构所处的状态
    ''' <summary>
    ''' Written only on failure paths and never reset by a success, so read it only right after a
    ''' call that returned False.
    ''' </summary>
    Private strErrorMsg As String                   '操作错误时所提示的错误信息
    '具有实际意义并且需要保存到数据表的数据内容
    Private lMasterBillID As Integer
    Private strMasterFlowCode As String
    Private strMasterCode As String
    Private lMasterType As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lMstCustomerID As Integer
    Private lMasterQtyID As Integer
    Private lMasterVslvoyID As Integer
    Private lMasterStatus As Integer
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private strMasterNote As String
    Private lMasterInnerType As Integer
    Private lMasterOperateType As Integer
    Private lMstCheckFlag As Integer
    Private dtMstCheckDate As Date
    Private strMstCheckPersonNo As String
    ''' <summary>
    ''' Starts every object blank and in New state, so saving a fresh object inserts rather than
    ''' updates.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    '设置信息主体数据所直接联系的数据库服务器对象
    '输入参数:    objSvc  已经成功初始化的数据库服务器的对象
    '返 回 值:          是否设置成功
    '------------------------------------------------------------------------------------------------------------------------
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '------------------------------------------------------------------------------------------------------------------------
    '信息主体部分的各种属性内容
    '        包括：是否改变标志和错误信息属性，      用于记录是否发生数据变动
    '              主键值属性，                      与数据表内容中的主键相关联，唯一标识性
    '              业务属性，                      需要保存到数据表中的数据内容
    '------------------------------------------------------------------------------------------------------------------------
    '当前信息体所处的状态，获取后可以知道是新增、编辑、还是删除状态；
    '设置后可以强制修改当前对象的状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As SysObjStatusConstants)
            ' Replaces the status with no checks. Forcing View makes SaveToDB skip the database,
            ' and forcing New on a loaded row makes it insert a second copy.
            If (lObjStatus <> lStatus) Then
                lObjStatus = lStatus
            End If
        End Set
    End Property
    '当前信息体操作的输出错误信息，可在发生错误后获取相关的错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters this does not call ChangeObjStatus. Assigning a key alone therefore
    ''' never marks the object as edited, and it does set the default key used by LoadFromDB,
    ''' CopyFromDB and Delete.
    ''' </summary>
    Public Property MasterBillID() As Integer
        '该属性的备注：单证内码
        Get
            MasterBillID = lMasterBillID
        End Get
        Set(ByVal lVal As Integer)
            lMasterBillID = lVal
        End Set
    End Property
    Public Property MasterFlowCode() As String
        '该属性的备注：执行到的单证流程编码
        Get
            MasterFlowCode = strMasterFlowCode
        End Get
        Set(ByVal strVal As String)
            ' Each business setter follows this pattern: it compares first, so assigning the value
            ' already held leaves a View object in View and SaveToDB sends no UPDATE.
            If (strMasterFlowCode <> strVal) Then
                strMasterFlowCode = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterCode() As String
        '该属性的备注：单证单号
        Get
            MasterCode = strMasterCode
        End Get
        Set(ByVal strVal As String)
            If (strMasterCode <> strVal) Then
                strMasterCode = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterType() As Integer
        '该属性的备注：单证类型：DBCT――缺陷整改
        Get
            MasterType = lMasterType
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterType <> lVal) Then
                lMasterType = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date setters compare full date and time values, so a change of seconds alone still counts as
    ''' an edit.
    ''' </summary>
    Public Property MakingDate() As Date
        '该属性的备注：制单时间
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal dtVal As Date)
            If (dtMakingDate <> dtVal) Then
                dtMakingDate = dtVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        '该属性的备注：制单人
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strVal As String)
            If (strMakingPersonNo <> strVal) Then
                strMakingPersonNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MstCustomerID() As Integer
        '该属性的备注：货主id
        Get
            MstCustomerID = lMstCustomerID
        End Get
        Set(ByVal lVal As Integer)
            If (lMstCustomerID <> lVal) Then
                lMstCustomerID = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterQtyID() As Integer
        '该属性的备注：单证数量内码
        Get
            MasterQtyID = lMasterQtyID
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterQtyID <> lVal) Then
                lMasterQtyID = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterVslvoyID() As Integer
        '该属性的备注：船航次信息:SvcVSLVOY表主键
        Get
            MasterVslvoyID = lMasterVslvoyID
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterVslvoyID <> lVal) Then
                lMasterVslvoyID = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterStatus() As Integer
        '该属性的备注：单证状态：是否完成
        Get
            MasterStatus = lMasterStatus
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterStatus <> lVal) Then
                lMasterStatus = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        '该属性的备注：部门
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal strVal As String)
            If (strDepartmentNo <> strVal) Then
                strDepartmentNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        '该属性的备注：科室
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal strVal As String)
            If (strSectionNo <> strVal) Then
                strSectionNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterNote() As String
        '该属性的备注：备注
        Get
            MasterNote = strMasterNote
        End Get
        Set(ByVal strVal As String)
            If (strMasterNote <> strVal) Then
                strMasterNote = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterInnerType() As Integer
        '该属性的备注：单证内部类型：由系统控制
        Get
            MasterInnerType = lMasterInnerType
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterInnerType <> lVal) Then
                lMasterInnerType = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MasterOperateType() As Integer
        '该属性的备注：单证操作类型：进场、出仓
        Get
            MasterOperateType = lMasterOperateType
        End Get
        Set(ByVal lVal As Integer)
            If (lMasterOperateType <> lVal) Then
                lMasterOperateType = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Values 0, 1 and 2 are only documented; the setter accepts any integer and writes it through
    ''' unchanged.
    ''' </summary>
    Public Property MstCheckFlag() As Integer
        '该属性的备注：审批标志：0未审批；1已审批；2审批未通过
        Get
            MstCheckFlag = lMstCheckFlag
        End Get
        Set(ByVal lVal As Integer)
            If (lMstCheckFlag <> lVal) Then
                lMstCheckFlag = lVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MstCheckDate() As Date
        '该属性的备注：审批时间
        Get
            MstCheckDate = dtMstCheckDate
        End Get
        Set(ByVal dtVal As Date)
            If (dtMstCheckDate <> dtVal) Then
                dtMstCheckDate = dtVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MstCheckPersonNo() As String
        '该属性的备注：审批人
        Get
            MstCheckPersonNo = strMstCheckPersonNo
        End Get
        Set(ByVal strVal As String)
            If (strMstCheckPersonNo <> strVal) Then
                strMstCheckPersonNo = strVal
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '------------------------------------------------------------------------------------------------------------------------
    '信息体的基础方法处理部分
    '        包括：数据装载，从数据库将数据装载到内存成员
    '              数据拷贝，内置关于主键的唯一性操作，避免主键的重复赋值
    '              数据更新，包括插入、更新和删除    SaveToDB，Delete
    '              与数据库表结构相关的操作函数，获取更新的SQL语句
    '              初始化函数
    '------------------------------------------------------------------------------------------------------------------------
    '按照主键提取数据，lKey值小于0时，读取默认主键值的记录信息
    Public Function LoadFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        '输入参数：lKey  用于查找符合条件的记录集，当lKey小于0时，读取默认主键值的记录信息
        If (lKey < 0) Then lKey = lMasterBillID
        ' Both the argument and the stored key are negative here, as on a fresh object whose key
        ' is still -1, so there is nothing to read.
        If (lKey < 0) Then
            LoadFromDB = False
            Exit Function
        End If
        ' A successful load sets status to View. A SaveToDB straight after loading therefore
        ' issues no UPDATE unless a field was changed.
        If (LoadDataFromDB(lKey) = True) Then
            ' The key is stored only after the read succeeds, because LoadDataFromDB fills every
            ' field except the key.
            lMasterBillID = lKey
            lObjStatus = SysObjStatusConstants.SysOS_View
            LoadFromDB = True
        Else
            Call ClearData(False)           '数据读取失败，则清空数据，避免对象里包括部分旧数据
            LoadFromDB = False
        End If
    End Function
    '按照主键复制数据，为新增记录提供方便
    '                 应用过程是：复制数据 -》 改变需要变化的字段内容 -》 更新数据库，这样可以减少很多数据定义的工作
    Public Function CopyFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        '输入参数：lKey  用于读取源数据的查找主键，当lKey小于0时，读取默认主键值的记录信息
        If (lKey < 0) Then lKey = lMasterBillID
        If (lKey < 0) Then
            CopyFromDB = False
            Exit Function
        End If
        '一定要判断是否读取成功了，因为默认主键值的记录信息读取可能失败！！！
        If (lKey = lMasterBillID) And (lObjStatus = SysObjStatusConstants.SysOS_View) Then
            lMasterBillID = -1
            lObjStatus = SysObjStatusConstants.SysOS_New         '对象已经是该记录的浏览状态，不需重新读取，直接改为新建状态
            CopyFromDB = True
            Exit Function
        End If
        ' On failure LoadFromDB has already cleared the object, so the caller gets a blank New
        ' object rather than half-copied data.
        If (LoadFromDB(lKey) = True) Then
            '数据读取成功后，接下来的处理就是把状态修改为新建，记得需要把改状态下需要清空的属性清空！
            lMasterBillID = -1
            lObjStatus = SysObjStatusConstants.SysOS_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '内存中的数据保存入数据库
    '    数据状态处理：非编辑、新增或浏览状态下都属于非法的更新失败
    Public Function SaveToDB() As Boolean
        Dim strExec As String = String.Empty
        Try
            Select Case lObjStatus
                '状态为新增时，使用插入语句
                Case SysObjStatusConstants.SysOS_New
                    strExec = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, which replaces the
                    ' key field even when the insert fails. A result of 0 or less is treated as
                    ' failure and the status stays New.
                    lMasterBillID = G_objService.DB_GetInsertID(strExec, False)
                    If (lMasterBillID > 0) Then
                        lObjStatus = SysObjStatusConstants.SysOS_View     '修改状态成功后将状态设置回浏览状态
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                    '状态为编辑时，使用简单的更新语句，不加入锁状态
                Case SysObjStatusConstants.SysOS_Edit
                    ' The UPDATE rewrites every column of the row whose key is lMasterBillID,
                    ' whichever fields changed. A failed update leaves the status at Edit so the
                    ' save can be retried.
                    strExec = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strExec, False) = True) Then
                        lObjStatus = SysObjStatusConstants.SysOS_View     '修改状态成功后将状态设置回浏览状态
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                ' View means no setter changed a value since the last load or save, so no SQL is
                ' run and the save counts as a success.
                Case SysObjStatusConstants.SysOS_View
                    SaveToDB = True
                    Exit Function
                ' Reached for SysOS_Del or any other status set through ObjStatus. No SQL is run.
                Case Else
                    '没有使用语言库
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function
    '按照主键值删除，删除数据信息
    Public Function Delete(Optional ByVal lKey As Integer = (-1)) As Boolean
        Dim strExec As String = String.Empty
        ' Same key rule as LoadFromDB: the argument wins, otherwise the stored key is used, and a
        ' negative result stops with an error message.
        If (lKey < 0) Then lKey = lMasterBillID
        If (lKey < 0) Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Exit Function
        End If
        '为了实现审计日志功能，必须先看一下要删的数据先！
        If (LoadDataFromDB(lKey) = False) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        lMasterBillID = lKey
        ' The key is an Integer, so concatenating it yields a plain number in the WHERE clause.
        strExec = "Delete From SvcMasterBill Where MasterBillID= " & lKey
        Try
            If (G_objService.DB_ExecUpdateSQL(strExec, False) = True) Then
                lObjStatus = SysObjStatusConstants.SysOS_New       '删除成功后将状态设置为新建状态
                ' ClearData resets all fields, sets the key to -1 and the status to New, leaving
                ' the object ready to build a new record.
                Call ClearData()                                 '清空信息实体
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Delete = False
        End Try
    End Function
    ''' <summary>
    ''' Shared reader for LoadFromDB and Delete. It fills the fields from the first matching row but
    ''' does not set the key or the status, which each caller handles.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '数据操作所需的逻辑变量放在下面
        Dim tblView As DataTable
        Try
            tblView = G_objService.DB_ExecSelectSQLTable("Select * From SvcMasterBill Where MasterBillID= " & lKey, False)
            ' A Nothing table and an empty table both return False before any field is touched, so
            ' the old values stay until the caller clears them.
            If (tblView Is Nothing) Then
                LoadDataFromDB = False
                Exit Function
            End If
            '数据的读取可能读取到零条记录上！
            If (tblView.Rows.Count = 0) Then
                LoadDataFromDB = False
                Exit Function
            End If
            ' Fields are assigned directly rather than through the property setters, so reading a
            ' row never triggers ChangeObjStatus.
            strMasterFlowCode = G_objService.SB_MyTrim(tblView.Rows(0)("MasterFlowCode"))
            strMasterCode = G_objService.SB_MyTrim(tblView.Rows(0)("MasterCode"))
            lMasterType = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterType")))
            dtMakingDate = G_objService.DB_MyDate(tblView.Rows(0)("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(tblView.Rows(0)("MakingPersonNo"))
            lMstCustomerID = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MstCustomerID")))
            lMasterQtyID = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterQtyID")))
            lMasterVslvoyID = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterVslvoyID")))
            lMasterStatus = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterStatus")))
            strDepartmentNo = G_objService.SB_MyTrim(tblView.Rows(0)("DepartmentNo"))
            strSectionNo = G_objService.SB_MyTrim(tblView.Rows(0)("SectionNo"))
            strMasterNote = G_objService.SB_MyTrim(tblView.Rows(0)("MasterNote"))
            lMasterInnerType = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterInnerType")))
            lMasterOperateType = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MasterOperateType")))
            lMstCheckFlag = CInt(G_objService.SB_MyVal(tblView.Rows(0)("MstCheckFlag")))
            dtMstCheckDate = G_objService.DB_MyDate(tblView.Rows(0)("MstCheckDate"))
            strMstCheckPersonNo = G_objService.SB_MyTrim(tblView.Rows(0)("MstCheckPersonNo"))
            LoadDataFromDB = True
        Catch ex As Exception
            ' Exceptions here go to Sys_WriteDebug and not to strErrorMsg, so Delete reports its
            ' own fixed message instead.
            Call G_objService.Sys_WriteDebug("SvcMasterBill.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try
    End Function
    '获得更新语句，为了以后数据库表结构发生变化方便修改
    '    后判断是为了拼接语句时节省一次右边多余逗号的处理，比较麻烦，所以先判断在处理好些！
    Public Function GetUpdateSQL() As String
        ' Builds the UPDATE by plain concatenation. String fields pass through SB_FormatSQLString
        ' inside quotes, and integers are written unquoted.
        Dim strCriteria As String = "Update SvcMasterBill Set "
        strCriteria = strCriteria & "MasterFlowCode ='" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
        strCriteria = strCriteria & "MasterCode ='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        strCriteria = strCriteria & "MasterType =" & lMasterType & ","
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form; the 1900-01-01 default set
        ' by ClearData becomes '1900-01-01 00:00:00'.
        strCriteria = strCriteria & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strCriteria = strCriteria & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strCriteria = strCriteria & "MstCustomerID =" & lMstCustomerID & ","
        strCriteria = strCriteria & "MasterQtyID =" & lMasterQtyID & ","
        strCriteria = strCriteria & "MasterVslvoyID =" & lMasterVslvoyID & ","
        strCriteria = strCriteria & "MasterStatus =" & lMasterStatus & ","
        strCriteria = strCriteria & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strCriteria = strCriteria & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strCriteria = strCriteria & "MasterNote ='" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
        strCriteria = strCriteria & "MasterInnerType =" & lMasterInnerType & ","
        strCriteria = strCriteria & "MasterOperateType =" & lMasterOperateType & ","
        strCriteria = strCriteria & "MstCheckFlag =" & lMstCheckFlag & ","
        strCriteria = strCriteria & "MstCheckDate ='" & Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last assignment has no trailing comma, so a new column must go before it, or the
        ' comma must move, to keep the statement valid.
        strCriteria = strCriteria & "MstCheckPersonNo ='" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"
        ' The WHERE clause uses the key held in memory, so the object must have been loaded, or
        ' its key set, before an Edit save.
        strCriteria = strCriteria & " Where MasterBillID =" & lMasterBillID
        GetUpdateSQL = strCriteria
    End Function
    Public Function GetInsertSQL() As String
        ' MasterBillID is left out of the column list because SaveToDB takes the new key from
        ' DB_GetInsertID.
        Dim strCriteria As String = "Insert Into SvcMasterBill ("
        strCriteria = strCriteria & "MasterFlowCode,"
        strCriteria = strCriteria & "MasterCode,"
        strCriteria = strCriteria & "MasterType,"
        strCriteria = strCriteria & "MakingDate,"
        strCriteria = strCriteria & "MakingPersonNo,"
        strCriteria = strCriteria & "MstCustomerID,"
        strCriteria = strCriteria & "MasterQtyID,"
        strCriteria = strCriteria & "MasterVslvoyID,"
        strCriteria = strCriteria & "MasterStatus,"
        strCriteria = strCriteria & "DepartmentNo,"
        strCriteria = strCriteria & "SectionNo,"
        strCriteria = strCriteria & "MasterNote,"
        strCriteria = strCriteria & "MasterInnerType,"
        strCriteria = strCriteria & "MasterOperateType,"
        strCriteria = strCriteria & "MstCheckFlag,"
        strCriteria = strCriteria & "MstCheckDate,"
        strCriteria = strCriteria & "MstCheckPersonNo"
        strCriteria = strCriteria & ") Values("
        ' The 17 values must stay in the same order as the 17 column names above. Adding a column
        ' means adding both a name and a value in matching positions.
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        ' Integer fields are appended without quotes. Text and date values are quoted in the same
        ' way as in GetUpdateSQL.
        strCriteria = strCriteria & lMasterType & ","
        strCriteria = strCriteria & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strCriteria = strCriteria & lMstCustomerID & ","
        strCriteria = strCriteria & lMasterQtyID & ","
        strCriteria = strCriteria & lMasterVslvoyID & ","
        strCriteria = strCriteria & lMasterStatus & ","
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
        strCriteria = strCriteria & lMasterInnerType & ","
        strCriteria = strCriteria & lMasterOperateType & ","
        strCriteria = strCriteria & lMstCheckFlag & ","
        strCriteria = strCriteria & "'" & Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strCriteria = strCriteria & "'" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"
        strCriteria = strCriteria & ")"
        GetInsertSQL = strCriteria
    End Function
    '初始化函数，已设定隐含的初始化设定，特殊需要的可以单独调用
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to New means a later SaveToDB inserts, even if this object was loaded from a
        ' row before.
        lObjStatus = SysObjStatusConstants.SysOS_New
        '不赋最小值是为了保留序列号的功能
        lMasterBillID = -1
        '其它业务数值的初始化如下
        strMasterFlowCode = ""
        strMasterCode = ""
        lMasterType = 0
        ' 1900-01-01 stands for an unset date and is saved as is by GetInsertSQL if no date is
        ' assigned.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        ' The three reference IDs start at -1 while the type, status and flag fields start at 0.
        lMstCustomerID = -1
        lMasterQtyID = -1
        lMasterVslvoyID = -1
        lMasterStatus = 0
        strDepartmentNo = ""
        strSectionNo = ""
        strMasterNote = ""
        lMasterInnerType = 0
        lMasterOperateType = 0
        lMstCheckFlag = 0
        dtMstCheckDate = CDate("1900-01-01")
        strMstCheckPersonNo = ""
    End Sub
    '初始化对象信息及相关的初始化设置
    Private Sub SetDefaultNew()
        '其它对象的复位需要在下面添加,数据缓冲记录集不需要初始化
        '下面调用的是类文件的默认初始化函数，可以避免主键的重复值设置错位导致的问题
        Call ClearData(False)
    End Sub
    '状态调整函数，主要是对于不同状态下数据状态进行维护，避免由于对象使用的不谨慎导致的小问题
    Private Sub ChangeObjStatus()
        ' Only View changes: it becomes Edit so SaveToDB will update. New stays New so an unsaved
        ' record is still inserted, and Edit stays Edit.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysOS_New
                '在新建状态下通常不需要调整，调整只影响插入或新增的逻辑
            Case SysObjStatusConstants.SysOS_Edit
            Case SysObjStatusConstants.SysOS_View
                lObjStatus = SysObjStatusConstants.SysOS_Edit
            ' A Del status is left as it is, so a later SaveToDB falls into the state-error
            ' branch.
            Case SysObjStatusConstants.SysOS_Del
        End Select
    End Sub
End Class
