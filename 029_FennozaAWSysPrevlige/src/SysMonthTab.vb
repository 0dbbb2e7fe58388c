' Holds one row of the SysMonthTab table in memory and moves it to and from the database through
' G_objService, which SetService must fill with a connected server before any load, save or
' delete. The lObjStatus field drives persistence: ClearData and Delete leave it New, LoadFromDB
' and a successful SaveToDB leave it Load, and a changed value in any data property setter turns
' Load into Edit via ChangeObjStatus. SaveToDB then issues an INSERT for New and an UPDATE for
' Edit, and writes nothing for Load. Failures are reported by returning False and appending text
' to ErrorMessage rather than by throwing.
Option Strict On
Option Explicit On 

Imports CalvoBex.SysConst

Public Class SysMonthTab
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Persistence state read by SaveToDB; only ClearData, LoadFromDB, CopyFromDB, SaveToDB,
    ''' Delete, ChangeObjStatus and the ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ' Property Variables:
    Private strErrorMsg As String
    ' 错误信息

    Private lMonthTabID As Integer
    Private lMonthTabType As Integer
    ' Default Property Values:
    Const lMonthTabTypeDefault = 0
    Private strTabCaption As String
    ' Default Property Values:
    Const strTabCaptionDefault = ""
    Private lTabCaptionIdx As Integer
    ' Default Property Values:
    Const lTabCaptionIdxDefault = 0
    Private lValidFlag As Integer
    ' Default Property Values:
    Const lValidFlagDefault = 0
    Private lOrderIndex As Integer
    ' Default Property Values:
    Const lOrderIndexDefault = 0

    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' On False, G_objService keeps whatever server it held before.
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
    ''' Setting this bypasses ChangeObjStatus, so a caller can force Edit to make SaveToDB issue an
    ''' UPDATE, or New to make it INSERT.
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
    ' 月份标签注册号
    Public Property MonthTabID() As Integer
        Get
            MonthTabID = lMonthTabID
        End Get
        Set(ByVal Value As Integer)
            lMonthTabID = Value
        End Set
    End Property
    ' 标签类别号
    Public Property MonthTabType() As Integer
        Get
            MonthTabType = lMonthTabType
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change marks the object dirty; assigning the same value keeps a Load
            ' object in Load, so SaveToDB writes nothing.
            If lMonthTabType <> Value Then
                lMonthTabType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 标签
    Public Property TabCaption() As String
        Get
            TabCaption = strTabCaption
        End Get
        Set(ByVal Value As String)
            If strTabCaption <> Value Then
                strTabCaption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 标签编号
    Public Property TabCaptionIdx() As Integer
        Get
            TabCaptionIdx = lTabCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lTabCaptionIdx <> Value Then
                lTabCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 设置
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 排序
    Public Property OrderIndex() As Integer
        Get
            OrderIndex = lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex <> Value Then
                lOrderIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads the row for lKey, or for the current MonthTabID when lKey is omitted or negative, and
    ''' binds the object to it with status Load.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lMonthTabID
        End If
        ' With no usable key the function returns False without touching the data or the error
        ' text.
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row takes the same path as a database error, where ClearData resets the
            ' object to New with key -1, so a failed load never leaves the previous row's values
            ' behind.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lMonthTabID = lKey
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
    ''' Turns a stored row into an unsaved copy that keeps its values but gets key -1 and status
    ''' New. For example, after LoadFromDB(12), CopyFromDB() skips the read because row 12 is
    ''' already loaded, and the next SaveToDB inserts a second row with the same values and a new
    ''' key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMonthTabID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMonthTabID _
                And lObjStatus = SysObjStatusConstants.SysObjStatus_Load Then
            lMonthTabID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lMonthTabID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' On failure the status is left unchanged, so the same call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The key is not part of the INSERT; the database assigns it and
                    ' DB_GetInsertID returns it, and a value of zero or less counts as a failed
                    ' insert while still being left in lMonthTabID.
                    lMonthTabID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMonthTabID > 0 Then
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
                ' A Load object has no pending changes, so the call succeeds without touching the
                ' database.
                Case SysObjStatusConstants.SysObjStatus_Load
                    SaveToDB = True
                ' This also catches None, which ChangeObjStatus never leaves, so such an object
                ' cannot be saved until its status is set.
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
    ''' Deletes the row for lKey, or for the current key when lKey is negative; on success this
    ''' object is cleared even when lKey named a row other than the one it holds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lMonthTabID
        End If
        ' Returns False with a prompt message and makes no database call.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysMonthTab Where MonthTabID= " & CStr(lKey)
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
        ' Reached only after a successful delete, so the values go back to their defaults and the
        ' key to -1.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Copies the first matching row into every data field except the key, returns False with no
    ''' message when nothing matches, and closes the recordset on each way out.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysMonthTab Where MonthTabID = " & CStr(lKey), False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lMonthTabType = CInt(G_objService.SB_MyVal((rsData.Fields("MonthTabType").Value)))
        strTabCaption = G_objService.SB_MyTrim((rsData.Fields("TabCaption").Value))
        lTabCaptionIdx = CInt(G_objService.SB_MyVal((rsData.Fields("TabCaptionIdx").Value)))
        lValidFlag = CInt(G_objService.SB_MyVal((rsData.Fields("ValidFlag").Value)))
        lOrderIndex = CInt(G_objService.SB_MyVal((rsData.Fields("OrderIndex").Value)))
        rsData.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If rsData IsNot Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Numbers are written as plain text and only the caption is quoted, after SB_FormatSQLString.
    ''' For example, type 2, caption Jan (if the formatter leaves it as is), index 1, flag 1, order
    ''' 3 and key 12 give: Update SysMonthTab Set
    ''' MonthTabType=2,TabCaption='Jan',TabCaptionIdx=1,ValidFlag=1,OrderIndex=3 Where
    ''' MonthTabID=12.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysMonthTab Set "
        strSQL = strSQL & "MonthTabType=" & CStr(lMonthTabType) & ","
        strSQL = strSQL & "TabCaption='" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & "TabCaptionIdx=" & CStr(lTabCaptionIdx) & ","
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "OrderIndex=" & CStr(lOrderIndex) & ""
        strSQL = strSQL & " Where MonthTabID=" & CStr(lMonthTabID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order; MonthTabID is left out
    ''' because the database supplies it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysMonthTab ("
        strSQL = strSQL & "MonthTabType,"
        strSQL = strSQL & "TabCaption,"
        strSQL = strSQL & "TabCaptionIdx,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "OrderIndex"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lMonthTabType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & CStr(lTabCaptionIdx) & ","
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & CStr(lOrderIndex) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Returns the object to a blank New state with key -1 and the default values; the error text
    ''' and G_objService are left as they are.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        lMonthTabID = -1
        lMonthTabType = lMonthTabTypeDefault
        strTabCaption = strTabCaptionDefault
        lTabCaptionIdx = lTabCaptionIdxDefault
        lValidFlag = lValidFlagDefault
        lOrderIndex = lOrderIndexDefault
    End Sub
    Private Sub SetDefaultNew()
        '==============================================================
        '   根据需要，在这里可以设置相关的默认值
        '
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Load moves, to Edit; New stays New so its changes still go out as an INSERT, and Edit
    ''' and None stay as they are.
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
