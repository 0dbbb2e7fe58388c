' Holds one row of the SysMonthTabDtl table in memory and keeps it in step with the database
' through G_objService, which SetService sets only when the given server is connected. Besides its
' own key, the row carries a type, a group index and a MonthTabID value, the column SysMonthTab is
' keyed on. lObjStatus decides what SaveToDB does: New inserts, Edit updates, Load writes nothing.
' LoadFromDB and a successful save set Load, ClearData and Delete set New, and a changed data
' property moves Load to Edit. Each public operation returns False on failure and appends text to
' ErrorMessage instead of throwing.
Option Strict On
Option Explicit On 

Imports CalvoBex.SysConst

Public Class SysMonthTabDtl
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' State read by SaveToDB to choose between INSERT, UPDATE and no write.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ' Property Variables:
    Private strErrorMsg As String
    ' 错误信息

    Private lMonthTabDtlID As Integer
    Private lMonthTabDtlType As Integer
    ' Default Property Values:
    Const lMonthTabDtlTypeDefault = 0
    ''' <summary>
    ''' Unlike the other data fields it has no default constant: ClearData sets it to -1, and a
    ''' detail saved without assigning it inserts -1 into the MonthTabID column.
    ''' </summary>
    Private lMonthTabID As Integer
    Private lMonthGrpIdx As Integer
    ' Default Property Values:
    Const lMonthGrpIdxDefault = 0

    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' On False the previously held server stays in G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus, so a caller can force an UPDATE or an INSERT on the
    ''' next SaveToDB.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '=====================================================================
    '   错误信息
    '
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '=====================================================================
    '   数据库操作接口/属性
    '
    ' 月份标签明细注册号
    Public Property MonthTabDtlID() As Integer
        Get
            MonthTabDtlID = lMonthTabDtlID
        End Get
        Set(ByVal Value As Integer)
            lMonthTabDtlID = Value
        End Set
    End Property
    ' 月份标签明细类型
    Public Property MonthTabDtlType() As Integer
        Get
            MonthTabDtlType = lMonthTabDtlType
        End Get
        Set(ByVal Value As Integer)
            If lMonthTabDtlType <> Value Then
                lMonthTabDtlType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 所属标签
    Public Property MonthTabID() As Integer
        Get
            MonthTabID = lMonthTabID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the tab counts as an edit like any other data field, so a loaded detail
            ' moved to another tab is written by the next SaveToDB.
            If lMonthTabID <> Value Then
                lMonthTabID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 标签组编号
    Public Property MonthGrpIdx() As Integer
        Get
            MonthGrpIdx = lMonthGrpIdx
        End Get
        Set(ByVal Value As Integer)
            If lMonthGrpIdx <> Value Then
                lMonthGrpIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the current key when lKey is omitted or negative, and returns False without any message
    ''' if both are negative.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lMonthTabDtlID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row or an error clears the object to New with key -1, so stale values
            ' never survive a failed load.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lMonthTabDtlID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
        Exit Function
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' After LoadFromDB(5), CopyFromDB() reuses the loaded values without reading again, sets the
    ''' key to -1 and the status to New, and the next SaveToDB inserts a second detail with the same
    ''' MonthTabID; any other key is loaded first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMonthTabDtlID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMonthTabDtlID _
                And lObjStatus = SysObjStatusConstants.SysObjStatus_Load Then
            lMonthTabDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lMonthTabDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' The status only changes on success, so a failed save can be retried as is.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The database assigns the key; a returned value of zero or less is treated as
                    ' a failed insert and stays in lMonthTabDtlID.
                    lMonthTabDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMonthTabDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatus_Edit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Load
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatus_Load
                    SaveToDB = True
                ' None or any unknown status ends here, and ChangeObjStatus never moves an object
                ' out of None.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' On success the object is cleared even when lKey named a different row from the one it holds;
    ''' with no usable key it returns False with a prompt message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lMonthTabDtlID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysMonthTabDtl Where MonthTabDtlID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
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
        ' Reached only after the DELETE succeeded.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Copies the first matching row into the type, tab and group fields, returns False with no
    ''' message when nothing matches, and closes the recordset on each way out.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysMonthTabDtl Where MonthTabDtlID = " & CStr(lKey), False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lMonthTabDtlType = CInt(G_objService.SB_MyVal((rsData.Fields("MonthTabDtlType").Value)))
        lMonthTabID = CInt(G_objService.SB_MyVal((rsData.Fields("MonthTabID").Value)))
        lMonthGrpIdx = CInt(G_objService.SB_MyVal((rsData.Fields("MonthGrpIdx").Value)))
        rsData.Close()

        Exit Function
L0:
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' For example, type 1, MonthTabID 12, group 2 and key 5 give: Update SysMonthTabDtl Set
    ''' MonthTabDtlType=1,MonthTabID=12,MonthGrpIdx=2 Where MonthTabDtlID=5.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysMonthTabDtl Set "
        strSQL = strSQL & "MonthTabDtlType=" & CStr(lMonthTabDtlType) & ","
        strSQL = strSQL & "MonthTabID=" & CStr(lMonthTabID) & ","
        strSQL = strSQL & "MonthGrpIdx=" & CStr(lMonthGrpIdx) & ""
        strSQL = strSQL & " Where MonthTabDtlID=" & CStr(lMonthTabDtlID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Columns and values must stay in the same order; MonthTabDtlID is left out because
    ''' DB_GetInsertID returns the key the database assigns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysMonthTabDtl ("
        strSQL = strSQL & "MonthTabDtlType,"
        strSQL = strSQL & "MonthTabID,"
        strSQL = strSQL & "MonthGrpIdx"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lMonthTabDtlType) & ","
        strSQL = strSQL & CStr(lMonthTabID) & ","
        strSQL = strSQL & CStr(lMonthGrpIdx) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the key and MonthTabID to -1, the type and group to their defaults and the status to
    ''' New, leaving the error text as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        lMonthTabDtlID = -1
        lMonthTabDtlType = lMonthTabDtlTypeDefault
        lMonthTabID = -1
        lMonthGrpIdx = lMonthGrpIdxDefault
    End Sub
    Private Sub SetDefaultNew()
        '==============================================================
        '   根据需要，在这里可以设置相关的默认值
        '
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Load moves, to Edit; New stays New so edits before the first save still go out as an
    ''' INSERT.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New
            Case SysObjStatusConstants.SysObjStatus_Edit
            Case SysObjStatusConstants.SysObjStatus_Load
                lObjStatus = SysObjStatusConstants.SysObjStatus_Edit
            Case SysObjStatusConstants.SysObjStatus_None
        End Select
    End Sub
End Class
