' Maps one row of MyStoreCheckMain to an object that is loaded, copied, saved and deleted through
' G_objService. A row holds a code, a making date and time, person, department and warehouse
' numbers, a status flag, a check date and a note. Setters move a FLAG_SAVE object to FLAG_MODITY
' through ChangeObjStatus, and SaveToDB uses that state to pick an INSERT, an UPDATE or no write.
' Before an insert, SetFlowNo fills an empty CheckMainCode from the service's flow-number
' generator, and the database then supplies MyCheckMainID. Both dates are written as yyyy-MM-dd
' text, errors are reported through ErrorMessage, and a failed load clears the whole object.
Imports System
Imports CalvoBex
Imports CalvoBex.SysConst

Imports ADODB

Public Class MyStoreCheckMain

    'Structure
    'DataObject
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Fixed messages overwrite this field, while the error handlers append ErrorToString text to
    ''' it. Nothing in the class resets it between calls.
    ''' </summary>
    Private strErrorMsg As String

    '----------------------------------------------------------------
    '附加的信息

    '----------------------------------------------------------------

    '属性
    '1.MyCheckMainID        int     auto_increment    盘点单编号
    '2.CheckMainCode        varchar(50)             盘点单编号
    '3.MakingDate        datetime             制单日期
    '4.MakingTime        char(20)             制单时间
    '5.MakingPersonNo        varchar(20)             制单人员编号
    '6.DepartmentNo        varchar(20)             部门编号
    '7.WareHouseNo        varchar(50)             仓库编码
    '8.CheckFlag        int             盘点状态0:制单1:开始 2.结束
    '9.CheckDate        datetime             盘点时间
    '10.CheckPersonNo        varchar(20)             操作员编号
    '11.CheckNote        varchar(100)             说明
    Private lMyCheckMainID As Integer
    ''' <summary>
    ''' An empty code means none has been assigned yet. SetFlowNo fills it only in that case, at
    ''' insert time.
    ''' </summary>
    Private strCheckMainCode As String
    ''' <summary>
    ''' Only the date part reaches the database, because the SQL builders format it as yyyy-MM-dd.
    ''' The time of day is kept separately as text in strMakingTime.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingTime As String
    Private strMakingPersonNo As String
    Private strDepartmentNo As String
    Private strWareHouseNo As String
    ''' <summary>
    ''' The value is stored and written as given. No method here checks it against the status values
    ''' listed above.
    ''' </summary>
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private strCheckNote As String

    Public Sub New()
        ' The object starts in FLAG_NEW with ID -1, an empty code and the default dates from
        ' ClearData.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service that is not connected is rejected, and G_objService is left unchanged.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' The state is written directly, without ChangeObjStatus, so a caller can steer
            ' SaveToDB toward an insert, an update or no write.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '1.MyCheckMainID        int     auto_increment    盘点单编号
    '2.CheckMainCode        varchar(50)             盘点单编号
    '3.MakingDate        datetime             制单日期
    '4.MakingTime        char(20)             制单时间
    '5.MakingPersonNo        varchar(20)             制单人员编号
    '6.DepartmentNo        varchar(20)             部门编号
    '7.WareHouseNo        varchar(50)             仓库编码
    '8.CheckFlag        int             盘点状态0:制单1:开始 2.结束
    '9.CheckDate        datetime             盘点时间
    '10.CheckPersonNo        varchar(20)             操作员编号
    '11.CheckNote        varchar(100)             说明
    Public Property MyCheckMainID() As Integer
        Get
            Return lMyCheckMainID
        End Get
        Set(ByVal lValue As Integer)
            ' No call to ChangeObjStatus here, so changing the key alone does not mark the sheet
            ' as modified. An UPDATE in FLAG_MODITY then writes to whatever ID this holds.
            lMyCheckMainID = lValue
        End Set
    End Property
    Public Property CheckMainCode() As String
        Get
            Return strCheckMainCode
        End Get
        Set(ByVal strValue As String)
            ' Only a real change calls ChangeObjStatus. Because Nothing and an empty string
            ' compare equal in VB, switching between them does not count as a change.
            If strCheckMainCode <> strValue Then
                strCheckMainCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal dtValue As Date)
            ' Date values are compared in full, so changing only the time of day still marks the
            ' object modified, even though the SQL keeps only the date.
            If dtMakingDate <> dtValue Then
                dtMakingDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingTime() As String
        Get
            Return strMakingTime
        End Get
        Set(ByVal strValue As String)
            If strMakingTime <> strValue Then
                strMakingTime = strValue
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
                strMakingPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal strValue As String)
            If strDepartmentNo <> strValue Then
                strDepartmentNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal strValue As String)
            If strWareHouseNo <> strValue Then
                strWareHouseNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal lValue As Integer)
            If lCheckFlag <> lValue Then
                lCheckFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal dtValue As Date)
            If dtCheckDate <> dtValue Then
                dtCheckDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal strValue As String)
            If strCheckPersonNo <> strValue Then
                strCheckPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckNote() As String
        Get
            Return strCheckNote
        End Get
        Set(ByVal strValue As String)
            If strCheckNote <> strValue Then
                strCheckNote = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '------------------------------------------------------------------------------------
    '增删改的方法集合
    '一 读取
    'Load方法
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' An omitted or negative key falls back to the current ID. On a fresh object that ID is
        ' -1, so the call returns False with no message and no change to the fields.
        If lKey < 0 Then
            lKey = lMyCheckMainID
        End If
        If lKey < 0 Then
            Return False
        End If

        Dim bReturnValue As Boolean = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every column except the ID, so the key is copied in only after
            ' a row was found.
            If LoadDataFromDB(lKey) Then
                lMyCheckMainID = lKey
                bReturnValue = True
            Else
                ' A missing row adds no text of its own before reaching the handler.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The loaded values match the stored row, so the object starts clean and later edits move
        ' it to FLAG_MODITY.
        lObjStatus = SysObjStatusConstants.FLAG_SAVE
        Return bReturnValue

' This handler is reached both through GoTo and through runtime errors. ClearData wipes every
' field and sets FLAG_NEW with ID -1, so a failed load leaves an empty sheet rather than a mix of
' old and new values.
L1:
        '出错处理
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '表单查询时使用
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Loads a sheet as a template for a new one. The fields are kept, the state becomes
        ' FLAG_NEW, and the next SaveToDB inserts. CheckMainCode is cleared, so the copy is given
        ' a new number.
        If lKey < 0 Then
            lKey = lMyCheckMainID
        End If
        If lKey < 0 Then
            Return False
        Else
            '键值等于当前在载入数据时，不重载
            If lKey = lMyCheckMainID And lObjStatus = SysObjStatusConstants.FLAG_SAVE Then
                ' The same key in FLAG_SAVE means the fields already match the stored row, so no
                ' query runs. In FLAG_MODITY the branch below reloads the row, which discards
                ' unsaved edits.
                lMyCheckMainID = -1
                strCheckMainCode = ""
                lObjStatus = SysObjStatusConstants.FLAG_NEW
                Return True
            Else
                ' If this load fails, the object has already been cleared by LoadFromDB's handler.
                If LoadFromDB(lKey) Then
                    lMyCheckMainID = -1
                    strCheckMainCode = ""
                    lObjStatus = SysObjStatusConstants.FLAG_NEW
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    '二 保存
    Public Function SaveToDB() As Boolean
        Dim bReturnValue As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.FLAG_NEW
                    ' The code is filled before the INSERT text is built, so the new row carries
                    ' it. If nothing can be generated, the row is inserted with an empty code.
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' The new ID comes from the database. A result of 0 or less is treated as a
                    ' failed insert, and the state stays FLAG_NEW.
                    lMyCheckMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMyCheckMainID > 0 Then
                        lObjStatus = SysObjStatusConstants.FLAG_SAVE
                        bReturnValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.FLAG_MODITY
                    ' The code and both dates are rewritten along with the other columns, so a
                    ' code changed through its property after the first save is stored too.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.FLAG_SAVE
                        bReturnValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.FLAG_SAVE
                    bReturnValue = True
                ' FLAG_LOAD and any unknown state end here. The field values are kept, unlike
                ' after a failed load.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bReturnValue

L1:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '三 删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        ' The key defaults to this object's ID. Without a usable key, the call reports a message
        ' and returns before any SQL runs.
        If lKey < 0 Then
            lKey = lMyCheckMainID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' Only the MyStoreCheckMain row is deleted. Nothing here touches MyStoreCheckItem rows
            ' that carry this MyCheckMainID.
            strSQL = "Delete From MyStoreCheckMain Where MyCheckMainID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.FLAG_NEW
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

        ' A successful delete clears this object even when lKey named a different row from the one
        ' it holds.
        ClearData()

        Exit Function

' A failed delete skips ClearData, so the fields and state are unchanged.
L1:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '1.private load data from database
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset

        Dim strSQL As String
        On Error GoTo L0

        ' Reads the single row for the key. An empty result returns False without error text and
        ' leaves the fields as they were.
        strSQL = "Select * From MyStoreCheckMain Where MyCheckMainID = " & CStr(lKey)
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        ' The result stays True unless a later conversion raises an error, which sends control to
        ' L0 and returns False.
        LoadDataFromDB = True

        '1.MyCheckMainID        int     auto_increment    盘点单编号
        '2.CheckMainCode        varchar(50)             盘点单编号
        '3.MakingDate        datetime             制单日期
        '4.MakingTime        char(20)             制单时间
        '5.MakingPersonNo        varchar(20)             制单人员编号
        '6.DepartmentNo        varchar(20)             部门编号
        '7.WareHouseNo        varchar(50)             仓库编码
        '8.CheckFlag        int             盘点状态0:制单1:开始 2.结束
        '9.CheckDate        datetime             盘点时间
        '10.CheckPersonNo        varchar(20)             操作员编号
        '11.CheckNote        varchar(100)             说明
        strCheckMainCode = G_objService.SB_MyTrim(rsData.Fields("CheckMainCode").Value)
        ' DB_MyDate converts the raw column value. Rows written by this class hold dates with no
        ' time part, since only yyyy-MM-dd is ever written.
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingTime = G_objService.SB_MyTrim(rsData.Fields("MakingTime").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
        ' The flag goes through SB_MyVal and then CInt, the same numeric path the other integer
        ' columns use.
        lCheckFlag = CInt(G_objService.SB_MyVal(rsData.Fields("CheckFlag").Value))
        dtCheckDate = G_objService.DB_MyDate(rsData.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsData.Fields("CheckPersonNo").Value)
        strCheckNote = G_objService.SB_MyTrim(rsData.Fields("CheckNote").Value)
        rsData.Close()
        Exit Function

L0:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        ' AndAlso skips the State check when rsData is Nothing, which happens if the select itself
        ' failed.
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then
            rsData.Close()
        End If
        Return False
    End Function

    '--------------------------------------------------------------------
    '1.get update sql
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MyStoreCheckMain Set "
        '1.MyCheckMainID        int     auto_increment    盘点单编号
        '2.CheckMainCode        varchar(50)             盘点单编号
        '3.MakingDate        datetime             制单日期
        '4.MakingTime        char(20)             制单时间
        '5.MakingPersonNo        varchar(20)             制单人员编号
        '6.DepartmentNo        varchar(20)             部门编号
        '7.WareHouseNo        varchar(50)             仓库编码
        '8.CheckFlag        int             盘点状态0:制单1:开始 2.结束
        '9.CheckDate        datetime             盘点时间
        '10.CheckPersonNo        varchar(20)             操作员编号
        '11.CheckNote        varchar(100)             说明
        strSQL = strSQL & "CheckMainCode='" & G_objService.SB_FormatSQLString(strCheckMainCode) & "',"
        ' A MakingDate that holds a time of day is written as its yyyy-MM-dd text in single
        ' quotes, so the stored value loses the time.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "MakingTime='" & G_objService.SB_FormatSQLString(strMakingTime) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        ' CheckFlag is the only numeric column in the SET list, so it is the only one written
        ' without quotes.
        strSQL = strSQL & "CheckFlag=" & CStr(lCheckFlag) & ","
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "'"
        ' The WHERE clause uses the in-memory ID, so an object whose ID was changed through
        ' MyCheckMainID updates that other row.
        strSQL = strSQL & " Where MyCheckMainID=" & CStr(lMyCheckMainID)

        GetUpdateSQL = strSQL
    End Function

    '--------------------------------------------------------------------
    '2.get insert sql
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        '1.MyCheckMainID        int     auto_increment    盘点单编号
        '2.CheckMainCode        varchar(50)             盘点单编号
        '3.MakingDate        datetime             制单日期
        '4.MakingTime        char(20)             制单时间
        '5.MakingPersonNo        varchar(20)             制单人员编号
        '6.DepartmentNo        varchar(20)             部门编号
        '7.WareHouseNo        varchar(50)             仓库编码
        '8.CheckFlag        int             盘点状态0:制单1:开始 2.结束
        '9.CheckDate        datetime             盘点时间
        '10.CheckPersonNo        varchar(20)             操作员编号
        '11.CheckNote        varchar(100)             说明
        strSQL = "Insert Into MyStoreCheckMain ("
        ' The ID is left out, and SaveToDB gets it from DB_GetInsertID. The ten column names here
        ' and the ten values below must stay in the same order.
        strSQL = strSQL & "CheckMainCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingTime,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckNote"
        strSQL = strSQL & ") Values("
        ' String values go through SB_FormatSQLString inside single quotes, dates are formatted as
        ' yyyy-MM-dd, and the flag is written as a bare number.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & CStr(lCheckFlag) & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to a new, unsaved sheet. The ID goes to -1, the code to empty, the
        ' flag to 0, and both dates to a fixed default.
        lObjStatus = SysObjStatusConstants.FLAG_NEW
        lMyCheckMainID = -1
        strCheckMainCode = ""
        ' If the caller never sets MakingDate or CheckDate, an inserted sheet carries this default
        ' date.
        dtMakingDate = CDate("1900-01-01")
        strMakingTime = ""
        strMakingPersonNo = ""
        strDepartmentNo = ""
        strWareHouseNo = ""
        lCheckFlag = 0
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""
        strCheckNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only FLAG_SAVE becomes FLAG_MODITY. A FLAG_NEW sheet stays new, so SaveToDB still
        ' inserts it, and FLAG_MODITY and FLAG_LOAD are left untouched.
        Select Case lObjStatus
            Case SysObjStatusConstants.FLAG_NEW
            Case SysObjStatusConstants.FLAG_MODITY
            Case SysObjStatusConstants.FLAG_SAVE
                lObjStatus = SysObjStatusConstants.FLAG_MODITY
            Case SysObjStatusConstants.FLAG_LOAD

        End Select
    End Sub
    '补充代码开始    

    Private Sub SetFlowNo()
        ' A code already present, set by the caller, is never replaced. The field is written
        ' directly, without ChangeObjStatus, because the state is
        ' FLAG_NEW whenever this runs.
        If strCheckMainCode = "" Then
            Dim strFlowNo As String = G_objService.FL_GenerateFlowNo(1257, "")
            ' An empty result from the generator leaves the code empty, and the insert that
            ' follows still runs with it.
            If strFlowNo <> "" Then
                strCheckMainCode = strFlowNo
            End If
        End If
    End Sub
    '补充代码结束 
End Class
