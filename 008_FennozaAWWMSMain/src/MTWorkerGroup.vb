' Holds one row of the MTWorkerGroup table in memory and moves it to and from the database through
' the shared G_objService. The caller assigns a connected service with SetService, then calls
' LoadFromDB or CopyFromDB to fill the fields. Property setters move a loaded object from Saved to
' Update through ChangeObjStatus. SaveToDB then chooses INSERT or UPDATE from that status, and
' Delete removes the row and clears the object. Failures are reported by returning False and
' leaving text in ErrorMessage; these methods do not raise errors to the caller.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
'班组 对象
Public Class MTWorkerGroup
	Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Update updates, Saved writes nothing, and any other value is
    ''' reported as an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing methods append to this text and ClearData does not reset it, so text from an earlier
    ''' failure can stay in front of a later one.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' This primary key is also the Where value in every statement this class builds.
    ''' </summary>
    Private strWorkerGroupNo As String
    Private strWorkerGroupNameC As String
    Private strRemberCode As String
    Private strWorkerGroupNameE As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strDepartmentNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' Set to 1900-01-01 by ClearData, so an object that was never loaded still produces a valid
    ''' date literal in SQL.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' If this is empty when a new record is saved, SaveToDB fills it from system parameter 106.
    ''' </summary>
    Private strClassNo As String

    '*****************************导出部分*******************************************
    Public Sub New()
        ' Starts every instance in the New state with empty fields, so a first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '设置系统服务
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service that is not connected is refused, and any previously set service stays in
        ' place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '设置对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' Writes the status directly and skips ChangeObjStatus, so callers can force any
            ' state, including one SaveToDB will reject.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    '获取错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '班组编号
    Public Property WorkerGroupNo() As String
        Get
            Return strWorkerGroupNo
        End Get
        Set(ByVal value As String)
            ' This setter does not call ChangeObjStatus. Changing only the key of a Saved object
            ' leaves it Saved, so SaveToDB writes nothing. On an Update object, the new key
            ' becomes the Where target instead of the row that was loaded.
            strWorkerGroupNo = value
        End Set
    End Property

    '中文名称
    Public Property WorkerGroupNameC() As String
        Get
            Return strWorkerGroupNameC
        End Get
        Set(ByVal value As String)
            ' Only a real change calls ChangeObjStatus, so assigning the current value back keeps
            ' a loaded object in the Saved state.
            If strWorkerGroupNameC <> value Then
                strWorkerGroupNameC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '助记符
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal value As String)
            If strRemberCode <> value Then
                strRemberCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '英文名称
    Public Property WorkerGroupNameE() As String
        Get
            Return strWorkerGroupNameE
        End Get
        Set(ByVal value As String)
            If strWorkerGroupNameE <> value Then
                strWorkerGroupNameE = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '有效标志
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal value As Integer)
            If lValidFlag <> value Then
                lValidFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '删除标志
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal value As Integer)
            If lDeleteFlag <> value Then
                lDeleteFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '备 注
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal value As String)
            If strNote <> value Then
                strNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '子目录级
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal value As Integer)
            If lSubLevel <> value Then
                lSubLevel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '子目录专用-上级目录
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal value As String)
            If strFatherNo <> value Then
                strFatherNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '标准代号
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal value As String)
            If strStandarCode <> value Then
                strStandarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '上级部门
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            ' Dates are compared by value, so re-assigning the same date and time does not mark
            ' the record as changed.
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单人
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所属岗位
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal value As String)
            If strClassNo <> value Then
                strClassNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '作用:根据主键把所有信息读取到当前类中
    '     如果主键为空, 则以属性中的当前值来进行读取
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Runtime errors jump to Err, which also handles failures found by the code itself, so
        ' every failure path clears the object.
        On Error GoTo Err

        Dim bolRtnValue As Boolean

        ' An empty argument falls back to the current key. If both are empty, the method returns
        ' False without setting an error message or clearing data.
        If strKey = "" Then
            strKey = strWorkerGroupNo
        End If
        If strKey = "" Then
            Return False
        End If

        bolRtnValue = False
        If G_objService.DB_IsConnect Then
            ' A missing row makes LoadDataFromDB return False, which is sent to Err like any other
            ' failure.
            If LoadDataFromDB(strKey) Then
                strWorkerGroupNo = strKey
                bolRtnValue = True
            Else
                GoTo Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err
        End If

        ' After a load the object matches the database, so SaveToDB does nothing until a setter
        ' changes a field.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED

        Return bolRtnValue

Err:
        ' A failed load leaves a blank New object rather than the previous values, so a later
        ' SaveToDB would insert.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '作用:Copy指定主键的数据到原类中
    '参数:strKey 主键
    '返回:True - 成功 False - 失败
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Makes a loaded record a template for a new one by keeping its values and setting the
        ' status to New.
        If strKey = "" Then
            strKey = strWorkerGroupNo
        End If
        If strKey = "" Then
            Return False
        End If

        ' If the key is already loaded and unchanged, the database is not read again. If the
        ' object is in the Update state with the same key, it is reloaded and in-memory edits are
        ' lost.
        If strKey = strWorkerGroupNo And lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED Then
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
            Return True
        Else
            ' LoadFromDB leaves the status as Saved, so it is set to New afterwards. The copied
            ' key is still present. To get a new number, set WorkerGroupNo to "" before SaveToDB;
            ' otherwise CheckKeyExist rejects the insert.
            If LoadFromDB(strKey) Then
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
                Return True
            Else
                Return False
            End If
        End If


    End Function

    '作用:把数据存入数据库
    '返回:True - 成功 
    '      False - 失败
    Public Function SaveToDB() As Boolean
        ' Errors thrown by helpers such as CheckKeyExist, which has no handler of its own, also
        ' arrive at Err here.
        On Error GoTo Err

        Dim bolRtnValue As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                ' Nothing has changed since the last load or save, so this counts as success
                ' without a database call.
                Case SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED
                    bolRtnValue = True
                Case SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
                    ' An empty key gets the next number from SB_GetNextIndex, using the two field
                    ' names the service returns for the worker-group maintenance type and the seed
                    ' "001".
                    If strWorkerGroupNo.Length = 0 Then
                        strWorkerGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MAINTAIN_WORKERGROUP, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MAINTAIN_WORKERGROUP, 1), "", "001")
                    End If

                    ' This duplicate check returns directly instead of going to Err. The message
                    ' replaces earlier text and no ErrorToString is added.
                    If CheckKeyExist(strWorkerGroupNo) Then
                        bolRtnValue = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        SaveToDB = bolRtnValue
                        Exit Function
                    End If

                    ' This default is written to the field before the INSERT, so it stays on the
                    ' object after the save.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    strSQL = GetInsertSQL()
                    ' The status changes to Saved only after the statement succeeds, so a failed
                    ' insert can be retried as New.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED
                        bolRtnValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Err
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_STATUS_UPDATE
                    ' Every column except the key is written, whether or not it changed.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED
                        bolRtnValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Err
                    End If
                ' Reached for the Deleted status or any value set directly through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err
        End If

        Return bolRtnValue

Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '作用:根据主键删除数据库
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bolRtnValue As Boolean
        Dim strSQL As String = ""

        ' The handler is set after the declarations but before any database call, so every failure
        ' below is caught.
        On Error GoTo Err

        If strKey = "" Then
            strKey = strWorkerGroupNo
        End If

        ' An empty key sets a message and returns before any database access.
        If strKey = "" Then
            bolRtnValue = False
            strErrorMsg = "请输入编号!"
            Return bolRtnValue

        End If

        bolRtnValue = False
        If G_objService.DB_IsConnect Then
            ' The key passes through SB_FormatSQLString before it is placed between the quotes.
            strSQL = "Delete From MTWorkerGroup" _
                & " Where WorkerGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The object becomes New so that a later SaveToDB would insert it again instead of
                ' updating a missing row.
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
                bolRtnValue = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Err
            End If
            bolRtnValue = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err
        End If

        ' The object is cleared after success even when the key passed in is not the one it holds.
        ClearData()

        Return bolRtnValue

Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '*****************************私有部分*******************************************

    '作用:从DB中读取指定主键的数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Reads the single row for the key and copies every column into the fields. Returns False
        ' when no row matches.
        On Error GoTo Err

        Dim bolRtnValue As Boolean
        Dim rstTemp As Recordset

        rstTemp = G_objService.DB_ExecSelectSQL("Select * From MTWorkerGroup" _
                                  & " Where WorkerGroupNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' No row found: the recordset is closed and False is returned without an error message,
        ' leaving the Err path to LoadFromDB.
        If rstTemp.EOF Then
            bolRtnValue = False
            rstTemp.Close()
            Exit Function
        End If

        bolRtnValue = True
        strWorkerGroupNo = strKey
        ' Each column goes through the service's SB_MyTrim, SB_MyVal or DB_MyDate converters
        ' instead of being cast directly from the field value.
        strWorkerGroupNameC = G_objService.SB_MyTrim(rstTemp.Fields("WorkerGroupNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rstTemp.Fields("RemberCode").Value)
        strWorkerGroupNameE = G_objService.SB_MyTrim(rstTemp.Fields("WorkerGroupNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rstTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rstTemp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rstTemp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rstTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rstTemp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rstTemp.Fields("StandarCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rstTemp.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rstTemp.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rstTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rstTemp.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rstTemp.Fields("ClassNo").Value)

        rstTemp.Close()
        Return bolRtnValue

Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing or already closed when the error happens, so it is closed
        ' only when it is still open.
        If Not rstTemp Is Nothing AndAlso rstTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rstTemp.Close()
        Return False
    End Function

    '作用:生成数据库更新SQL语句
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTWorkerGroup Set "
        strSQL = strSQL & "WorkerGroupNameC='" & G_objService.SB_FormatSQLString(strWorkerGroupNameC) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "WorkerGroupNameE='" & G_objService.SB_FormatSQLString(strWorkerGroupNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"

        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The date is written as a literal such as 1900-01-01 00:00:00 for a cleared object, using
        ' 24-hour time.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "'"
        ' The Where clause uses the key held now, which may differ from the loaded key if
        ' WorkerGroupNo was reassigned.
        strSQL = strSQL & " Where WorkerGroupNo='" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "'"

        GetUpdateSQL = strSQL
    End Function

    '作用:生成数据库插入SQL语句
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTWorkerGroup ("
        strSQL = strSQL & "WorkerGroupNo,"
        strSQL = strSQL & "WorkerGroupNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "WorkerGroupNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ClassNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNameE) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '作用:初始化内存中所有的数值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets every field and sets the status to New. The bCopy argument is not read.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
        strWorkerGroupNo = ""
        strWorkerGroupNameC = ""
        strRemberCode = ""
        strWorkerGroupNameE = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        ' This date is the same default that a cleared object writes to MakingDate.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strClassNo = ""
    End Sub

    '作用:设置缺省值的代码(不通过DB抓住缺省值的方法)
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved moves to Update. New stays New, so edits before the first save still insert, and
    ''' Update and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        '状态没有发生改变前

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
            Case SysConst.SysObjStatusConstants.OBJ_STATUS_UPDATE
            Case SysConst.SysObjStatusConstants.OBJ_STATUS_SAVED
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_UPDATE
            Case SysConst.SysObjStatusConstants.OBJ_STATUS_DELETED
        End Select

    End Sub


    '查询指定主键的记录是否已经存在
    '返回值:true-存在 false-不存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        ' Returns True when any row already uses the key. Only the key column is selected, and the
        ' recordset is closed on both paths.
        Dim rstTemp As Recordset

        rstTemp = G_objService.DB_ExecSelectSQL("Select WorkerGroupNo From MTWorkerGroup Where WorkerGroupNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rstTemp.EOF Then
            rstTemp.Close()
            Return False
        Else
            rstTemp.Close()
            Return True
        End If
    End Function


End Class
