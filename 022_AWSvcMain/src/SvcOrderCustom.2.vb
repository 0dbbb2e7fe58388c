' Keeps one SvcOrderCustom table row in memory and tracks whether it needs an insert, an update or
' nothing. LoadFromDB fills the fields through LoadDataFromDB and marks the object loaded (Inc).
' Property setters move a loaded object to Modify. SaveToDB reads that status to choose
' GetInsertSQL or GetUpdateSQL, and after an insert it links the new ID to an owner bill. All
' database calls go through G_objService, set by SetService. Failures append text to the
' ErrorMessage buffer instead of raising.
Option Strict Off
Option Explicit On
Imports ADODB

Public Class SvcOrderCustom
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' ClearData runs through SetDefaultNew, so a new instance has status New and OrderCustomID -1,
    ''' and its first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' G_objService is assigned only when the passed service reports a live connection. A False
    ''' result leaves any service already held unchanged, and later calls keep using it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' 初始化 AWSys 服务接口
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "属性定义"
    ' 对象状态 读写属性
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The setter stores any value without checks. Forcing Inc stops a pending save from writing
    ''' anything. Forcing a value other than New, Modify or Inc makes SaveToDB fail with the state
    ''' error.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ' 错误信息 只读属性 
    Dim strErrorMsg As String
    ''' <summary>
    ''' Failing methods append their message here. Nothing in this class resets it, not even
    ''' ClearData, so text from earlier failures stays in front of newer text.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' 自定义编号 读写数据属性
    Dim lOrderCustomID As Integer
    ''' <summary>
    ''' Unlike the data setters, this one does not call ChangeObjStatus. Changing the key alone does
    ''' not mark the object for saving, but a later update's Where clause uses the new key.
    ''' </summary>
    Public Property OrderCustomID() As Integer
        Get
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal Value As Integer)
            lOrderCustomID = Value
        End Set
    End Property

    ' 货代类别 读写数据属性
    Dim lCustomType As Integer
    ''' <summary>
    ''' Every data setter follows this pattern. A changed value calls ChangeObjStatus and an equal
    ''' value does nothing. For example, setting CustomType to 1 when it is already 1 leaves a
    ''' loaded object in Inc, so SaveToDB issues no update.
    ''' </summary>
    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal Value As Integer)
            If Not lCustomType = Value Then
                lCustomType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 货代商 读写数据属性
    Dim strCustomAgentNo As String
    Public Property CustomAgentNo() As String
        Get
            CustomAgentNo = strCustomAgentNo
        End Get
        Set(ByVal Value As String)
            If Not strCustomAgentNo = Value Then
                strCustomAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 报检结果 读写数据属性
    Dim lCustomResultType As Integer
    Public Property CustomResultType() As Integer
        Get
            CustomResultType = lCustomResultType
        End Get
        Set(ByVal Value As Integer)
            If Not lCustomResultType = Value Then
                lCustomResultType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 备注 读写数据属性
    Dim strCustomNote As String
    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If Not strCustomNote = Value Then
                strCustomNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 去向 读写数据属性
    Dim lCustomDestType As Integer
    Public Property CustomDestType() As Integer
        Get
            CustomDestType = lCustomDestType
        End Get
        Set(ByVal Value As Integer)
            If Not lCustomDestType = Value Then
                lCustomDestType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 提取单据方式 读写数据属性
    Dim lDocGetType As Integer
    Public Property DocGetType() As Integer
        Get
            DocGetType = lDocGetType
        End Get
        Set(ByVal Value As Integer)
            If Not lDocGetType = Value Then
                lDocGetType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 提取单据时间 读写数据属性
    Dim strDocGetTime As String
    Public Property DocGetTime() As String
        Get
            DocGetTime = strDocGetTime
        End Get
        Set(ByVal Value As String)
            If Not strDocGetTime = Value Then
                strDocGetTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 联系人 读写数据属性
    Dim strDocGetContactor As String
    Public Property DocGetContactor() As String
        Get
            DocGetContactor = strDocGetContactor
        End Get
        Set(ByVal Value As String)
            If Not strDocGetContactor = Value Then
                strDocGetContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 地址 读写数据属性
    Dim strDocGetAddress As String
    Public Property DocGetAddress() As String
        Get
            DocGetAddress = strDocGetAddress
        End Get
        Set(ByVal Value As String)
            If Not strDocGetAddress = Value Then
                strDocGetAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 电话 读写数据属性
    Dim strDocGetTel As String
    Public Property DocGetTel() As String
        Get
            DocGetTel = strDocGetTel
        End Get
        Set(ByVal Value As String)
            If Not strDocGetTel = Value Then
                strDocGetTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 出询前日期 读写数据属性
    Dim dtOverPortDate As Date
    ''' <summary>
    ''' Dates are compared with the = operator, so only an exactly equal value, including the time
    ''' part, counts as unchanged.
    ''' </summary>
    Public Property OverPortDate() As Date
        Get
            OverPortDate = dtOverPortDate
        End Get
        Set(ByVal Value As Date)
            If dtOverPortDate = Value Then Exit Property
            dtOverPortDate = Value
            ChangeObjStatus()
        End Set
    End Property
    ' 出关日期 读写数据属性
    Dim dtOverCusDate As Date
    Public Property OverCusDate() As Date
        Get
            OverCusDate = dtOverCusDate
        End Get
        Set(ByVal Value As Date)
            If dtOverCusDate = Value Then Exit Property
            dtOverCusDate = Value
            ChangeObjStatus()
        End Set
    End Property

    ' 补充检验者交接单上报用 读写数据属性
    Dim strCheckAgentNo As String
    Public Property CheckAgentNo() As String
        Get
            CheckAgentNo = strCheckAgentNo
        End Get
        Set(ByVal Value As String)
            If Not strCheckAgentNo = Value Then
                strCheckAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 补充检验说明 读写数据属性
    Dim strCheckNote As String
    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If Not strCheckNote = Value Then
                strCheckNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 报关单编号 读写数据属性
    Dim lCustomDocIndex As Integer
    Public Property CustomDocIndex() As Integer
        Get
            CustomDocIndex = lCustomDocIndex
        End Get
        Set(ByVal Value As Integer)
            If Not lCustomDocIndex = Value Then
                lCustomDocIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "公开方法"
    ' 装载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error inside this function jumps to L1, which clears the object. A failed
        ' load therefore never leaves a mix of old and new field values.
        On Error GoTo L1
        ' The default -1 means "reload my own key". For an object that was never saved,
        ' lOrderCustomID is also -1, so the call returns False at once without touching the data.
        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then Return False

        Dim bTemp As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lOrderCustomID = lKey
                bTemp = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Fields read from the row count as unchanged, so the next SaveToDB does nothing until a
        ' setter moves the status to Modify.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc

        Return bTemp

' A missing row, a lost connection and a runtime error all end here. ClearData resets the status
' to New and the ID to -1.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ' 拷贝数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Turns stored data into an unsaved duplicate. The fields stay, but the ID becomes -1 and
        ' the status New, so the next SaveToDB inserts a fresh row.
        Dim bTemp As Boolean

        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then Return False
        ' The reload is skipped only when the object already holds that key unmodified. Example:
        ' after LoadFromDB(42) with no edits, CopyFromDB(42) just sets ID -1 and status New. If
        ' the object had been edited (Modify), the row is reloaded and the edits are lost.
        If lKey = lOrderCustomID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc Then
            lOrderCustomID = -1
            ' 无需重新装载
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            ' 重新装载然后标示为新插入
            bTemp = LoadFromDB(lKey)
            ' A failed reload has already run ClearData through LoadFromDB. The object is left
            ' empty and in status New, not in its earlier state.
            If bTemp Then
                lOrderCustomID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ' 保存数据
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        ' lFromType and lBillKey are used only on the insert path, to tie the new row to its owner
        ' bill. Update and no-change saves ignore them.
        On Error GoTo L1
        Dim bTemp As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' 新建立对象或装载后又更新数据，则作插入操作
                    strSQL = GetInsertSQL()
                    ' OrderCustomID is not in the insert column list. The key comes back from
                    ' DB_GetInsertID, and only a value above zero counts as success.
                    lOrderCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCustomID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc
                        bTemp = True
                        ' The status is already Inc and the ID stored before this link runs. If
                        ' the link fails, the function returns False, but a second SaveToDB sees
                        ' Inc and neither inserts again nor retries the link.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.SvcIDBillOwnerCustomID, lBillKey, lOrderCustomID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
                    ' 对象被修改，则作更新操作
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc
                        bTemp = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded, unchanged object returns True without any SQL. Callers can therefore
                ' save every object without checking it first.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc
                    ' 没有变化 ，直接返回
                    bTemp = True
                ' Only New, Modify and Inc are saved. Any other status set through ObjStatus ends
                ' here with False.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bTemp

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ' 删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Without an argument, deletes the row of the current ID. With an explicit key, it deletes
        ' that row, but the object's own data is still cleared afterward.
        On Error GoTo L1
        Dim bTemp As Boolean
        Dim strSQL As String
        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then
            bTemp = False
            strErrorMsg = "请输入编号!"
            Return bTemp
        End If
        bTemp = False
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so it is concatenated as plain digits. A key with no matching
            ' row still counts as success if DB_ExecUpdateSQL reports success.
            strSQL = "Delete SvcOrderCustom Where OrderCustomID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                bTemp = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bTemp = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the in-memory object becomes a blank new record with ID -1.
        ' Saving it afterward inserts a new row, not the deleted one.
        ClearData()
        Return bTemp

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

#End Region

#Region "私有方法"
    ''' <summary>
    ''' Returns False for a missing row without writing an error message. Only runtime errors add
    ''' text here. The caller decides what to do with the False result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bTemp As Boolean
        Dim rsTemp As Recordset
        ' Selects every column but reads fields by name below, so the column order in the table
        ' does not matter.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderCustom Where OrderCustomID = " & lKey, False)
        ' EOF right after the query means no row matched the key. The recordset is closed before
        ' leaving so it is not left open.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            bTemp = True
        End If

        ' Integer columns pass through SB_MyVal and text columns through SB_MyTrim on the service.
        ' Both take the raw field value before it reaches the private fields.
        lCustomType = G_objService.SB_MyVal(rsTemp.Fields("CustomType").Value)
        strCustomAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomAgentNo").Value)
        lCustomResultType = G_objService.SB_MyVal(rsTemp.Fields("CustomResultType").Value)
        strCustomNote = G_objService.SB_MyTrim(rsTemp.Fields("CustomNote").Value)
        lCustomDestType = G_objService.SB_MyVal(rsTemp.Fields("CustomDestType").Value)
        lDocGetType = G_objService.SB_MyVal(rsTemp.Fields("DocGetType").Value)
        strDocGetTime = G_objService.SB_MyTrim(rsTemp.Fields("DocGetTime").Value)
        strDocGetContactor = G_objService.SB_MyTrim(rsTemp.Fields("DocGetContactor").Value)
        strDocGetAddress = G_objService.SB_MyTrim(rsTemp.Fields("DocGetAddress").Value)
        strDocGetTel = G_objService.SB_MyTrim(rsTemp.Fields("DocGetTel").Value)
        ' Date columns go through DB_MyDate. Writing directly to the fields bypasses the setters,
        ' so loading does not trigger ChangeObjStatus.
        dtOverPortDate = G_objService.DB_MyDate(rsTemp.Fields("OverPortDate").Value)
        dtOverCusDate = G_objService.DB_MyDate(rsTemp.Fields("OverCusDate").Value)
        strCheckAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("CheckAgentNo").Value)
        strCheckNote = G_objService.SB_MyTrim(rsTemp.Fields("CheckNote").Value)
        lCustomDocIndex = G_objService.SB_MyVal(rsTemp.Fields("CustomDocIndex").Value)
        rsTemp.Close()

        Return bTemp

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset may be Nothing if the query itself failed, or still open if a field read
        ' failed. It is closed only when it exists and is open.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update statement. Numbers go in unquoted, text goes in quotes after
    ''' SB_FormatSQLString, and dates go in quotes in a fixed format. For example, CustomType 2 adds
    ''' "CustomType=2,".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        GetUpdateSQL = "Update SvcOrderCustom Set "
        GetUpdateSQL = GetUpdateSQL & "CustomType=" & lCustomType & ","
        GetUpdateSQL = GetUpdateSQL & "CustomAgentNo='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomResultType=" & lCustomResultType & ","
        GetUpdateSQL = GetUpdateSQL & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomDestType=" & lCustomDestType & ","
        GetUpdateSQL = GetUpdateSQL & "DocGetType=" & lDocGetType & ","
        GetUpdateSQL = GetUpdateSQL & "DocGetTime='" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        GetUpdateSQL = GetUpdateSQL & "DocGetContactor='" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        GetUpdateSQL = GetUpdateSQL & "DocGetAddress='" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        GetUpdateSQL = GetUpdateSQL & "DocGetTel='" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        ' The fixed "yyyy-MM-dd HH:mm:ss" pattern writes the same text whatever the machine's
        ' regional settings. For example, the cleared default becomes '1900-01-01 00:00:00'.
        GetUpdateSQL = GetUpdateSQL & "OverPortDate='" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "OverCusDate='" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "CheckAgentNo='" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomDocIndex=" & lCustomDocIndex & ""
        ' The Where clause uses the current lOrderCustomID. Updating an object whose ID is still
        ' -1 would match no row.
        GetUpdateSQL = GetUpdateSQL & " Where OrderCustomID=" & lOrderCustomID
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order, field for field. Adding a
    ''' column means adding it in both places, and in GetUpdateSQL, LoadDataFromDB and ClearData as
    ''' well.
    ''' </summary>
    Private Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into SvcOrderCustom ("
        GetInsertSQL = GetInsertSQL & "CustomType,"
        GetInsertSQL = GetInsertSQL & "CustomAgentNo,"
        GetInsertSQL = GetInsertSQL & "CustomResultType,"
        GetInsertSQL = GetInsertSQL & "CustomNote,"
        GetInsertSQL = GetInsertSQL & "CustomDestType,"
        GetInsertSQL = GetInsertSQL & "DocGetType,"
        GetInsertSQL = GetInsertSQL & "DocGetTime,"
        GetInsertSQL = GetInsertSQL & "DocGetContactor,"
        GetInsertSQL = GetInsertSQL & "DocGetAddress,"
        GetInsertSQL = GetInsertSQL & "DocGetTel,"
        GetInsertSQL = GetInsertSQL & "OverPortDate,"
        GetInsertSQL = GetInsertSQL & "OverCusDate,"
        GetInsertSQL = GetInsertSQL & "CheckAgentNo,"
        GetInsertSQL = GetInsertSQL & "CheckNote,"
        GetInsertSQL = GetInsertSQL & "CustomDocIndex"
        GetInsertSQL = GetInsertSQL & ") Values("
        ' Each value is built the same way as in GetUpdateSQL, so a field is written identically
        ' whether it is inserted or updated.
        GetInsertSQL = GetInsertSQL & lCustomType & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        GetInsertSQL = GetInsertSQL & lCustomResultType & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        GetInsertSQL = GetInsertSQL & lCustomDestType & ","
        GetInsertSQL = GetInsertSQL & lDocGetType & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        GetInsertSQL = GetInsertSQL & lCustomDocIndex & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ' 清除数据或者初始化
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' With bCopy True, CustomType and CustomAgentNo keep their values and everything else
        ' resets. Without it, CustomType goes back to 1 and the agent number to empty.
        If Not bCopy Then
            lCustomType = 1
            strCustomAgentNo = ""
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        lOrderCustomID = -1
        lCustomResultType = 0
        strCustomNote = ""
        lCustomDestType = 0
        lDocGetType = 0
        strDocGetTime = ""
        strDocGetContactor = ""
        strDocGetAddress = ""
        strDocGetTel = ""
        ' With Option Strict Off, the string is converted to a Date at run time. This value is the
        ' "no date" default that GetInsertSQL and GetUpdateSQL later format.
        dtOverPortDate = "1900-01-01"
        dtOverCusDate = "1900-01-01"
        strCheckAgentNo = ""
        strCheckNote = ""
        lCustomDocIndex = 0
    End Sub

    ''' <summary>
    ''' The constructor's only setup step, delegating to ClearData with bCopy False.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. It is what lets SaveToDB know a loaded row
    ''' must be rewritten.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 从装载改成更新
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

            ' Only a loaded object becomes Modify. A New object stays New, so editing an unsaved
            ' record still leads to an insert, not an update.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInc
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDeleted

        End Select
    End Sub

#End Region

End Class
