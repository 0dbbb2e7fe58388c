Option Strict Off
Option Explicit On
Imports CalvoBex
''' <summary>
''' Holds one PriceDisDest row, which pairs a pricing port ID with a discharge ID under the key
''' PriDisDestID, and moves it to and from the database through G_objService. Every database method
''' checks that connection first, and on failure returns False and appends text to ErrorMessage. A
''' status field decides what saving does: ClearData marks the record New, a load or a successful
''' save marks it Flag, and changing a field of a Flag record marks it Update. SaveToDB then
''' inserts, updates or does nothing to match. CopyFromDB turns a loaded row back into a New record,
''' so the next save inserts a duplicate.
''' </summary>
Public Class PriceDisDest
    Inherits CalvoBex.SysBaseCargo

    '**********************************************
    '                      成员变量
    '**********************************************
    ' 错误信息
    Private strErrorMsg As String
    ' 对象状态
    Private lObjStatus As SysConst.SysObjStatusConstants

    ' 关键字
    Private lPriDisDestID As Integer

    ' 字段内容
    Private lPriPortID As Integer
    Private lPriDischargeID As Integer

    ' 类代码
    Private Sub Class_Initialize_Renamed()
        ' ClearData sets the status to New and every ID to -1, so a fresh object saves as an
        ' insert.
        SetDefaultNew() ' 缺省
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Returns False and keeps the previous connection when objSvc is not connected; the load, save
    ''' and delete methods all use G_objService, so call this first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' 对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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

    Public Property PriDisDestID() As Integer
        Get
            PriDisDestID = lPriDisDestID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not call ChangeObjStatus, so assigning only the
            ' key never turns a saved record into an update.
            lPriDisDestID = Value
        End Set
    End Property

    Public Property PriPortID() As Integer
        Get
            PriPortID = lPriPortID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value leaves the status alone; a different value moves Flag to
            ' Update.
            If lPriPortID <> Value Then
                lPriPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriDischargeID() As Integer
        Get
            PriDischargeID = lPriDischargeID
        End Get
        Set(ByVal Value As Integer)
            If lPriDischargeID <> Value Then
                lPriDischargeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 从数据库中载入对象
    Public Function LoadFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        On Error GoTo L1

        ' A negative key falls back to the current ID. If that is also negative, as after
        ' ClearData, the function returns False without a message and without clearing data. Zero
        ' is accepted as a key.
        If lKey < 0 Then lKey = lPriDisDestID
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then

            If LoadDataFromDB(lKey) Then
                lPriDisDestID = lKey
                LoadFromDB = True
            Else
                ' A missing row is treated as an error and goes to L1.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful read; marking the record unchanged makes SaveToDB a
        ' no-op until a field changes.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusFlag

        Exit Function
L1:
        ' Every failure resets the fields to -1 and the status to New, so a failed load never
        ' leaves a half-filled record.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' 从数据库中载入对象和拷贝保存
    Public Function CopyFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean

        If lKey < 0 Then lKey = lPriDisDestID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPriDisDestID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusFlag Then
            lPriDisDestID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                ' Resetting the key to -1 makes the copy stop pointing at the source row.
                lPriDisDestID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ' 保存到数据库中
    Public Function SaveToDB() As Boolean
        ' 检查错误
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' 新增加到数据库中
                    strSQL = GetInsertSQL()
                    ' The ID returned for the new row becomes the key; a value of 0 or less counts
                    ' as failure.
                    lPriDisDestID = G_objService.DB_GetInsertID(strSQL, False)

                    If lPriDisDestID > 0 Then
                        ' 设置新状态
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusFlag
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusUpdate
                    ' 更新数据库中数据
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' 设置新状态
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusFlag
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusFlag
                    ' 未修改直接返回即可
                    SaveToDB = True
                ' Any other status, such as SysObjStatusDelete, is rejected.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        ' The ErrorToString text is appended to any message set above. This class never clears
        ' strErrorMsg, so the text builds up across calls.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = (-1)) As Boolean
        ' 检查错误
        On Error GoTo L1

        ' As in LoadFromDB, a negative key falls back to the current ID; if both are negative, the
        ' call fails with a message.
        If lKey < 0 Then lKey = lPriDisDestID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Example: key 12 gives "Delete PriceDisDest Where PriDisDestID= 12".
            strSQL = "Delete PriceDisDest Where PriDisDestID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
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

        ' After a successful delete the object becomes a blank New record.
        ClearData()
        Exit Function
L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '######################################################################
    '#                 内部使用函数
    '######################################################################
    ' 载入所有数据
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        '检查错误
        On Error GoTo L0

        ' 查询数据库中的所有内容
        Dim rsTmp As ADODB.Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From PriceDisDest Where PriDisDestID = " & lKey, False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True

            ' Only the two value columns are read here; LoadFromDB sets the key after this returns
            ' True.
            lPriPortID = G_objService.SB_MyVal(rsTmp.Fields("PriPortID").Value)
            lPriDischargeID = G_objService.SB_MyVal(rsTmp.Fields("PriDischargeID").Value)
            rsTmp.Close()

            Exit Function
        End If

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = (False)
    End Function

    ' 产生更新SQL
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update PriceDisDest Set "
        ' Example: port 5, discharge 7 and key 12 give "Update PriceDisDest Set
        ' PriPortID=5,PriDischargeID=7 Where PriDisDestID=12".
        strSQL = strSQL & "PriPortID=" & lPriPortID & ","
        strSQL = strSQL & "PriDischargeID=" & lPriDischargeID & ""
        strSQL = strSQL & " Where PriDisDestID=" & lPriDisDestID
        GetUpdateSQL = strSQL
    End Function

    ' 产生插入SQL
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is left out, and SaveToDB takes the new key from DB_GetInsertID. Example:
        ' port 5 and discharge 7 give "Insert Into PriceDisDest (PriPortID,PriDischargeID)
        ' Values(5,7)".
        strSQL = "Insert Into PriceDisDest ("
        strSQL = strSQL & "PriPortID,"
        strSQL = strSQL & "PriDischargeID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriPortID & ","
        strSQL = strSQL & lPriDischargeID & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' -1 marks every ID as unset, which the load, copy and delete methods read as having no key.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = (False))
        ' 调入状态
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

        ' 关键字
        lPriDisDestID = (-1)

        ' 字段内容
        lPriPortID = (-1)
        lPriDischargeID = (-1)
    End Sub

    Private Sub SetDefaultNew()

        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' 改变对象的状态
        Select Case lObjStatus
            ' New and Update stay as they are, so an unsaved record still inserts and a changed
            ' one still updates; Delete is also left alone.
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusUpdate
            Case SysConst.SysObjStatusConstants.SysObjStatusFlag
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUpdate
            Case SysConst.SysObjStatusConstants.SysObjStatusDelete
        End Select
    End Sub
End Class
