' Maps one row of the CRMTask table to an in-memory object and moves it to and from the database
' through G_objService, which SetService assigns only when the given server reports a connection.
' A status field tracks the object's lifecycle. ClearData sets it to Start, LoadFromDB sets
' Loaded, and any data setter that changes a value moves Loaded to Modifyed through
' ChangeObjStatus. SaveToDB then chooses INSERT for Start, UPDATE for Modifyed and no write for
' Loaded, and afterwards the status is back at Loaded. Failures are reported as a False return
' plus text in ErrorMessage rather than as exceptions.
Imports CalvoBex
Imports ADODB

Public Class CRMTask
    Inherits CalvoBex.SysBaseCargo

    '对象状态: 
    Private lObjStatus As SysConst.SysObjStatusConstants

    '错误信息
    Private strErrorMsg As String

    '对象属性定义-----------------------
    '任务方案编号
    Private strCRMTaskNo As String
    '任务执行人员编号
    Private strTaskFunctionaryNo As String
    '任务方案内容
    Private strTaskContent As String
    '任务状态
    Private lTaskCondition As Integer
    '任务起始时间
    Private dtTaskBeginDate As Date
    '任务截至时间
    Private dtTaskoverDate As Date
    '制作人员编号
    Private strMakingPersonNo As String
    '制作时间
    Private dtMakingdate As Date
    '最后更新人员编号
    Private strLastpersonNo As String
    '更新时间
    Private dtLastDate As Date
    '任务方案中文名称
    Private strCRMTaskNameC As String
    '助记符
    Private strRemberCode As String
    '任务方案英文名称
    Private strCRMTaskNameE As String
    '关连的项目对象
    Private strCRMProObjectNo As String
    '有效标志
    Private lValidFlag As Integer

    ''' <summary>
    ''' Starts from ClearData, so a new object is in Start status with empty strings, zero numbers
    ''' and 1900-01-01 dates, and its first save will insert.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the server is not connected, the previously assigned service is kept and False is
    ''' returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "对象属性定义"
    '对象状态: 
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            ' Assigning ObjStatus directly skips ChangeObjStatus, so a caller can force any
            ' status, for example Modifyed to make SaveToDB issue an UPDATE.
            If lObjStatus = value Then
                Exit Property
            End If

            lObjStatus = value
        End Set
    End Property
    '错误信息
    Public Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property
    '任务方案编号
    Public Property CRMTaskNo As String
        Get
            Return strCRMTaskNo
        End Get
        Set(ByVal value As String)
            ' Unlike the other data setters, this does not call ChangeObjStatus. Changing the key
            ' on a Loaded object leaves it Loaded, so SaveToDB writes nothing, while on a Modifyed
            ' object the UPDATE targets the new key.
            strCRMTaskNo = value
        End Set
    End Property
    '任务执行人员编号
    Public Property TaskFunctionaryNo As String
        Get
            Return strTaskFunctionaryNo
        End Get
        Set(ByVal value As String)
            ' The status changes only when the value really differs, so reassigning the value that
            ' was just loaded does not trigger an UPDATE; VB string comparison also treats Nothing
            ' and "" as equal here.
            If value <> strTaskFunctionaryNo Then
                '改变对象数据状态
                strTaskFunctionaryNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务方案内容
    Public Property TaskContent As String
        Get
            Return strTaskContent
        End Get
        Set(ByVal value As String)
            If value <> strTaskContent Then
                '改变对象数据状态
                strTaskContent = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务状态
    Public Property TaskCondition As Integer
        Get
            Return lTaskCondition
        End Get
        Set(ByVal value As Integer)
            ' Integer columns such as this one are written into the SQL unquoted, as their decimal
            ' text.
            If value <> lTaskCondition Then
                '改变对象数据状态
                lTaskCondition = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务起始时间
    Public Property TaskBeginDate As Date
        Get
            Return dtTaskBeginDate
        End Get
        Set(ByVal value As Date)
            ' Dates are compared exactly, so a value that differs only in its time part still
            ' marks the object as modified.
            If value <> dtTaskBeginDate Then
                '改变对象数据状态
                dtTaskBeginDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务截至时间
    Public Property TaskoverDate As Date
        Get
            Return dtTaskoverDate
        End Get
        Set(ByVal value As Date)
            If value <> dtTaskoverDate Then
                '改变对象数据状态
                dtTaskoverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '制作人员编号

    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If value <> strMakingPersonNo Then
                '改变对象数据状态
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '制作时间
    Public Property Makingdate As Date
        Get
            Return dtMakingdate
        End Get
        Set(ByVal value As Date)
            If value <> dtMakingdate Then
                '改变对象数据状态
                dtMakingdate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '最后更新人员编号
    Public Property LastpersonNo As String
        Get
            Return strLastpersonNo
        End Get
        Set(ByVal value As String)
            If value <> strLastpersonNo Then
                '改变对象数据状态
                strLastpersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '更新时间
    Public Property LastDate As Date
        Get
            Return dtLastDate
        End Get
        Set(ByVal value As Date)
            If value <> dtLastDate Then
                '改变对象数据状态
                dtLastDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务方案中文名称
    Public Property CRMTaskNameC As String
        Get
            Return strCRMTaskNameC
        End Get
        Set(ByVal value As String)
            If value <> strCRMTaskNameC Then
                '改变对象数据状态
                strCRMTaskNameC = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '助记符
    Public Property RemberCode As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal value As String)
            If value <> strRemberCode Then
                '改变对象数据状态
                strRemberCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '任务方案英文名称
    Public Property CRMTaskNameE As String
        Get
            Return strCRMTaskNameE
        End Get
        Set(ByVal value As String)
            If value <> strCRMTaskNameE Then
                '改变对象数据状态
                strCRMTaskNameE = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '关连的项目对象
    Public Property CRMProObjectNo As String
        Get
            Return strCRMProObjectNo
        End Get
        Set(ByVal value As String)
            If value <> strCRMProObjectNo Then
                '改变对象数据状态
                strCRMProObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '有效标志
    Public Property ValidFlag As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal value As Integer)
            If value <> lValidFlag Then
                '改变对象数据状态
                lValidFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "对象接口"

    '从数据库中装载对象
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which wipes every field and returns the status to Start
        ' before appending the error text.
        On Error GoTo L1

        Dim bResult As Boolean

        ' An empty argument falls back to the current key. If both are empty, the method returns
        ' False without writing an error message.
        If strKey.Length <= 0 Then strKey = strCRMTaskNo
        If strKey.Length <= 0 Then Return False

        bResult = False

        If G_objService.DB_IsConnect Then
            ' When no row matches, LoadDataFromDB returns False and Exit Function returns the
            ' default False, leaving the fields and status as they were and adding no message.
            If LoadDataFromDB(strKey) Then
                ' Overwrites the key read from the row with the key exactly as passed.
                Me.strCRMTaskNo = strKey
                bResult = True
            Else
                Exit Function
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        ' Loaded is reached only after a row has been read successfully.
        Me.lObjStatus = SysConst.SysObjStatusConstants.Loaded

        Return bResult
L1:
        Me.ClearData()
        Me.strErrorMsg &= ErrorToString()
        Return False

    End Function

    '从数据库中装入数据作为新对象
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        Dim bResult As Boolean
        ' Loads the row, then blanks the key and sets Start, so the next SaveToDB inserts the same
        ' data as a new row under a key from SB_GetNextIndex.
        If strKey.Length <= 0 Then strKey = strCRMTaskNo

        If strKey.Length <= 0 Then Return False

        ' This shortcut blanks strCRMTaskNo without reloading, as the reload path below does. It is taken
        ' only when status is Loaded, so a Modifyed object is reloaded and its unsaved edits are
        ' discarded.
        If strKey = strCRMTaskNo And lObjStatus = SysConst.SysObjStatusConstants.Loaded Then
            Me.strCRMTaskNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.Start
            Return True
        End If

        ' On failure the object is left as LoadFromDB left it, which is cleared if an error was
        ' raised and unchanged if no row matched.
        bResult = LoadFromDB(strKey)

        If bResult Then
            Me.strCRMTaskNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.Start
            Return True
        Else
            Return False
        End If

    End Function

    '将对象数据存入数据库
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSql As String

        If G_objService.DB_IsConnect Then
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.Start
                    ' A new object without a key gets one from SB_GetNextIndex before the INSERT
                    ' is built. That key stays on the object even if the insert then fails, so a
                    ' retry reuses it.
                    If Me.strCRMTaskNo.Length <= 0 Then Me.strCRMTaskNo = G_objService.SB_GetNextIndex("CRMTask", "CRMTaskNo", "", "00001")
                    strSql = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Loaded
                        bResult = True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If
                ' Only setters that changed a value put the object here, so an UPDATE is sent only
                ' after a real edit.
                Case SysConst.SysObjStatusConstants.Modifyed
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Loaded
                        bResult = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If
                ' Nothing has changed since the last load or save, so this reports success without
                ' touching the database.
                Case SysConst.SysObjStatusConstants.Loaded
                    bResult = True
                ' Initialized or any other status is refused; Exit Function then returns the
                ' default False.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        Return bResult
L1:
        Me.strErrorMsg &= ErrorToString()
        Return False

    End Function

    '删除对象，并将对象设置为Start状态
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSql As String
        ' Len treats a Nothing key as length 0, so a missing argument falls back to the current
        ' key.
        If Len(strKey) <= 0 Then strKey = strCRMTaskNo
        If Len(strKey) <= 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False

        If G_objService.DB_IsConnect Then

            ' Deletes the row for whatever key is given, which need not be the key this object
            ' holds; the key is passed through SB_FormatSQLString before it is quoted.
            strSql = "Delete From CRMTask Where CRMTaskNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                ' Start means a later SaveToDB would insert the remaining data again.
                lObjStatus = SysConst.SysObjStatusConstants.Start
                bResult = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                Exit Function
            End If
            bResult = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' Reached only after a successful delete; it clears this object's fields even when strKey
        ' named a different row.
        Me.ClearData()

        Return bResult
L1:
        Me.strErrorMsg &= ErrorToString()
        Return False

    End Function

#End Region

#Region "Private Methods"


    '从数据库中装载对象数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim bResult As Boolean
        Dim rsData As Recordset

        ' Only the first row of the result is read, and the fields are filled from that row.
        rsData = G_objService.DB_ExecSelectSQL("Select * From CRMTask Where CRMTaskNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' With no matching row, the recordset is closed and Exit Function returns the default
        ' False without setting an error message.
        If rsData.EOF Then
            bResult = False
            rsData.Close()
            Exit Function
        Else
            bResult = True
        End If

        ' The values are written straight to the private fields, bypassing the setters, so loading
        ' never changes the status; LoadFromDB sets Loaded afterwards.
        strCRMTaskNo = G_objService.SB_MyTrim(rsData.Fields("CRMTaskNo").Value)
        strTaskFunctionaryNo = G_objService.SB_MyTrim(rsData.Fields("TaskFunctionaryNo").Value)
        strTaskContent = G_objService.SB_MyTrim(rsData.Fields("TaskContent").Value)
        lTaskCondition = G_objService.SB_MyVal(rsData.Fields("TaskCondition").Value)
        dtTaskBeginDate = G_objService.DB_MyDate(rsData.Fields("TaskBeginDate").Value)
        dtTaskoverDate = G_objService.DB_MyDate(rsData.Fields("TaskoverDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingdate = G_objService.DB_MyDate(rsData.Fields("Makingdate").Value)
        strLastpersonNo = G_objService.SB_MyTrim(rsData.Fields("LastpersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rsData.Fields("LastDate").Value)
        strCRMTaskNameC = G_objService.SB_MyTrim(rsData.Fields("CRMTaskNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        strCRMTaskNameE = G_objService.SB_MyTrim(rsData.Fields("CRMTaskNameE").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(rsData.Fields("CRMProObjectNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)

        rsData.Close()
        Return bResult
L0:
        ' Closes the recordset only if it was created and is still open, so an error raised before
        ' or during the select does not fail a second time here.
        If rsData IsNot Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        Me.strErrorMsg &= ErrorToString()
        Return False

    End Function
    '获取对象Updata字符串
    Friend Function GetUpdateSQL() As String

        Dim strSql As String

        ' Writes every column except the key, which appears only in the Where clause. Dates become
        ' quoted 'yyyy-MM-dd HH:mm:ss' text, so the default 1900-01-01 is written as '1900-01-01
        ' 00:00:00'.
        strSql = "Update CRMTask Set "
        strSql &= "TaskFunctionaryNo='" & G_objService.SB_FormatSQLString(strTaskFunctionaryNo) & "',"
        strSql &= "TaskContent='" & G_objService.SB_FormatSQLString(strTaskContent) & "',"
        strSql &= "TaskCondition=" & lTaskCondition & ","
        strSql &= "TaskBeginDate='" & Format(dtTaskBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "TaskoverDate='" & Format(dtTaskoverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql &= "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "LastpersonNo='" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSql &= "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "CRMTaskNameC='" & G_objService.SB_FormatSQLString(strCRMTaskNameC) & "',"
        strSql &= "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql &= "CRMTaskNameE='" & G_objService.SB_FormatSQLString(strCRMTaskNameE) & "',"
        strSql &= "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        ' The last assigned column has no trailing comma because the Where clause follows
        ' directly.
        strSql &= "ValidFlag=" & lValidFlag & ""
        strSql &= " Where CRMTaskNo='" & G_objService.SB_FormatSQLString(strCRMTaskNo) & "'"

        Return strSql

    End Function

    '获取对象Insert字符串
    Friend Function GetInsertSQL() As String

        Dim strSql As String

        ' The column list and the Values list must keep the same order and the same count of 15
        ' entries, or values will land in the wrong columns.
        strSql = "Insert Into CRMTask ("
        strSql &= "CRMTaskNo,"
        strSql &= "TaskFunctionaryNo,"
        strSql &= "TaskContent,"
        strSql &= "TaskCondition,"
        strSql &= "TaskBeginDate,"
        strSql &= "TaskoverDate,"
        strSql &= "MakingPersonNo,"
        strSql &= "Makingdate,"
        strSql &= "LastpersonNo,"
        strSql &= "LastDate,"
        strSql &= "CRMTaskNameC,"
        strSql &= "RemberCode,"
        strSql &= "CRMTaskNameE,"
        strSql &= "CRMProObjectNo,"
        strSql &= "ValidFlag"
        strSql &= ") Values("
        strSql &= "'" & G_objService.SB_FormatSQLString(strCRMTaskNo) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strTaskFunctionaryNo) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strTaskContent) & "',"
        ' Appending an Integer with & turns it into its decimal text, so a condition of 3
        ' contributes "3,".
        strSql &= lTaskCondition & ","
        strSql &= "'" & Format(dtTaskBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "'" & Format(dtTaskoverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql &= "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSql &= "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strCRMTaskNameC) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strCRMTaskNameE) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSql &= lValidFlag & ""
        strSql &= ")"

        Return strSql

    End Function

    '清空对象数据内容
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Public so that callers can reset the object. The status goes through the ObjStatus
        ' property, which only assigns when the value differs.
        ObjStatus = SysConst.SysObjStatusConstants.Start
        strCRMTaskNo = ""
        strTaskFunctionaryNo = ""
        strTaskContent = ""
        lTaskCondition = 0
        ' 1900-01-01 serves as the empty date, so saving a blank object writes that date rather
        ' than leaving the column empty.
        dtTaskBeginDate = CDate("1900-01-01")
        dtTaskoverDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtMakingdate = CDate("1900-01-01")
        strLastpersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strCRMTaskNameC = ""
        strRemberCode = ""
        strCRMTaskNameE = ""
        strCRMProObjectNo = ""
        lValidFlag = 0
    End Sub

    '设置一个新的对象
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '改变当前对象状态
    Private Sub ChangeObjStatus()

        ' Only Loaded moves to Modifyed. Edits on a Start object keep it Start, so it is still
        ' inserted, and an Initialized object stays Initialized, which SaveToDB refuses.
        Select Case Me.ObjStatus
            Case SysConst.SysObjStatusConstants.Start
                Exit Sub
            Case SysConst.SysObjStatusConstants.Modifyed
                Exit Sub
            Case SysConst.SysObjStatusConstants.Loaded
                lObjStatus = SysConst.SysObjStatusConstants.Modifyed
            Case SysConst.SysObjStatusConstants.Initialized
                Exit Sub
        End Select

    End Sub

#End Region

End Class
