' Maps one row of the TsTranship table, keyed by the integer TsTranshpID, onto an object holding
' port codes, flags, ordering values, a distance and a time. SetService stores the server object
' used by every database call and accepts it only when it reports a connection, so it must be
' called before loading or saving. Setters for the data columns move a loaded object to the
' modified state, and SaveToDB reads that state to choose an INSERT, an UPDATE or nothing. The ID
' is -1 when the object holds no record. Inserts let the database assign the ID and read it back,
' and CopyFromDB resets it so that a copy carries no key.
Option Strict Off
Option Explicit On
Imports System
Imports CalvoBex
Public Class TsTranship
    Inherits CalvoBex.SysBaseCargo

    '类变量定义
    Private lObjStatus As SysConst.SysObjStatusConstants              '对象状态
    Private strErrorMsg As String                           '结果错误信息

    ''' <summary>
    ''' Holds -1 when the object has no database row. LoadFromDB and Delete treat any negative value
    ''' as no key.
    ''' </summary>
    Private lTsTranshpID As Integer                '自动序列号
    Private strLoadingPortNo As String                 '起运口岸代码
    Private strDischargePortNo As String                 '转港口岸代码
    Private strDeliveryPortNo As String                 '交货口岸代码
    Private lDefaultFlag As Integer                 '默认标志
    Private lNetCount As Integer                 '优先顺序
    Private lValidFlag As Integer                 '有效标志
    Private strLinerNo As String                 '船运公司代码
    Private lOrderIdx As Integer                 '优先级别
    Private cKMS As Decimal                 '转运里程
    Private cTimes As Decimal                 '耗时

    ''' <summary>
    ''' Rejects a disconnected server with False and leaves the stored service unchanged.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' 类公开属性定义

    ' 对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Sets the status directly without calling ChangeObjStatus, so a caller can override
            ' which path SaveToDB takes.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' 自动序列号
    Public Property TsTranshpID() As Integer
        Get
            TsTranshpID = lTsTranshpID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, changing the ID does not call ChangeObjStatus, so a loaded
            ' object stays Loaded. GetUpdateSQL keys on this field, so a save after a later data
            ' change updates whatever row the new ID names.
            lTsTranshpID = Value
        End Set
    End Property

    ' 起运口岸代码
    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            ' Each data setter marks the object changed only when the value actually differs, so
            ' reassigning an equal value keeps it Loaded.
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 转港口岸代码
    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 交货口岸代码
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 默认标志
    Public Property DefaultFlag() As Integer
        Get
            DefaultFlag = lDefaultFlag
        End Get
        Set(ByVal Value As Integer)
            If lDefaultFlag <> Value Then
                lDefaultFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 优先顺序
    Public Property NetCount() As Integer
        Get
            NetCount = lNetCount
        End Get
        Set(ByVal Value As Integer)
            If lNetCount <> Value Then
                lNetCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 有效标志
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船运公司代码
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 优先级别
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 转运里程
    Public Property KMS() As Decimal
        Get
            KMS = cKMS
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison treats 1.0 and 1.00 as equal, so that assignment does not mark
            ' the object modified.
            If cKMS <> Value Then
                cKMS = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 耗时
    Public Property Times() As Decimal
        Get
            Times = cTimes
        End Get
        Set(ByVal Value As Decimal)
            If cTimes <> Value Then
                cTimes = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ' 功能方法定义

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        On Error GoTo EH_Err

        ' A negative or omitted key falls back to the current ID. ClearData sets the ID to -1, so
        ' a fresh or cleared object returns False here unless a key is passed. A key of 0 is not
        ' rejected.
        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' The ID is assigned only after the row was found and read. Example: LoadFromDB(5) on
            ' a new object queries row 5 and, on a hit, sets the ID from -1 to 5.
            If LoadDataFromDB(lKey) = True Then
                lTsTranshpID = lKey
                LoadFromDB = True
            Else
                GoTo EH_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If
        lObjStatus = 1
        Exit Function

' Every failure, including a missing row, clears all fields and sets the ID back to -1, so the
' object afterwards holds no record. The appended runtime message can be empty when no exception
' occurred.
EH_Err:
        Call ClearData(False)
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTsTranshpID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded Then
            lTsTranshpID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lTsTranshpID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        '对当前数据进行增加，更新，写入等操作
        'True：成功， False：失败

        Dim strSQL As String

        On Error GoTo EH_Err

        If (G_objService.DB_IsConnect = True) Then
            ' New inserts, Modifyed updates, Loaded returns True with no database call, and any
            ' other status fails. On success the status becomes Loaded, so repeated saves without
            ' changes do nothing.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_New
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT, and its result becomes the new ID. A value
                    ' of 0 or below counts as failure and stays in the field, so after a failed
                    ' insert the ID is no longer -1.
                    lTsTranshpID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsTranshpID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo EH_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
                    strSQL = GetUpdateSQL()
                    ' The update succeeds or fails on DB_ExecUpdateSQL's return value alone.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo EH_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo EH_Err
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If

        Exit Function

' A failed save keeps field values and status, so it can be retried. ErrorMessage holds the
' literal message followed by any runtime error text.
EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除当前关键字值对应的数据库数据，如果没有提供主关键字，则删除当前已加载的数据
        'True：成功， False：失败

        Dim strSQL As String

        On Error GoTo EH_Err

        ' Example: for an object loaded with ID 12, Delete() removes row 12. Delete(30) removes
        ' row 30 but still clears this object at the end.
        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If (G_objService.DB_IsConnect = True) Then
            ' The key is an Integer, so it is concatenated unquoted with no escaping.
            strSQL = "Delete From TsTranship Where " + _
                            "TsTranshpID= " & lKey

            ' True comes from DB_ExecUpdateSQL alone, regardless of how many rows matched.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo EH_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If

        ' Resets the fields, sets the ID to -1 and leaves status New after a successful delete.
        Call ClearData(False)
        Exit Function

EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        Dim rsTmp As ADODB.Recordset

        On Error GoTo EH_Err

        ' The integer key is concatenated into the query as a number.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsTranship Where " + _
                               "TsTranshpID = " & lKey, False)

        ' With no row, the method returns False and closes the recordset without writing any field
        ' or message.
        If rsTmp.EOF = True Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        strLoadingPortNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadingPortNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(rsTmp.Fields("DischargePortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryPortNo").Value)
        ' Numeric columns pass through SB_MyVal and string columns through SB_MyTrim before
        ' landing in the private fields. These writes bypass the setters, so loading leaves the
        ' status alone.
        lDefaultFlag = G_objService.SB_MyVal(rsTmp.Fields("DefaultFlag").Value)
        lNetCount = G_objService.SB_MyVal(rsTmp.Fields("NetCount").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTmp.Fields("LinerNo").Value)
        lOrderIdx = G_objService.SB_MyVal(rsTmp.Fields("OrderIdx").Value)
        cKMS = G_objService.SB_MyVal(rsTmp.Fields("KMS").Value)
        cTimes = G_objService.SB_MyVal(rsTmp.Fields("Times").Value)
        rsTmp.Close()

        Exit Function

EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Closes the recordset only if it exists and is still open, so a failing query does not
        ' raise a second error here.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        '取得更新数据库记录的SQL语句

        Dim strTmpSQL As String

        strTmpSQL = "Update TsTranship Set "
        strTmpSQL = strTmpSQL + "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strTmpSQL = strTmpSQL + "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strTmpSQL = strTmpSQL + "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        ' Integer and Decimal fields are concatenated unquoted, while strings are escaped and
        ' quoted.
        strTmpSQL = strTmpSQL + "DefaultFlag=" & lDefaultFlag & ","
        strTmpSQL = strTmpSQL + "NetCount=" & lNetCount & ","
        strTmpSQL = strTmpSQL + "ValidFlag=" & lValidFlag & ","
        strTmpSQL = strTmpSQL + "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strTmpSQL = strTmpSQL + "OrderIdx=" & lOrderIdx & ","
        strTmpSQL = strTmpSQL + "KMS=" & cKMS & ","
        strTmpSQL = strTmpSQL + "Times=" & cTimes & ""


        ' The ID appears only in the WHERE clause, so an update never changes it.
        strTmpSQL = strTmpSQL + " Where " + _
                    "TsTranshpID=" & lTsTranshpID
        GetUpdateSQL = strTmpSQL
    End Function

    Private Function GetInsertSQL() As String
        '取得新增数据库记录的SQL语句

        Dim strTmpSQL As String

        ' TsTranshpID is left out of the column list, and its value comes back from DB_GetInsertID
        ' in SaveToDB.
        strTmpSQL = "Insert Into TsTranship ("
        strTmpSQL = strTmpSQL + "LoadingPortNo,"
        strTmpSQL = strTmpSQL + "DischargePortNo,"
        strTmpSQL = strTmpSQL + "DeliveryPortNo,"
        strTmpSQL = strTmpSQL + "DefaultFlag,"
        strTmpSQL = strTmpSQL + "NetCount,"
        strTmpSQL = strTmpSQL + "ValidFlag,"
        strTmpSQL = strTmpSQL + "LinerNo,"
        strTmpSQL = strTmpSQL + "OrderIdx,"
        strTmpSQL = strTmpSQL + "KMS,"
        strTmpSQL = strTmpSQL + "Times"

        strTmpSQL = strTmpSQL + ") Values("
        ' Values follow the column list above in the same order. Adding a column means adding it
        ' at the same position in both halves, and also in GetUpdateSQL, LoadDataFromDB and
        ' ClearData.
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strTmpSQL = strTmpSQL & lDefaultFlag & ","
        strTmpSQL = strTmpSQL & lNetCount & ","
        strTmpSQL = strTmpSQL & lValidFlag & ","
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strTmpSQL = strTmpSQL & lOrderIdx & ","
        strTmpSQL = strTmpSQL & cKMS & ","
        strTmpSQL = strTmpSQL & cTimes & ""

        strTmpSQL = strTmpSQL + ")"
        GetInsertSQL = strTmpSQL
    End Function

    ''' <summary>
    ''' Resets every column field to empty or zero and the ID to -1. strErrorMsg is not reset, so
    ''' old error text remains.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '将类数值全部清0

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_New


        lTsTranshpID = -1
        strLoadingPortNo = ""
        strDischargePortNo = ""
        strDeliveryPortNo = ""
        lDefaultFlag = 0
        lNetCount = 0
        lValidFlag = 0
        strLinerNo = ""
        lOrderIdx = 0
        cKMS = 0
        cTimes = 0
    End Sub

    Private Sub SetDefaultNew()
        '修改为缺省新增方式

        Call ClearData(False)
    End Sub

    Private Sub ChangeObjStatus()
        '更新参数状态

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_New
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                ' Only Loaded changes, to Modifyed. New stays New so an unsaved object is still
                ' inserted, and Modifyed and Deleted are left as they are.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Deleted
        End Select
    End Sub

    ''' <summary>
    ''' Each new instance starts with status New, zeroed fields and ID -1, so LoadFromDB needs an
    ''' explicit key.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

End Class
