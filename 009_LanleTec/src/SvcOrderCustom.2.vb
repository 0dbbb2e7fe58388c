' Holds one row of the SvcOrderCustom table, the customs clearance and inspection details of an
' order, in private fields exposed through properties, and reads, inserts, updates and deletes
' that row through G_objService. A status field drives saving: ClearData makes the object New,
' LoadFromDB makes it Loaded, and each property setter that sees a real change moves Loaded to
' Changed through ChangeObjStatus. SaveToDB then issues an INSERT for New, an UPDATE for Changed
' and nothing for Loaded. G_objService must refer to a connected server, which SetService assigns,
' before any database method is called, since every read and write goes through it. Failures
' return False and leave text in strErrorMsg, read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst


''' <summary>
''' One instance maps to at most one SvcOrderCustom row, identified by lOrderCustomID; -1 there
''' means the object is not tied to a stored row.
''' </summary>
Public Class SvcOrderCustom
    Inherits CalvoBex.SysBaseCargo

    '===============================================
    '对象状态
    Dim lObjStatus As SysObjStatusConstants

    '错误信息
    Dim strErrorMsg As String

    '=========================================================
    '=========实例对象的数据模型========

    '编号
    Dim lOrderCustomID As Integer

    '清关形式
    Dim lCustomType As Integer

    '清关代理号
    Dim strCustomAgentNo As String

    '清关结果选项
    Dim lCustomResultType As Integer

    '清关备注
    Dim strCustomNote As String

    '交货地
    Dim lCustomDestType As Integer

    '单证取回方式: sys0033
    Dim lDocGetType As Integer

    '单证取回时间
    Dim strDocGetTime As String

    '单证联系人
    Dim strDocGetContactor As String

    '单证地址
    Dim strDocGetAddress As String

    '单证电话
    Dim strDocGetTel As String

    '过港通关日期
    Dim dtOverPortDate As Date


    '过关日期
    Dim dtOverCusDate As Date

    '查验代理号
    Dim strCheckAgentNo As String

    '查验备注
    Dim strCheckNote As String

    '通关凭证选项
    Dim lCustomDocIndex As Integer

    '通关单证号码
    Dim strCustomRefCode As String

    '预录入号码
    Dim strCustomPreCode As String

    '清关司录入日期
    Dim dtCustomCommitDate As Date

    '清关审单日期
    Dim dtCustomExmDate As Date

    '清关审批完成日期
    Dim dtCustomExmRlsDate As Date

    '清关完成日期
    Dim dtCustomOverDate As Date

    '清关放行日期
    Dim dtCustomTaxDate As Date

    '报关员
    Dim strCustomStaffName As String

    '查验凭证选项
    Dim strCheckRefCode As String

    '查验录入日期
    Dim dtCheckCommitDate As Date

    '查验审单日期
    Dim dtCheckExmDate As Date

    '查验审批完成日期
    Dim dtCheckExmRlsDate As Date

    '查验方式
    Dim lCheckInspectType As Integer

    '放行方式
    Dim lCheckUnInspectType As Integer

    '查验内容项目
    Dim strCheckSubCode1 As String
    ''' <summary>
    ''' Together with strCheckSubCode1 these are six independent inspection item codes, each stored
    ''' in its own column of the same name rather than in a list.
    ''' </summary>
    Dim strCheckSubCode2 As String
    Dim strCheckSubCode3 As String
    Dim strCheckSubCode4 As String
    Dim strCheckSubCode5 As String
    Dim strCheckSubCode6 As String

    '查验人
    Dim strCheckStaffName As String

    '清关形式
    Dim lCheckType As Integer

    '结果选择
    Dim lCheckResultType As Integer

    '=====================================================
    Public Sub New()

        ' Through SetDefaultNew and ClearData, a fresh object starts as New with ID -1, integer
        ' codes -1, empty strings and dates of 1900-01-01. Saving it unchanged would insert a row
        ' holding exactly those defaults.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The server is stored only when DB_IsConnect reports a live connection. On False,
    ''' G_objService keeps whatever it held before, so callers must check the result before using
    ''' the database methods.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc

            Return True
        Else
            Return False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' Reports the value last set by ClearData, LoadFromDB, SaveToDB, Delete, CopyFromDB,
            ' ChangeObjStatus or the setter below.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' This setter writes the status directly and skips ChangeObjStatus, so a caller can
            ' force any state. Setting Changed makes the next SaveToDB send an UPDATE, and setting
            ' Loaded makes it a no-op that still returns True.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' ClearData does not reset this text, and the error handlers append ErrorToString to
            ' whatever it already holds, so text from an earlier failed call can appear in front
            ' of the current one.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '编号
    Public Property OrderCustomID() As Integer
        Get
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so changing the key
            ' alone never marks the object Changed. The value is the default key for LoadFromDB,
            ' CopyFromDB and Delete, and it forms the WHERE clause of GetUpdateSQL. For example,
            ' setting 25 and then calling LoadFromDB() reads row 25.
            lOrderCustomID = value
        End Set
    End Property

    '清关形式
    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal value As Integer)
            ' Every data setter follows this pattern: it compares first and only then stores and
            ' calls ChangeObjStatus. Assigning the value a property already holds therefore leaves
            ' a Loaded object Loaded, and SaveToDB will not write it.
            If lCustomType <> value Then
                lCustomType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关代理号
    Public Property CustomAgentNo() As String
        Get
            CustomAgentNo = strCustomAgentNo
        End Get
        Set(ByVal value As String)
            ' With string operands, VB's <> treats Nothing and "" as equal. Assigning Nothing to a
            ' field that holds "" therefore counts as no change and does not mark the object
            ' Changed.
            If strCustomAgentNo <> value Then
                strCustomAgentNo = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关结果选项
    Public Property CustomResultType() As Integer
        Get
            CustomResultType = lCustomResultType
        End Get
        Set(ByVal value As Integer)
            If lCustomResultType <> value Then
                lCustomResultType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关备注
    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal value As String)
            If strCustomNote <> value Then
                strCustomNote = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '交货地: sys0033
    Public Property CustomDestType() As Integer
        Get
            CustomDestType = lCustomDestType
        End Get
        Set(ByVal value As Integer)
            ' The value is stored in the CustomDestType column as an unquoted integer, and -1 is
            ' the cleared default.
            If lCustomDestType <> value Then
                lCustomDestType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证取回方式
    Public Property DocGetType() As Integer
        Get
            DocGetType = lDocGetType
        End Get
        Set(ByVal value As Integer)
            If lDocGetType <> value Then
                lDocGetType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证取回时间
    Public Property DocGetTime() As String
        Get
            DocGetTime = strDocGetTime
        End Get
        Set(ByVal value As String)
            If strDocGetTime <> value Then
                strDocGetTime = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证联系人
    Public Property DocGetContactor() As String
        Get
            DocGetContactor = strDocGetContactor
        End Get
        Set(ByVal value As String)
            If strDocGetContactor <> value Then
                strDocGetContactor = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证地址
    Public Property DocGetAddress() As String
        Get
            DocGetAddress = strDocGetAddress
        End Get
        Set(ByVal value As String)
            If strDocGetAddress <> value Then
                strDocGetAddress = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证电话
    Public Property DocGetTel() As String
        Get
            DocGetTel = strDocGetTel
        End Get
        Set(ByVal value As String)
            If strDocGetTel <> value Then
                strDocGetTel = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '过港通关日期
    Public Property OverPortDate() As Date
        Get
            OverPortDate = dtOverPortDate
        End Get
        Set(ByVal value As Date)
            ' Dates compare by full value, time included. A value that differs only in its time
            ' part still marks the object Changed.
            If dtOverPortDate <> value Then
                dtOverPortDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '过关日期
    Public Property OverCusDate() As Date
        Get
            OverCusDate = dtOverCusDate
        End Get
        Set(ByVal value As Date)
            If dtOverCusDate <> value Then
                dtOverCusDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验代理号
    Public Property CheckAgentNo() As String
        Get
            CheckAgentNo = strCheckAgentNo
        End Get
        Set(ByVal value As String)
            If strCheckAgentNo <> value Then
                strCheckAgentNo = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验备注
    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal value As String)
            If strCheckNote <> value Then
                strCheckNote = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '通关凭证: sys0005
    '1	委托书 
    '2	商业发票(send) 
    '3	报关单
    '4	装箱单(send)
    '5	货物厂单(send)
    '6	其他 
    Public Property CustomDocIndex() As Integer
        Get
            CustomDocIndex = lCustomDocIndex
        End Get
        Set(ByVal value As Integer)
            ' The stored integer is written unquoted to CustomDocIndex. After ClearData it is -1,
            ' which lies outside the listed 1 to 6.
            If lCustomDocIndex <> value Then
                lCustomDocIndex = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '通关单证号码
    Public Property CustomRefCode() As String
        Get
            CustomRefCode = strCustomRefCode
        End Get
        Set(ByVal value As String)
            If strCustomRefCode <> value Then
                strCustomRefCode = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '预录入号码
    Public Property CustomPreCode() As String
        Get
            CustomPreCode = strCustomPreCode
        End Get
        Set(ByVal value As String)
            If strCustomPreCode <> value Then
                strCustomPreCode = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关司录入日期
    Public Property CustomCommitDate() As Date
        Get
            CustomCommitDate = dtCustomCommitDate
        End Get
        Set(ByVal value As Date)
            ' Like every date field here, this one holds 1900-01-01 after ClearData, and that
            ' value is written as-is if the property is never set before saving.
            If dtCustomCommitDate <> value Then
                dtCustomCommitDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关审单日期
    Public Property CustomExmDate() As Date
        Get
            CustomExmDate = dtCustomExmDate
        End Get
        Set(ByVal value As Date)
            If dtCustomExmDate <> value Then
                dtCustomExmDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关审批完成日期
    Public Property CustomExmRlsDate() As Date
        Get
            CustomExmRlsDate = dtCustomExmRlsDate
        End Get
        Set(ByVal value As Date)
            If dtCustomExmRlsDate <> value Then
                dtCustomExmRlsDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关完成日期
    Public Property CustomOverDate() As Date
        Get
            CustomOverDate = dtCustomOverDate
        End Get
        Set(ByVal value As Date)
            If dtCustomOverDate <> value Then
                dtCustomOverDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关放行日期
    Public Property CustomTaxDate() As Date
        Get
            CustomTaxDate = dtCustomTaxDate
        End Get
        Set(ByVal value As Date)
            If dtCustomTaxDate <> value Then
                dtCustomTaxDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '报关员
    Public Property CustomStaffName() As String
        Get
            CustomStaffName = strCustomStaffName
        End Get
        Set(ByVal value As String)
            If strCustomStaffName <> value Then
                strCustomStaffName = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验凭证选项
    Public Property CheckRefCode() As String
        Get
            CheckRefCode = strCheckRefCode
        End Get
        Set(ByVal value As String)
            If strCheckRefCode <> value Then
                strCheckRefCode = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验录入日期
    Public Property CheckCommitDate() As Date
        Get
            CheckCommitDate = dtCheckCommitDate
        End Get
        Set(ByVal value As Date)
            If dtCheckCommitDate <> value Then
                dtCheckCommitDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验审单日期
    Public Property CheckExmDate() As Date
        Get
            CheckExmDate = dtCheckExmDate
        End Get
        Set(ByVal value As Date)
            If dtCheckExmDate <> value Then
                dtCheckExmDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验审批完成日期
    Public Property CheckExmRlsDate() As Date
        Get
            CheckExmRlsDate = dtCheckExmRlsDate
        End Get
        Set(ByVal value As Date)
            If dtCheckExmRlsDate <> value Then
                dtCheckExmRlsDate = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验方式
    Public Property CheckInspectType() As Integer
        Get
            CheckInspectType = lCheckInspectType
        End Get
        Set(ByVal value As Integer)
            If lCheckInspectType <> value Then
                lCheckInspectType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '放行方式
    Public Property CheckUnInspectType() As Integer
        Get
            CheckUnInspectType = lCheckUnInspectType
        End Get
        Set(ByVal value As Integer)
            If lCheckUnInspectType <> value Then
                lCheckUnInspectType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验内容项目 sys0031
    Public Property CheckSubCode1() As String
        Get
            CheckSubCode1 = strCheckSubCode1
        End Get
        Set(ByVal value As String)
            ' An empty string is a valid value here and is written to the column as '' by both SQL
            ' builders.
            If strCheckSubCode1 <> value Then
                strCheckSubCode1 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckSubCode2 through CheckSubCode6 repeat the CheckSubCode1 pattern, each backed by its own
    ''' field and column.
    ''' </summary>
    Public Property CheckSubCode2() As String
        Get
            CheckSubCode2 = strCheckSubCode2
        End Get
        Set(ByVal value As String)
            If strCheckSubCode2 <> value Then
                strCheckSubCode2 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckSubCode3() As String
        Get
            CheckSubCode3 = strCheckSubCode3
        End Get
        Set(ByVal value As String)
            If strCheckSubCode3 <> value Then
                strCheckSubCode3 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckSubCode4() As String
        Get
            CheckSubCode4 = strCheckSubCode4
        End Get
        Set(ByVal value As String)
            If strCheckSubCode4 <> value Then
                strCheckSubCode4 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckSubCode5() As String
        Get
            CheckSubCode5 = strCheckSubCode5
        End Get
        Set(ByVal value As String)
            If strCheckSubCode5 <> value Then
                strCheckSubCode5 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckSubCode6() As String
        Get
            CheckSubCode6 = strCheckSubCode6
        End Get
        Set(ByVal value As String)
            If strCheckSubCode6 <> value Then
                strCheckSubCode6 = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '查验人
    Public Property CheckStaffName() As String
        Get
            CheckStaffName = strCheckStaffName
        End Get
        Set(ByVal value As String)
            If strCheckStaffName <> value Then
                strCheckStaffName = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '清关形式 sys0037
    Public Property CheckType() As Integer
        Get
            CheckType = lCheckType
        End Get
        Set(ByVal value As Integer)
            ' This is distinct from CustomType; it has its own field and its own CheckType column,
            ' although both carry the same label.
            If lCheckType <> value Then
                lCheckType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '结果选择
    Public Property CheckResultType() As Integer
        Get
            CheckResultType = lCheckResultType
        End Get
        Set(ByVal value As Integer)
            If lCheckResultType <> value Then
                lCheckResultType = value

                ChangeObjStatus()
            End If
        End Set
    End Property

#Region "对象功能"
    ''' <summary>
    ''' Reads the row with the given key into this object and marks it Loaded. When no key is passed
    ''' (-1), the current lOrderCustomID is used, so LoadFromDB() re-reads the row the object
    ''' already points at.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo SvcOrderCustom_LoadFrom_Err

        If lKey < 0 Then
            lKey = lOrderCustomID
        End If

        ' A new or cleared object has ID -1. LoadFromDB() on it returns False here without
        ' touching strErrorMsg or any field.
        If lKey < 0 Then
            Return False
        End If

        ' The result is set to False before the connection check, so every exit below that is not
        ' explicitly successful reports failure.
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' A missing row makes LoadDataFromDB return False without setting a message, so the
            ' caller gets False with strErrorMsg unchanged. LoadDataFromDB handles its own runtime
            ' errors, so they never reach the handler below. Any fields read before such an error
            ' keep their new values, while the ID and status stay as they were.
            If LoadDataFromDB(lKey) Then
                ' The key is adopted only after a successful read, so a failed load never repoints
                ' the object at a different row.
                lOrderCustomID = lKey
                LoadFromDB = True
            Else
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' The status becomes Loaded even if the object was Changed, because the row's values have
        ' just replaced any unsaved edits.
        lObjStatus = SysObjStatusConstants.cstObjLoaded

        Exit Function

SvcOrderCustom_LoadFrom_Err:
        ' Reached on errors raised here, such as from the connection check. Every field is reset,
        ' leaving a New object with ID -1, and the function returns False.
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()

        Exit Function
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it from that row, so the next SaveToDB inserts a duplicate
    ''' under a new key. For example, after LoadFromDB(12), CopyFromDB(12) takes the shortcut below:
    ''' the ID becomes -1 and the status New, and SaveToDB then stores a copy with the key returned
    ''' by DB_GetInsertID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lOrderCustomID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' When this key is already loaded and unedited, the fields already match the row, so it is
        ' not read again; as on the reload path, the ID drops to -1 and the status flips to New. A
        ' Changed record does not take this shortcut: it is reloaded, and unsaved edits are lost.
        If lKey = lOrderCustomID And lObjStatus = SysObjStatusConstants.cstObjLoaded Then
            lOrderCustomID = -1
            lObjStatus = SysObjStatusConstants.cstObjNew

            Return True
        End If

        ' LoadFromDB sets the ID to the key and the status to Loaded, and both are overwritten
        ' right after. On failure the object is left as LoadFromDB left it: unchanged, partly read
        ' or fully cleared.
        If LoadFromDB(lKey) Then
            lOrderCustomID = -1

            lObjStatus = SysObjStatusConstants.cstObjNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True when the stored row matches the
    ''' fields afterward. The Loaded case counts as success without touching the database.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo SvcOrderCustom_SaveTo_Err

        SaveToDB = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            '判断是增加还是更新对象
            Select Case lObjStatus
                Case SysObjStatusConstants.cstObjNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and its return value becomes the key. Only a
                    ' value above 0 is treated as success. Otherwise lOrderCustomID keeps that
                    ' returned value and the status stays New, so calling SaveToDB again attempts
                    ' another INSERT.
                    lOrderCustomID = G_objService.DB_GetInsertID(strSQL, False)

                    If lOrderCustomID > 0 Then
                        lObjStatus = SysObjStatusConstants.cstObjLoaded

                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"

                        Exit Function
                    End If
                Case SysObjStatusConstants.cstObjChanged
                    ' The UPDATE targets lOrderCustomID, so the ID must still be the key of the
                    ' row that was loaded. Changing OrderCustomID beforehand would overwrite a
                    ' different row with these values.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful update the object matches the row again, so further
                        ' saves without edits are no-ops.
                        lObjStatus = SysObjStatusConstants.cstObjLoaded

                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"

                        Exit Function
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent.
                Case SysObjStatusConstants.cstObjLoaded
                    SaveToDB = True
                ' Any other status, such as cstObjEmpty, is rejected. ChangeObjStatus never moves
                ' Empty to Changed, so only the ObjStatus setter can make such an object savable.
                Case Else
                    strErrorMsg = "当前对象状态错误!"

                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"

            Exit Function
        End If

        Exit Function

SvcOrderCustom_SaveTo_Err:
        ' Reached on runtime errors such as a failure inside DB_GetInsertID or DB_ExecUpdateSQL.
        ' The status is left untouched, so a New or Changed object can be saved again.
        strErrorMsg = strErrorMsg & ErrorToString()

        Exit Function
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with lOrderCustomID when no key is passed. After a
    ''' successful delete this object is always cleared, even when the deleted key is not the one it
    ''' held. For example, Delete(7) on an object holding row 12 removes row 7 and also blanks this
    ''' object's row-12 data.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo SvcOrderCustom_Delete_Err

        If lKey < 0 Then
            lKey = lOrderCustomID
        End If

        ' A cleared object (ID -1) called with no key stops here with a message and sends nothing
        ' to the database.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        ' This checks that the row exists without reading it into this object's fields. A missing
        ' row fails here, before any delete is sent. This read happens before the connection check
        ' below.
        If Not RecordExists(lKey) Then
            Delete = False
            strErrorMsg = "LoadDataFromDB错误!"

            Exit Function
        End If

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String

            ' The key is an Integer, so it is concatenated as a plain number, e.g. "... Where
            ' OrderCustomID= 7".
            strSQL = "Delete From SvcOrderCustom Where OrderCustomID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status is set to New here, but ClearData below sets it again along with
                ' every field.
                lObjStatus = SysObjStatusConstants.cstObjNew

                Delete = True
            Else
                ' On failure the fields are kept, so the object still describes the row it held.
                strErrorMsg = "删除数据错误!"

                Exit Function
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"

            Exit Function
        End If

        ' Runs only on the success path. It resets all fields, sets the ID to -1 and the status to
        ' New, and leaves strErrorMsg as it was.
        ClearData()

        Exit Function

SvcOrderCustom_Delete_Err:
        ' A runtime error can arrive after the row was already deleted. In that case the fields
        ' are not cleared and the function returns False.
        strErrorMsg = strErrorMsg & ErrorToString()

        Exit Function
    End Function
#End Region

    ''' <summary>
    ''' Selects the row by key through DB_ExecSelectSQL and copies each column into its field.
    ''' Integers pass through SB_MyVal, strings through SB_MyTrim and dates through DB_MyDate. It
    ''' never sets lOrderCustomID or lObjStatus; LoadFromDB and RecordExists decide what a
    ''' successful read means.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo SvcOrderCustom_LoadData_Err

        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From SvcOrderCustom Where OrderCustomID= " & lKey, False)
        ' An empty result returns False before any field is assigned, so on a missing row the
        ' object keeps its previous data. No message is set in this case.
        If rs.EOF Then
            LoadDataFromDB = False
            CloseRecordset(rs)

            Exit Function
        End If

        ' The success value is set before the columns are read, so if any read raises an error,
        ' the handler below overrides it with False.
        LoadDataFromDB = True

        ' Each read looks the column up by name. A renamed or missing column raises an error that
        ' the handler catches, leaving the earlier fields already overwritten.
        lCustomType = G_objService.SB_MyVal(rs.Fields("CustomType").Value)

        '清关代理号
        strCustomAgentNo = G_objService.SB_MyTrim(rs.Fields("CustomAgentNo").Value)

        '清关结果选项
        lCustomResultType = G_objService.SB_MyVal(rs.Fields("CustomResultType").Value)

        '清关备注
        strCustomNote = G_objService.SB_MyTrim(rs.Fields("CustomNote").Value)

        '交货地
        lCustomDestType = G_objService.SB_MyVal(rs.Fields("CustomDestType").Value)

        '单证取回方式 sys0033
        lDocGetType = G_objService.SB_MyVal(rs.Fields("DocGetType").Value)

        '单证取回时间
        strDocGetTime = G_objService.SB_MyTrim(rs.Fields("DocGetTime").Value)

        '单证联系人
        strDocGetContactor = G_objService.SB_MyTrim(rs.Fields("DocGetContactor").Value)

        '单证地址
        strDocGetAddress = G_objService.SB_MyTrim(rs.Fields("DocGetAddress").Value)

        '单证电话
        strDocGetTel = G_objService.SB_MyTrim(rs.Fields("DocGetTel").Value)

        '过港通关日期
        dtOverPortDate = G_objService.DB_MyDate(rs.Fields("OverPortDate").Value)


        '过关日期
        dtOverCusDate = G_objService.DB_MyDate(rs.Fields("OverCusDate").Value)

        '查验代理号
        strCheckAgentNo = G_objService.SB_MyTrim(rs.Fields("CheckAgentNo").Value)

        '查验备注
        strCheckNote = G_objService.SB_MyTrim(rs.Fields("CheckNote").Value)

        '通关凭证选项
        lCustomDocIndex = G_objService.SB_MyVal(rs.Fields("CustomDocIndex").Value)

        '通关单证号码
        strCustomRefCode = G_objService.SB_MyTrim(rs.Fields("CustomRefCode").Value)

        '预录入号码
        strCustomPreCode = G_objService.SB_MyTrim(rs.Fields("CustomPreCode").Value)

        '清关司录入日期
        dtCustomCommitDate = G_objService.DB_MyDate(rs.Fields("CustomCommitDate").Value)

        '清关审单日期
        dtCustomExmDate = G_objService.DB_MyDate(rs.Fields("CustomExmDate").Value)

        '清关审批完成日期
        dtCustomExmRlsDate = G_objService.DB_MyDate(rs.Fields("CustomExmRlsDate").Value)

        '清关完成日期
        dtCustomOverDate = G_objService.DB_MyDate(rs.Fields("CustomOverDate").Value)

        '清关放行日期
        dtCustomTaxDate = G_objService.DB_MyDate(rs.Fields("CustomTaxDate").Value)

        '报关员
        strCustomStaffName = G_objService.SB_MyTrim(rs.Fields("CustomStaffName").Value)

        '查验凭证选项
        strCheckRefCode = G_objService.SB_MyTrim(rs.Fields("CheckRefCode").Value)

        '查验录入日期
        dtCheckCommitDate = G_objService.DB_MyDate(rs.Fields("CheckCommitDate").Value)

        '查验审单日期
        dtCheckExmDate = G_objService.DB_MyDate(rs.Fields("CheckExmDate").Value)

        '查验审批完成日期
        dtCheckExmRlsDate = G_objService.DB_MyDate(rs.Fields("CheckExmRlsDate").Value)

        '查验方式
        lCheckInspectType = G_objService.SB_MyVal(rs.Fields("CheckInspectType").Value)

        '放行方式
        lCheckUnInspectType = G_objService.SB_MyVal(rs.Fields("CheckUnInspectType").Value)

        '查验内容项目
        strCheckSubCode1 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode1").Value)
        strCheckSubCode2 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode2").Value)
        strCheckSubCode3 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode3").Value)
        strCheckSubCode4 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode4").Value)
        strCheckSubCode5 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode5").Value)
        strCheckSubCode6 = G_objService.SB_MyTrim(rs.Fields("CheckSubCode6").Value)

        '查验人
        strCheckStaffName = G_objService.SB_MyTrim(rs.Fields("CheckStaffName").Value)

        '清关形式
        lCheckType = G_objService.SB_MyVal(rs.Fields("CheckType").Value)

        '结果选择
        lCheckResultType = G_objService.SB_MyVal(rs.Fields("CheckResultType").Value)

        ' The recordset is closed only after every field has been copied, because the field values
        ' are read from the open recordset.
        CloseRecordset(rs)
        '==========================================
        Exit Function

SvcOrderCustom_LoadData_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rs may still be Nothing if DB_ExecSelectSQL failed, which CloseRecordset tolerates.
        CloseRecordset(rs)

        Exit Function
    End Function

    Private Function RecordExists(ByVal lKey As Integer) As Boolean
        ' The row is read into a separate object, so this object's fields stay as they are.
        Dim objCheck As New SvcOrderCustom
        objCheck.SetService(G_objService)
        ' The result is True only when a row with this key is found and read without error. Any
        ' message the temporary object collects stays in that object, not in this one's
        ' strErrorMsg.
        RecordExists = objCheck.LoadDataFromDB(lKey)
    End Function

    Private Sub CloseRecordset(ByVal rs As Recordset)
        If Not rs Is Nothing Then
            ' ADODB State is a bit mask, so the open bit is tested with And rather than by
            ' equality. A recordset that is already closed is left alone instead of raising an
            ' error from Close.
            If (rs.State And ObjectStateEnum.adStateOpen) <> 0 Then rs.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds one UPDATE that rewrites all 38 data columns from the current fields, whether or not
    ''' each was edited. Strings are quoted after SB_FormatSQLString, integers are written unquoted,
    ''' and dates use the yyyy-MM-dd HH:mm:ss pattern; for example, the cleared default becomes
    ''' '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update SvcOrderCustom Set "

        strSQL = strSQL & "CustomType =" & lCustomType & ","
        strSQL = strSQL & "CustomAgentNo ='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & "CustomResultType =" & lCustomResultType & ","
        strSQL = strSQL & "CustomNote ='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "CustomDestType =" & lCustomDestType & ","
        strSQL = strSQL & "DocGetType =" & lDocGetType & ","
        strSQL = strSQL & "DocGetTime ='" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strSQL = strSQL & "DocGetContactor ='" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strSQL = strSQL & "DocGetAddress ='" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strSQL = strSQL & "DocGetTel ='" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        strSQL = strSQL & "OverPortDate ='" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverCusDate ='" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckAgentNo ='" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strSQL = strSQL & "CheckNote ='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "CustomDocIndex =" & lCustomDocIndex & ","
        strSQL = strSQL & "CustomRefCode ='" & G_objService.SB_FormatSQLString(strCustomRefCode) & "',"
        strSQL = strSQL & "CustomPreCode ='" & G_objService.SB_FormatSQLString(strCustomPreCode) & "',"
        strSQL = strSQL & "CustomCommitDate ='" & Format(dtCustomCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomExmDate ='" & Format(dtCustomExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomExmRlsDate ='" & Format(dtCustomExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomOverDate ='" & Format(dtCustomOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomTaxDate ='" & Format(dtCustomTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomStaffName ='" & G_objService.SB_FormatSQLString(strCustomStaffName) & "',"
        strSQL = strSQL & "CheckRefCode ='" & G_objService.SB_FormatSQLString(strCheckRefCode) & "',"
        strSQL = strSQL & "CheckCommitDate ='" & Format(dtCheckCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckExmDate ='" & Format(dtCheckExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckExmRlsDate ='" & Format(dtCheckExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckInspectType =" & lCheckInspectType & ","
        strSQL = strSQL & "CheckUnInspectType =" & lCheckUnInspectType & ","
        strSQL = strSQL & "CheckSubCode1 ='" & G_objService.SB_FormatSQLString(strCheckSubCode1) & "',"
        strSQL = strSQL & "CheckSubCode2 ='" & G_objService.SB_FormatSQLString(strCheckSubCode2) & "',"
        strSQL = strSQL & "CheckSubCode3 ='" & G_objService.SB_FormatSQLString(strCheckSubCode3) & "',"
        strSQL = strSQL & "CheckSubCode4 ='" & G_objService.SB_FormatSQLString(strCheckSubCode4) & "',"
        strSQL = strSQL & "CheckSubCode5 ='" & G_objService.SB_FormatSQLString(strCheckSubCode5) & "',"
        strSQL = strSQL & "CheckSubCode6 ='" & G_objService.SB_FormatSQLString(strCheckSubCode6) & "',"
        strSQL = strSQL & "CheckStaffName ='" & G_objService.SB_FormatSQLString(strCheckStaffName) & "',"
        strSQL = strSQL & "CheckType =" & lCheckType & ","
        ' The last assignment carries no trailing comma, so any column added after it must move
        ' the comma here.
        strSQL = strSQL & "CheckResultType =" & lCheckResultType & ""

        'Where
        strSQL = strSQL & " Where OrderCustomID =" & lOrderCustomID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT of the same 38 columns in the same order as GetUpdateSQL. OrderCustomID is
    ''' left out because the key is generated by the database and read back by DB_GetInsertID in
    ''' SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into SvcOrderCustom ("

        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "CustomAgentNo,"
        strSQL = strSQL & "CustomResultType,"
        strSQL = strSQL & "CustomNote,"
        strSQL = strSQL & "CustomDestType,"
        strSQL = strSQL & "DocGetType,"
        strSQL = strSQL & "DocGetTime,"
        strSQL = strSQL & "DocGetContactor,"
        strSQL = strSQL & "DocGetAddress,"
        strSQL = strSQL & "DocGetTel,"
        strSQL = strSQL & "OverPortDate,"
        strSQL = strSQL & "OverCusDate,"
        strSQL = strSQL & "CheckAgentNo,"
        strSQL = strSQL & "CheckNote,"
        strSQL = strSQL & "CustomDocIndex,"
        strSQL = strSQL & "CustomRefCode,"
        strSQL = strSQL & "CustomPreCode,"
        strSQL = strSQL & "CustomCommitDate,"
        strSQL = strSQL & "CustomExmDate,"
        strSQL = strSQL & "CustomExmRlsDate,"
        strSQL = strSQL & "CustomOverDate,"
        strSQL = strSQL & "CustomTaxDate,"
        strSQL = strSQL & "CustomStaffName,"
        strSQL = strSQL & "CheckRefCode,"
        strSQL = strSQL & "CheckCommitDate,"
        strSQL = strSQL & "CheckExmDate,"
        strSQL = strSQL & "CheckExmRlsDate,"
        strSQL = strSQL & "CheckInspectType,"
        strSQL = strSQL & "CheckUnInspectType,"
        strSQL = strSQL & "CheckSubCode1,"
        strSQL = strSQL & "CheckSubCode2,"
        strSQL = strSQL & "CheckSubCode3,"
        strSQL = strSQL & "CheckSubCode4,"
        strSQL = strSQL & "CheckSubCode5,"
        strSQL = strSQL & "CheckSubCode6,"
        strSQL = strSQL & "CheckStaffName,"
        strSQL = strSQL & "CheckType,"
        strSQL = strSQL & "CheckResultType"
        ' From here the values must follow the column list above one-for-one. Adding, removing or
        ' reordering a column on one side only would shift every later value into the wrong
        ' column.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lCustomType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL = strSQL & lCustomResultType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & lCustomDestType & ","
        strSQL = strSQL & lDocGetType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        strSQL = strSQL & "'" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & lCustomDocIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomRefCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomPreCode) & "',"
        strSQL = strSQL & "'" & Format(dtCustomCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomStaffName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckRefCode) & "',"
        strSQL = strSQL & "'" & Format(dtCheckCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCheckExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCheckExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lCheckInspectType & ","
        strSQL = strSQL & lCheckUnInspectType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode4) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode5) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubCode6) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckStaffName) & "',"
        strSQL = strSQL & lCheckType & ","
        ' The final value carries no trailing comma, which matches the final column name
        ' CheckResultType.
        strSQL = strSQL & lCheckResultType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an unsaved blank. The status becomes New and the ID -1, integer codes
    ''' become -1, strings become empty and dates become 1900-01-01. These defaults are what
    ''' SaveToDB writes for any field the caller leaves unset. strErrorMsg and G_objService are not
    ''' touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.cstObjNew

        lOrderCustomID = -1

        lCustomType = -1
        strCustomAgentNo = ""
        lCustomResultType = -1
        strCustomNote = ""
        lCustomDestType = -1
        lDocGetType = -1
        strDocGetTime = ""
        strDocGetContactor = ""
        strDocGetAddress = ""
        strDocGetTel = ""

        ' CDate parses the literal into a Date, which serves as the "no date" value for every date
        ' field.
        dtOverPortDate = CDate("1900-01-01")

        dtOverCusDate = CDate("1900-01-01")

        strCheckAgentNo = ""
        strCheckNote = ""
        lCustomDocIndex = -1
        strCustomRefCode = ""
        strCustomPreCode = ""

        dtCustomCommitDate = CDate("1900-01-01")

        dtCustomExmDate = CDate("1900-01-01")

        dtCustomExmRlsDate = CDate("1900-01-01")

        dtCustomOverDate = CDate("1900-01-01")

        dtCustomTaxDate = CDate("1900-01-01")
        strCustomStaffName = ""
        strCheckRefCode = ""

        dtCheckCommitDate = CDate("1900-01-01")
        dtCheckExmDate = CDate("1900-01-01")
        dtCheckExmRlsDate = CDate("1900-01-01")

        lCheckInspectType = -1
        lCheckUnInspectType = -1
        strCheckSubCode1 = ""
        strCheckSubCode2 = ""
        strCheckSubCode3 = ""
        strCheckSubCode4 = ""
        strCheckSubCode5 = ""
        strCheckSubCode6 = ""
        strCheckStaffName = ""
        lCheckType = -1
        lCheckResultType = -1
    End Sub

    Private Sub SetDefaultNew()

        ' This is the only initialisation the constructor performs, so the defaults in ClearData
        ' are also the defaults of a new object.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded becomes Changed. A New object stays New, so edits made before its first save
    ''' still lead to an INSERT. A Changed object stays Changed, and an Empty one stays Empty, which
    ''' SaveToDB rejects. For example, loading a row and then setting CustomNote to a different text
    ''' turns Loaded into Changed, and the next SaveToDB sends an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.cstObjNew

            Case SysObjStatusConstants.cstObjChanged

            Case SysObjStatusConstants.cstObjLoaded
                lObjStatus = SysObjStatusConstants.cstObjChanged
            Case SysObjStatusConstants.cstObjEmpty

        End Select
    End Sub

End Class
