' Keeps one row of the SysEDIObject table in memory and moves it to and from the database through
' the service object G_objService. SetService assigns that object, so it must hold a connected
' service before the database methods run. Private fields mirror the table columns, and property
' setters mark the object as modified. lObjStatus then decides whether SaveToDB sends an INSERT,
' an UPDATE or nothing. LoadFromDB and CopyFromDB read a row by key through LoadDataFromDB, Delete
' removes one, and ClearData resets every field to its default; failures return False and add text
' to ErrorMessage.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex

Public Class SysEDIObject
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW means insert, MOD means update and OK means there is nothing to write.
    ''' Setters move OK to MOD through ChangeObjStatus, and successful loads and saves set OK.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The shown code only ever appends to this text and never resets it, so after several failures
    ''' ErrorMessage holds every message one after another.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row. -1 marks an object with no stored row; ClearData and CopyFromDB set it, and
    ''' SaveToDB replaces it with the ID it gets back on insert.
    ''' </summary>
    Private lEDIObjectID As Integer     '编号
    Private lEDIRuleIdx As Integer  '解释规则编码(Integer2)
    Private strEDIDesc As String    '解释名称(String50)
    Private lEDIType As Integer     '类型(Integer2)
    Private strObjectNo As String   '办该人员编号(String50)
    Private lRowStart As Integer    '开始行计数(Integer4)
    Private strMakingPersonNo As String     '建立者编号(String50)
    Private dtMakingDate As Date    '建立日期(Date8)
    Private lExcelType As Integer   '输入数据类型(Integer2)
    ''' <summary>
    ''' ClearData resets this to 0, so a new object is inserted with ValidFlag 0 unless a caller
    ''' sets another value.
    ''' </summary>
    Private lValidFlag As Integer   '处理结果代码(Integer2)

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a fresh object starts in NEW status with key -1 and
    ''' SaveToDB would insert it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '设置缺省值
        Call SetDefaultNew()
    End Sub

    ' ***********************************************************************************************
    '     设置对象需要用到的OBJECT
    ' ***********************************************************************************************
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is stored only when it reports a live connection; on False the object keeps
        ' whatever G_objService held before.
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' ***********************************************************************************************
    '     存取数据对象状态
    ' ***********************************************************************************************
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lObjStatus_Renamed As SysConst.SysObjStatusConstants)
            ' Sets the status directly, without ChangeObjStatus, so a caller can force any state,
            ' for example OK to skip a save or MOD to force an UPDATE.
            If lObjStatus <> lObjStatus_Renamed Then
                lObjStatus = lObjStatus_Renamed
            End If
        End Set
    End Property

#Region "属性"
    ' ***********************************************************************************************
    '     返回存放的最后一次的出错信息
    ' ***********************************************************************************************
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' ***********************************************************************************************
    '     存取编号
    ' ***********************************************************************************************
    Public Property EDIObjectID() As Integer
        Get
            EDIObjectID = lEDIObjectID
        End Get
        Set(ByVal lEDIObjectID_Renamed As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so changing the key
            ' alone leaves the status as it is. With MOD status, the next UPDATE then targets the
            ' new key.
            lEDIObjectID = lEDIObjectID_Renamed
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取解释规则编码
    ' ***********************************************************************************************
    Public Property EDIRuleIdx() As Integer
        Get
            EDIRuleIdx = lEDIRuleIdx
        End Get
        Set(ByVal lEDIRuleIdx_Renamed As Integer)
            ' Every data setter follows this pattern: only a real change stores the value and
            ' calls ChangeObjStatus. Assigning the same value again leaves an OK object
            ' unmodified.
            If lEDIRuleIdx <> lEDIRuleIdx_Renamed Then
                lEDIRuleIdx = lEDIRuleIdx_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取解释名称
    ' ***********************************************************************************************
    Public Property EDIDesc() As String
        Get
            EDIDesc = strEDIDesc
        End Get
        Set(ByVal strEDIDesc_Renamed As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other counts as no change here.
            If strEDIDesc <> strEDIDesc_Renamed Then
                strEDIDesc = strEDIDesc_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取类型
    ' ***********************************************************************************************
    Public Property EDIType() As Integer
        Get
            EDIType = lEDIType
        End Get
        Set(ByVal lEDIType_Renamed As Integer)
            If lEDIType <> lEDIType_Renamed Then
                lEDIType = lEDIType_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取办该人员编号
    ' ***********************************************************************************************
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal strObjectNo_Renamed As String)
            If strObjectNo <> strObjectNo_Renamed Then
                strObjectNo = strObjectNo_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取开始行计数
    ' ***********************************************************************************************
    Public Property RowStart() As Integer
        Get
            RowStart = lRowStart
        End Get
        Set(ByVal lRowStart_Renamed As Integer)
            If lRowStart <> lRowStart_Renamed Then
                lRowStart = lRowStart_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取建立者编号
    ' ***********************************************************************************************
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strMakingPersonNo_Renamed As String)
            If strMakingPersonNo <> strMakingPersonNo_Renamed Then
                strMakingPersonNo = strMakingPersonNo_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取建立日期
    ' ***********************************************************************************************
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal dtMakingDate_Renamed As Date)
            ' Dates compare by their full date and time, so a change of one second still marks the
            ' object modified.
            If dtMakingDate <> dtMakingDate_Renamed Then
                dtMakingDate = dtMakingDate_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取输入数据类型
    ' ***********************************************************************************************
    Public Property ExcelType() As Integer
        Get
            ExcelType = lExcelType
        End Get
        Set(ByVal lExcelType_Renamed As Integer)
            If lExcelType <> lExcelType_Renamed Then
                lExcelType = lExcelType_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取处理结果代码
    ' ***********************************************************************************************
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal lValidFlag_Renamed As Integer)
            If lValidFlag <> lValidFlag_Renamed Then
                lValidFlag = lValidFlag_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ' ***********************************************************************************************
    ' 函数:
    '     LoadFromDB
    ' 说明:
    '     从数据库取出指定过滤条件的对象
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来装载实际的数据内容。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandler

        ' The default -1 means "use the current key"; for example, with lEDIObjectID 12,
        ' LoadFromDB() reloads row 12.
        If lKey < 0 Then
            lKey = lEDIObjectID
        End If

        ' The key is still negative when the object was cleared (key -1), so the method returns
        ' False without touching the database or the error text.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        ' The connection is checked on every call, so a service that lost its connection after
        ' SetService produces the no-connection message.
        If G_objService.DB_IsConnect() Then
            ' A missing row also jumps to ErrorHandler, which clears every field, so a failed load
            ' never leaves the previous row's data in place.
            If (Not LoadDataFromDB(lKey)) Then
                GoTo ErrorHandler
            End If

            ' LoadDataFromDB has already read the key from the row; here it is set to the
            ' requested key again.
            lEDIObjectID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Reached only on success. A freshly loaded object is OK, so SaveToDB writes nothing until
        ' a setter changes a value.
        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
        Exit Function

ErrorHandler:
        ' Resets the object to NEW with key -1. ClearData leaves strErrorMsg alone, so any message
        ' set before the jump survives.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     CopyFromDB
    ' 说明:
    '     从数据库取出指定过滤条件的对象，并且置为新增状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来装载实际的数据内容。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lEDIObjectID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lEDIObjectID And lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS Then
            lEDIObjectID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lEDIObjectID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     SaveToDB
    ' 说明:
    '     根据状态生成Insert或者Update语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    根据状态生成SQL，并存入数据库。
    ' ***********************************************************************************************
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect() Then

            ' The status chooses the statement; DELETED or any other value falls to Case Else and
            ' fails.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, which becomes
                    ' lEDIObjectID at once.
                    lEDIObjectID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success. With 0 or less the status stays NEW,
                    ' so another SaveToDB attempts another insert, and the key field keeps the
                    ' returned value.
                    If (lEDIObjectID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS
                    strSQL = GetUpdateSQL()
                    ' The UPDATE's WHERE clause uses lEDIObjectID, so the key must still belong to
                    ' the loaded row at this point.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                ' An unchanged object returns True without any database call.
                Case SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                    SaveToDB = True
                    Exit Function

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        ' Every failure above lands here: the specific message set before the jump comes first,
        ' then the text of ErrorToString(). The status is left as it was.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     Delete
    ' 说明:
    '     根据条件从数据库删除对象
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来删除数据。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        ' Same key fallback as in LoadFromDB; a cleared object (key -1) fails with a message and
        ' makes no database call.
        If lKey < 0 Then
            lKey = lEDIObjectID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so it is placed into the statement as a plain number.
            strSQL = "Delete From SysEDIObject Where EDIObjectID= " & lKey & ""
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS

                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Runs after any successful delete, even when lKey named a different row from the loaded
        ' one. For example, an object holding row 7 that calls Delete(3) removes row 3 and still
        ' clears itself to key -1.
        Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     LoadDataFromDB
    ' 说明:
    '     根据Key从数据库装载数据
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    根据Key来装载实际的数据内容。
    ' ***********************************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As Recordset

        On Error GoTo ErrorHandler

        ' Select * pulls every column; the field reads below pick the columns by name.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysEDIObject Where EDIObjectID = " & lKey, False)

        ' No row exists for the key, so the recordset is closed and False is returned; LoadFromDB
        ' treats this as a failure.
        If rsData.EOF() Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numeric columns go through SB_MyVal, text columns through SB_MyTrim and the date through
        ' DB_MyDate. The private fields are written directly, so ChangeObjStatus is not triggered
        ' while loading.
        lEDIObjectID = G_objService.SB_MyVal(rsData.Fields("EDIObjectID").Value)
        lEDIRuleIdx = G_objService.SB_MyVal(rsData.Fields("EDIRuleIdx").Value)
        strEDIDesc = G_objService.SB_MyTrim(rsData.Fields("EDIDesc").Value)
        lEDIType = G_objService.SB_MyVal(rsData.Fields("EDIType").Value)
        strObjectNo = G_objService.SB_MyTrim(rsData.Fields("ObjectNo").Value)
        lRowStart = G_objService.SB_MyVal(rsData.Fields("RowStart").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        lExcelType = G_objService.SB_MyVal(rsData.Fields("ExcelType").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        rsData.Close()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Closes the recordset only if it was opened before the failure, for example when reading
        ' a column throws.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then
            rsData.Close()
        End If
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     GetUpdateSQL
    ' 说明:
    '     生成用于更新对象的SQL语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  SQL语句
    ' 描述:
    ' ***********************************************************************************************
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' The key is left out of the SET list and used only in the WHERE clause, so an update
        ' never changes EDIObjectID.
        strSQL = "Update SysEDIObject Set "
        strSQL = strSQL & "EDIRuleIdx=" & lEDIRuleIdx & ","
        ' Text values pass through SB_FormatSQLString and are wrapped in single quotes; numbers go
        ' in unquoted.
        strSQL = strSQL & "EDIDesc='" & G_objService.SB_FormatSQLString(strEDIDesc) & "',"
        strSQL = strSQL & "EDIType=" & lEDIType & ","
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "RowStart=" & lRowStart & ","
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as zero-padded year-month-day text with a 24-hour time (MM is the
        ' month, mm the minutes, HH the hours), the same format GetInsertSQL uses.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExcelType=" & lExcelType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ""
        strSQL = strSQL & " Where EDIObjectID=" & lEDIObjectID

        GetUpdateSQL = strSQL

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     GetInsertSQL
    ' 说明:
    '     生成用于新增对象的SQL语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  SQL语句
    ' 描述:
    ' ***********************************************************************************************
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is not listed; SaveToDB gets the new key back from DB_GetInsertID.
        strSQL = "Insert Into SysEDIObject ("
        strSQL = strSQL & "EDIRuleIdx,"
        strSQL = strSQL & "EDIDesc,"
        strSQL = strSQL & "EDIType,"
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "RowStart,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ExcelType,"
        strSQL = strSQL & "ValidFlag"
        ' The value list must keep the same order as the nine column names above, so adding a
        ' column means adding it in both places.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lEDIRuleIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDIDesc) & "',"
        strSQL = strSQL & lEDIType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & lRowStart & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lExcelType & ","
        strSQL = strSQL & lValidFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     ClearData
    ' 说明:
    '     清除数据，并置为新增状态
    ' 参数:
    '    [输入]  bCopy - 是否是复制状态，空串相当于False。
    '    [输出]
    '    [返回]
    ' 描述:
    ' ***********************************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Called by the constructor, by failed loads and by successful deletes. Every field
        ' returns to its default and the status returns to NEW.
        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS

        lEDIObjectID = -1
        lEDIRuleIdx = 0
        strEDIDesc = ""
        lEDIType = 0
        strObjectNo = ""
        lRowStart = 0
        strMakingPersonNo = ""
        ' Option Strict Off lets this text literal convert implicitly to a Date.
        dtMakingDate = "1900-01-01"
        lExcelType = 0
        lValidFlag = 0

    End Sub

    ' ***********************************************************************************************
    ' 函数:
    '     SetDefaultNew
    ' 说明:
    '     初始化为新增状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]
    ' 描述:
    ' ***********************************************************************************************
    Private Sub SetDefaultNew()

        ' 置为新增状态
        Call ClearData()

    End Sub

    ' ***********************************************************************************************
    ' 函数:
    '     ChangeObjStatus
    ' 说明:
    '     调整对象状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]
    ' 描述:
    '    当数据改变后，相应的调整状态到修改状态。
    ' ***********************************************************************************************
    Private Sub ChangeObjStatus()

        ' Only OK moves to MOD. NEW stays NEW so the row is still inserted, and MOD and DELETED
        ' are left unchanged.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            Case SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS
            Case SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS  ' 修改状态
            Case SysConst.SysObjStatusConstants.SYSDATA_DELETED_STATUS
        End Select

    End Sub

End Class
