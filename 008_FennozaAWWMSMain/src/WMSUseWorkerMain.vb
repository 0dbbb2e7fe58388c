Imports ADODB
Imports CalvoBex

''' <summary>
''' Holds one row of the WMSUseWorkerMain table in private fields, exposes each column as a
''' property, and moves the row to and from the database through G_objService, which SetService must
''' assign before any load, save or delete. An object status drives persistence: property setters
''' turn a loaded record into a modified one through ChangeObjStatus, SaveToDB picks insert, update
''' or nothing from that status, and a successful load or save returns it to normal. CopyFromDB
''' loads a row and then detaches it as a new record, so the next save inserts another row. Load,
''' save and delete failures come back as False, with text appended to ErrorMessage.
''' </summary>
Public Class WMSUseWorkerMain
    Inherits SysBaseCargo   '标准的数据实现的基础类

    ''' <summary>
    ''' Starts as osNew, and ClearData, CopyFromDB and Delete set it back to osNew. SaveToDB treats
    ''' any value other than new, modified or normal as an error, so osDelete can never be saved.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.osNew '本类对象状态
    ''' <summary>
    ''' Error paths append to this text instead of replacing it, and no method here clears it, so it
    ''' can still hold messages from earlier failures.
    ''' </summary>
    Private strErrorMsg As String = "" '子类特殊的错误信息记录
    
    'UseWorkerMain表的字段属性
    Private lWorkerMainID As Integer
    ''' <summary>
    ''' Defaults come from ClearData: -1 for the key and integer codes, 0 for the count, empty
    ''' strings, and 1900-01-01 for the date.
    ''' </summary>
    Private cWorkerMainCount As Decimal
    Private lDistributeType As Integer
    Private lJobUnitType As Integer
    Private strWorkerGrpNo As String
    Private lOperateType As Integer
    Private strUseWorkerMainFlowNo As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    
    Public Sub New() '构造时设置默认属性
        MyBase.New() '调用父类
        SetDefaultNew()
    End Sub
    
    ''' <summary>
    ''' If objSvc reports no connection, this returns False and leaves G_objService unchanged. The
    ''' load, save and delete methods all call G_objService, so this must succeed first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean '初始调用，设置全局服务器变量
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysConst.SysObjStatusConstants)
            ' Writes the status with no transition checks, so a caller can force osModified or
            ' osNormal and steer what SaveToDB does.
            If lObjStatus <> lValue Then lObjStatus = lValue
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg '返回错误信息
        End Get
    End Property

    Public Property WorkerMainID() As Integer
        Get
            Return lWorkerMainID
        End Get
        Set(ByVal lValue As Integer)
            ' Unlike the other setters, this one never calls ChangeObjStatus. Setting an ID on a
            ' new object and then calling LoadFromDB() with no argument loads that row, and
            ' changing the ID alone never triggers an update.
            lWorkerMainID = lValue '按SysDataType.Integer处理
            '主键变化时不必改变状态
        End Set
    End Property

    Public Property WorkerMainCount() As Decimal
        Get
            Return cWorkerMainCount
        End Get
        Set(ByVal cValue As Decimal)
            ' Only a real change marks the record. If a loaded count of 5 is set to 5 again, the
            ' status stays osNormal and SaveToDB writes nothing; setting it to 6 makes it
            ' osModified.
            If cWorkerMainCount <> cValue Then
                cWorkerMainCount = cValue '按SysDataType.Decimal处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DistributeType() As Integer
        Get
            Return lDistributeType
        End Get
        Set(ByVal lValue As Integer)
            If lDistributeType <> lValue Then
                lDistributeType = lValue '按SysDataType.Integer处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JobUnitType() As Integer
        Get
            Return lJobUnitType
        End Get
        Set(ByVal lValue As Integer)
            If lJobUnitType <> lValue Then
                lJobUnitType = lValue '按SysDataType.Integer处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerGrpNo() As String
        Get
            Return strWorkerGrpNo
        End Get
        Set(ByVal strValue As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over an
            ' empty value does not count as a change.
            If strWorkerGrpNo <> strValue Then
                strWorkerGrpNo = strValue '按SysDataType.Text处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateType() As Integer
        Get
            Return lOperateType
        End Get
        Set(ByVal lValue As Integer)
            If lOperateType <> lValue Then
                lOperateType = lValue '按SysDataType.Integer处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseWorkerMainFlowNo() As String
        Get
            Return strUseWorkerMainFlowNo
        End Get
        Set(ByVal strValue As String)
            If strUseWorkerMainFlowNo <> strValue Then
                strUseWorkerMainFlowNo = strValue '按SysDataType.Text处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal strValue As String)
            If strMakingPersonNo <> strValue Then
                strMakingPersonNo = strValue '按SysDataType.Text处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal dtValue As Date)
            If dtMakingDate <> dtValue Then
                dtMakingDate = dtValue '按SysDataType.Date处理
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative key falls back to the current ID; if that is also negative, as after ClearData,
    ''' this returns False without touching the fields or ErrorMessage. Any failure jumps to L1,
    ''' which discards whatever was partly loaded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1 '有错则用自定义函数处理
        If lKey < 0 Then lKey = lWorkerMainID '读取主键值
        If lKey < 0 Then Return False
        '未保存的修改全部放弃
        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lWorkerMainID = lKey
                bResult = True
            Else
                ' LoadDataFromDB returns False both when no row matches and when it hits a runtime
                ' error. Both cases end in L1.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status becomes osNormal only after every field has loaded, so setters made after
        ' this point mark the record modified.
        lObjStatus = SysConst.SysObjStatusConstants.osNormal
        Return bResult
L1: '出错处理
        ' ClearData also sets the status to osNew and the ID to -1, so a failed load always leaves
        ' a blank new record.
        ClearData(False) '重新设置默认值
        strErrorMsg = strErrorMsg & ErrorToString() '增加错误信息
        Return False
    End Function

    ''' <summary>
    ''' If the key equals the current ID and the record is in normal state, this runs no query: it
    ''' keeps the values, resets the ID to -1 and marks the record new. For example, with row 12
    ''' loaded, CopyFromDB(12) returns True at once, while CopyFromDB(15) loads row 15 and then resets
    ''' the ID to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '可能不按主键复制，所以直接调用LoadFromDB,在LoadFromDB中赋主键值
        Dim bRet As Boolean = (lKey < 0)
        If bRet Then lKey = lWorkerMainID
        bRet = (lKey < 0)
        If bRet Then Return False
        bRet = (lKey = lWorkerMainID And lObjStatus = SysConst.SysObjStatusConstants.osNormal)
        If bRet Then
            lWorkerMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.osNew
            Return True
        End If
        '未保存的修更全部放弃
        bRet = LoadFromDB(lKey)
        If bRet Then
            ' LoadFromDB has just stored the source key. Clearing it to -1 means SaveToDB's insert
            ' branch gives the copy its own ID.
            lWorkerMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.osNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On failure the status is left as it was, so a later call retries the same insert or update.
    ''' Only the osNew branch changes the ID.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1 '有错则用自定义函数处理
        Dim bResult As Boolean
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.osNew
                    Dim strSQL1 As String = GetInsertSQL()
                    ' The ID returned by the database replaces lWorkerMainID at once. A value of
                    ' zero or less is treated as failure, but it still stays in the field.
                    lWorkerMainID = G_objService.DB_GetInsertID(strSQL1, False)
                    If lWorkerMainID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.osNormal '恢复正常状态
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.osModified
                    ' The update's WHERE clause uses lWorkerMainID, so it changes the row this
                    ' object was loaded from or inserted as.
                    Dim strSQL2 As String = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL2, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.osNormal '恢复正常状态
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.osNormal
                    bResult = True '正常状态不必保存
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bResult
L1: '出错处理
        strErrorMsg = strErrorMsg & ErrorToString() '增加错误信息
        Return False
    End Function

    ''' <summary>
    ''' A negative key falls back to the current ID, and with neither set, this returns False with a
    ''' message. On success the object is always cleared, even when lKey named another row: with row
    ''' 12 loaded, Delete(15) removes row 15 and also blanks this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1 '有错则用自定义函数处理
        If lKey < 0 Then lKey = lWorkerMainID '读取主键值
        If lKey < 0 Then
            Dim bolRetC As Boolean = False
            strErrorMsg = "请输入编号!"
            Return bolRetC
        End If
        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String = "Delete From WMSUseWorkerMain Where WorkerMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.osNew
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Resets the object to a new record with ID -1, so a later SaveToDB inserts rather than
        ' updates the deleted row.
        ClearData(False) '重新设置默认值
        Return bResult
L1: '出错处理
        strErrorMsg = strErrorMsg & ErrorToString() '增加错误信息
        Return False
    End Function

    ''' <summary>
    ''' Only the first row of the result is read. Fields are assigned one at a time, so an error
    ''' partway through leaves some fields overwritten until LoadFromDB's error path clears them
    ''' all.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0 '有错则用自定义函数处理
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From WMSUseWorkerMain Where WorkerMainID = " & lKey, False)
        If rsData.EOF Then
            rsData.Close()
            Return False
        End If
        lWorkerMainID = CInt(G_objService.SB_MyVal(rsData.Fields("WorkerMainID").Value))
        cWorkerMainCount = CDec(G_objService.SB_MyVal(rsData.Fields("WorkerMainCount").Value))
        lDistributeType = CInt(G_objService.SB_MyVal(rsData.Fields("DistributeType").Value))
        lJobUnitType = CInt(G_objService.SB_MyVal(rsData.Fields("JobUnitType").Value))
        strWorkerGrpNo = G_objService.SB_MyTrim(rsData.Fields("WorkerGrpNo").Value)
        lOperateType = CInt(G_objService.SB_MyVal(rsData.Fields("OperateType").Value))
        strUseWorkerMainFlowNo = G_objService.SB_MyTrim(rsData.Fields("UseWorkerMainFlowNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        rsData.Close()
        Return True
L0: '出错处理
        strErrorMsg = strErrorMsg & ErrorToString() '增加错误信息
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function
    
    ''' <summary>
    ''' Text columns go through SB_FormatSQLString inside single quotes, numbers are concatenated
    ''' directly, and the date is written as 'yyyy-MM-dd HH:mm:ss'. For example, count 3, group G1
    ''' and ID 12 give "Update WMSUseWorkerMain Set WorkerMainCount=3,…,WorkerGrpNo='G1',… Where
    ''' WorkerMainID=12".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String = "Update WMSUseWorkerMain Set "
        strSQL = strSQL & "WorkerMainCount=" & cWorkerMainCount & ","
        strSQL = strSQL & "DistributeType=" & lDistributeType & ","
        strSQL = strSQL & "JobUnitType=" & lJobUnitType & ","
        strSQL = strSQL & "WorkerGrpNo='" & G_objService.SB_FormatSQLString(strWorkerGrpNo) & "',"
        strSQL = strSQL & "OperateType=" & lOperateType & ","
        strSQL = strSQL & "UseWorkerMainFlowNo='" & G_objService.SB_FormatSQLString(strUseWorkerMainFlowNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where WorkerMainID=" & lWorkerMainID
        Return strSQL
    End Function

    ''' <summary>
    ''' WorkerMainID is left out, so the database assigns the key that DB_GetInsertID returns. The
    ''' value list follows the same column order as the field list.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into WMSUseWorkerMain ("
        strSQL = strSQL & "WorkerMainCount,"
        strSQL = strSQL & "DistributeType,"
        strSQL = strSQL & "JobUnitType,"
        strSQL = strSQL & "WorkerGrpNo,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "UseWorkerMainFlowNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & cWorkerMainCount & ","
        strSQL = strSQL & lDistributeType & ","
        strSQL = strSQL & lJobUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGrpNo) & "',"
        strSQL = strSQL & lOperateType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUseWorkerMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the status and every field, including the key, so the object looks exactly like a
    ''' freshly constructed one.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.osNew
        lWorkerMainID = -1
        ' Assigning Nothing to a Decimal gives 0.
        cWorkerMainCount = Nothing
        lDistributeType = -1
        lJobUnitType = -1
        strWorkerGrpNo = ""
        lOperateType = -1
        strUseWorkerMainFlowNo = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
    End Sub

    '仅在类初始建立时获取默认初始值，与ClearData不同
    Private Sub SetDefaultNew() '创建新的实例时设置的默认值，放在New函数中处理
        ' Builds new instances through ClearData, so a new object and a cleared one start from the
        ' same values.
        ClearData(False)
        '按默认的创建不取数据库的值
    End Sub

    ''' <summary>
    ''' Only osNormal moves to osModified. A new record stays osNew, so edits before its first save
    ''' still end in an insert, and modified or deleted states stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.osNew
                Exit Sub
            Case SysConst.SysObjStatusConstants.osModified
                Exit Sub
            Case SysConst.SysObjStatusConstants.osNormal
                lObjStatus = SysConst.SysObjStatusConstants.osModified
            Case SysConst.SysObjStatusConstants.osDelete
                Exit Sub
        End Select
    End Sub

End Class
