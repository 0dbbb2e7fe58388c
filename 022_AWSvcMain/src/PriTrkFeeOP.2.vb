' Maps one row of the PriTrkFeeOP table onto an object that knows whether it is new, loaded or
' edited, and writes it back with SQL text it builds itself. A caller first hands in a connected
' SysServer through SetService, then either fills the properties of a fresh object or calls
' LoadFromDB with a key. Every setter except the key's calls ChangeObjStatus, which moves a loaded
' object to the changed state. SaveToDB uses that state to pick the insert text, the update text
' or nothing. The data methods trap runtime errors with On Error and report failure by returning
' False and appending text to ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB
Public Class PriTrkFeeOP
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state read by SaveToDB: OSTATUS_ADDNEW means insert, OSTATUS_CHANGED means update,
    ''' and OSTATUS_DBCONNECT means the fields match the stored row. Any other value makes SaveToDB
    ''' fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text rather than replace it, and ClearData does not reset it,
    ''' so earlier messages stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, -1 while the object has no stored row. SaveToDB fills it from the insert, and
    ''' LoadFromDB from the key it read.
    ''' </summary>
    Private lPriTrkFeeOPID As Integer
    Private lTrkFeeOPType As Integer
    Private strCustomerNo As String
    ''' <summary>
    ''' The seven Decimal amounts are written into the generated SQL unquoted, by plain string
    ''' concatenation.
    ''' </summary>
    Private cFrtFeeMin As Decimal
    Private cFrtFeeRt As Decimal
    Private cFrtFeeWt As Decimal
    Private cFrtFeeVol As Decimal
    Private cFrtFeeQty As Decimal
    Private cFrtFeePercent As Decimal
    Private cFrtFeeBk As Decimal
    Private strFrtFeeFormular As String
    ''' <summary>
    ''' Links to a parent main row and a detail row. ClearData sets both to -1, and that value is
    ''' inserted as-is if the caller never sets them.
    ''' </summary>
    Private lPriTrkMainID As Integer
    Private lPriTrkDetailID As Integer
    Private strTrkFeeGroupNo As String
    '==========================================
    '功能：构造函数
    '==========================================
    Public Sub New()
        ' SetDefaultNew runs after the base constructor, so a new object starts in OSTATUS_ADDNEW
        ' with key -1 and default fields.
        MyBase.New()
        SetDefaultNew()
    End Sub
    '==========================================
    '功能：置所用的服务
    '==========================================
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is stored only when it reports a live connection. On False the previously
        ' held G_objService stays, and each data method checks DB_IsConnect again before use.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '==========================================
    '功能：对象的状态
    '==========================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' A direct assignment skips ChangeObjStatus, so a caller can force the next SaveToDB
            ' into an insert or an update regardless of edits.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property
    '==========================================
    '功能：对象的错误信息
    '==========================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '==========================================
    '功能：PriTrkFeeOPID
    '内部使用，使用者通过LoadFromDB调用设置
    '==========================================
    Public Property PriTrkFeeOPID() As Integer
        Get
            Return lPriTrkFeeOPID
        End Get
        Set(ByVal lValue As Integer)
            ' The key setter does not call ChangeObjStatus, so pointing a loaded object at another
            ' key leaves it OSTATUS_DBCONNECT and SaveToDB writes nothing.
            lPriTrkFeeOPID = lValue
        End Set
    End Property
    '==========================================
    '功能：TrkFeeOPType
    '==========================================
    Public Property TrkFeeOPType() As Integer
        Get
            Return lTrkFeeOPType
        End Get
        Set(ByVal lValue As Integer)
            ' The inequality test guards ChangeObjStatus. Assigning the value the field already
            ' holds leaves a loaded object connected, so SaveToDB issues no update.
            If lTrkFeeOPType <> lValue Then
                lTrkFeeOPType = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：CustomerNo
    '==========================================
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal lValue As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not mark the object changed.
            If strCustomerNo <> lValue Then
                strCustomerNo = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeMin
    '==========================================
    Public Property FrtFeeMin() As Decimal
        Get
            Return cFrtFeeMin
        End Get
        Set(ByVal lValue As Decimal)
            ' Decimal equality ignores scale, so assigning 1.00 over 1.0 does not count as a
            ' change.
            If cFrtFeeMin <> lValue Then
                cFrtFeeMin = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeRt
    '==========================================
    Public Property FrtFeeRt() As Decimal
        Get
            Return cFrtFeeRt
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeeRt <> lValue Then
                cFrtFeeRt = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeWt
    '==========================================
    Public Property FrtFeeWt() As Decimal
        Get
            Return cFrtFeeWt
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeeWt <> lValue Then
                cFrtFeeWt = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeVol
    '==========================================
    Public Property FrtFeeVol() As Decimal
        Get
            Return cFrtFeeVol
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeeVol <> lValue Then
                cFrtFeeVol = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeQty
    '==========================================
    Public Property FrtFeeQty() As Decimal
        Get
            Return cFrtFeeQty
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeeQty <> lValue Then
                cFrtFeeQty = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeePercent
    '==========================================
    Public Property FrtFeePercent() As Decimal
        Get
            Return cFrtFeePercent
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeePercent <> lValue Then
                cFrtFeePercent = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeBk
    '==========================================
    Public Property FrtFeeBk() As Decimal
        Get
            Return cFrtFeeBk
        End Get
        Set(ByVal lValue As Decimal)
            If cFrtFeeBk <> lValue Then
                cFrtFeeBk = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：FrtFeeFormular
    '==========================================
    Public Property FrtFeeFormular() As String
        Get
            Return strFrtFeeFormular
        End Get
        Set(ByVal lValue As String)
            If strFrtFeeFormular <> lValue Then
                strFrtFeeFormular = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：PriTrkMainID
    '==========================================
    Public Property PriTrkMainID() As Integer
        Get
            Return lPriTrkMainID
        End Get
        Set(ByVal lValue As Integer)
            ' A new parent link marks a loaded object changed like any data field, so the next
            ' update moves this row to that parent.
            If lPriTrkMainID <> lValue Then
                lPriTrkMainID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：PriTrkDetailID
    '==========================================
    Public Property PriTrkDetailID() As Integer
        Get
            Return lPriTrkDetailID
        End Get
        Set(ByVal lValue As Integer)
            If lPriTrkDetailID <> lValue Then
                lPriTrkDetailID = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：TrkFeeGroupNo
    '==========================================
    Public Property TrkFeeGroupNo() As String
        Get
            Return strTrkFeeGroupNo
        End Get
        Set(ByVal lValue As String)
            If strTrkFeeGroupNo <> lValue Then
                strTrkFeeGroupNo = lValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '==========================================
    '功能：装载对象的值
    '==========================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error below jumps to L1, which wipes the fields before reporting.
        On Error GoTo L1
        Dim bRtnValue As Boolean
        '判断键值
        If lKey < 0 Then
            ' With the default -1 argument the key comes from the object itself; for example,
            ' LoadFromDB() on an object saved as key 57 rereads row 57.
            lKey = lPriTrkFeeOPID
        End If
        ' A key still negative means a fresh object with nothing to read. The function leaves with
        ' its default False and touches neither the fields nor ErrorMessage.
        If lKey < 0 Then
            Exit Function
        End If

        bRtnValue = False

        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB copies the row into the fields and returns False when no row matches.
            ' The jump to L1 then clears anything left behind.
            If LoadDataFromDB(lKey) = True Then
                '保留数据库内的记录键
                lPriTrkFeeOPID = lKey
                bRtnValue = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设置对象状态
        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
        ' The status is set to connected only on this success path, so later setter calls can move
        ' it to changed.
        LoadFromDB = bRtnValue
        Exit Function
L1:
        ' After a failure the object comes back blank, in OSTATUS_ADDNEW with key -1, not half
        ' loaded. ErrorToString() adds the text of the trapped runtime error, if any.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '==========================================
    '功能：根据已有对象复制的对象,
    '        已有对象必须是从数据库中装入的
    '==========================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key fallback as LoadFromDB: a negative argument takes the object's own key, and a
        ' key still negative returns False.
        If lKey < 0 Then
            lKey = lPriTrkFeeOPID
        End If
        If lKey < 0 Then
            Return False
        End If

        '同一记录，而且是连结到数据库的，设置为增加状态
        If lKey = lPriTrkFeeOPID And lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT Then
            ' For a loaded object on the same key nothing is read again. The key becomes -1 and the
            ' status flips, so the next SaveToDB inserts the fields as a new row and sets the new
            ' key.
            lPriTrkFeeOPID = -1
            lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
            Return True
        End If
        '非连结到数据库的对象，重新装入
        If LoadFromDB(lKey) Then
            '重新复制一份
            lPriTrkFeeOPID = -1
            '设置状态为增加
            lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
            ' Reload path: after LoadFromDB fills the fields, the key is dropped and the status
            ' set so the next SaveToDB inserts a duplicate row.
            Return True
        Else
            ' A failed reload has already cleared the object and written its message through
            ' LoadFromDB.
            Return False
        End If
    End Function
    '==========================================
    '功能：保存数据到数据库
    '==========================================
    Public Function SaveToDB() As Boolean
        ' The branch depends only on lObjStatus. Field values are not checked here.
        On Error GoTo L1
        Dim strSQL As String
        Dim bRtnValue As Boolean
        '判断状态
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OSTATUS_ADDNEW
                    '增加
                    '自动生成编号
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert text, and its result becomes the key before
                    ' the check below. After a failed insert, the key holds that returned value
                    ' rather than -1.
                    lPriTrkFeeOPID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Any id of 0 or less counts as a failed insert.
                    If lPriTrkFeeOPID > 0 Then
                        '设置对象状态为连接
                        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
                        '返回成功值
                        bRtnValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.OSTATUS_CHANGED
                    '修改
                    strSQL = GetUpdateSQL()
                    ' Only a True result returns the object to connected. On False it stays
                    ' OSTATUS_CHANGED, so calling SaveToDB again repeats the same update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '设置对象状态为连接
                        lObjStatus = SysObjStatusConstants.OSTATUS_DBCONNECT
                        '返回成功值
                        bRtnValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded, unedited object saves as a no-op that still returns True.
                Case SysObjStatusConstants.OSTATUS_DBCONNECT
                    '什么也不作
                    bRtnValue = True
                ' Any other status, such as OSTATUS_DELETE set through ObjStatus, fails with a
                ' message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '返回
        Return bRtnValue
L1:
        ' Unlike LoadFromDB, a failed save keeps the field values, so the caller can correct them
        ' and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False '发生错误
    End Function
    '==========================================
    '功能：删除从数据库中的对象
    '==========================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bRtnValue As Boolean
        '判断键值
        If lKey < 0 Then
            ' Same key fallback as LoadFromDB, but a key still negative is rejected with a
            ' message.
            lKey = lPriTrkFeeOPID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRtnValue = False

        If G_objService.DB_IsConnect = True Then
            '删除
            strSQL = "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & lKey
            ' The statement matches only on the key. Whether a row existed is not checked, just
            ' the result of DB_ExecUpdateSQL.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '成功删除把状态设置为增加
                lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
                bRtnValue = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRtnValue = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '清除数据
        Call ClearData()
        ' ClearData has just reset the fields, key and status, so after a delete the object
        ' behaves as a fresh new record.
        Return bRtnValue
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '==========================================
    '功能：从数据库中装载数据
    '==========================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads the single row for lKey and copies each column into its field. The key field and
        ' the status are left for LoadFromDB to set.
        On Error GoTo L0
        Dim strSQL As String
        Dim bRtnValue As Boolean
        Dim adoRcd As Recordset

        strSQL = "Select * From PriTrkFeeOP Where PriTrkFeeOPID = " & lKey
        adoRcd = G_objService.DB_ExecSelectSQL(strSQL, False)
        '判断是否存在

        If adoRcd.EOF Then
            '数据不存在
            LoadDataFromDB = False
            ' When no row matches, the recordset is closed and False returned before any field is
            ' assigned, so the object's previous values remain until the caller clears them.
            adoRcd.Close()
            Exit Function
        End If

        bRtnValue = True

        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before landing
        ' in the typed fields.
        lTrkFeeOPType = G_objService.SB_MyVal(adoRcd.Fields("TrkFeeOPType").Value)
        strCustomerNo = G_objService.SB_MyTrim(adoRcd.Fields("CustomerNo").Value)
        cFrtFeeMin = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeMin").Value)
        cFrtFeeRt = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeRt").Value)
        cFrtFeeWt = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeWt").Value)
        cFrtFeeVol = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeVol").Value)
        cFrtFeeQty = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeQty").Value)
        cFrtFeePercent = G_objService.SB_MyVal(adoRcd.Fields("FrtFeePercent").Value)
        cFrtFeeBk = G_objService.SB_MyVal(adoRcd.Fields("FrtFeeBk").Value)
        strFrtFeeFormular = G_objService.SB_MyTrim(adoRcd.Fields("FrtFeeFormular").Value)
        lPriTrkMainID = G_objService.SB_MyVal(adoRcd.Fields("PriTrkMainID").Value)
        lPriTrkDetailID = G_objService.SB_MyVal(adoRcd.Fields("PriTrkDetailID").Value)
        strTrkFeeGroupNo = G_objService.SB_MyTrim(adoRcd.Fields("TrkFeeGroupNo").Value)
        ' The recordset is closed here on success, and in L0 on error.
        adoRcd.Close()
        Return bRtnValue
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The guard closes the recordset only if it was assigned and is still open. An error
        ' raised before the select or after Close therefore does not lead to a second close.
        If Not adoRcd Is Nothing AndAlso adoRcd.State <> ObjectStateEnum.adStateClosed Then adoRcd.Close()
        Return False
    End Function
    '==========================================
    '功能：生成修改语句
    '==========================================
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE over all thirteen data columns, keyed by lPriTrkFeeOPID. Text goes
        ' through SB_FormatSQLString inside single quotes, and numbers go in unquoted. For
        ' example, TrkFeeOPType 2 on key 57 gives "Update PriTrkFeeOP Set TrkFeeOPType=2,... Where
        ' PriTrkFeeOPID=57".
        Dim strSQL As String

        strSQL = "Update PriTrkFeeOP Set "
        strSQL = strSQL & "TrkFeeOPType=" & lTrkFeeOPType & ","
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "FrtFeeMin=" & cFrtFeeMin & ","
        strSQL = strSQL & "FrtFeeRt=" & cFrtFeeRt & ","
        strSQL = strSQL & "FrtFeeWt=" & cFrtFeeWt & ","
        strSQL = strSQL & "FrtFeeVol=" & cFrtFeeVol & ","
        strSQL = strSQL & "FrtFeeQty=" & cFrtFeeQty & ","
        strSQL = strSQL & "FrtFeePercent=" & cFrtFeePercent & ","
        strSQL = strSQL & "FrtFeeBk=" & cFrtFeeBk & ","
        strSQL = strSQL & "FrtFeeFormular='" & G_objService.SB_FormatSQLString(strFrtFeeFormular) & "',"
        strSQL = strSQL & "PriTrkMainID=" & lPriTrkMainID & ","
        strSQL = strSQL & "PriTrkDetailID=" & lPriTrkDetailID & ","
        ' The last column carries no trailing comma, so a new column needs the comma placed on the
        ' line before it.
        strSQL = strSQL & "TrkFeeGroupNo='" & G_objService.SB_FormatSQLString(strTrkFeeGroupNo) & "'"
        strSQL = strSQL & " Where PriTrkFeeOPID=" & lPriTrkFeeOPID

        Return strSQL
    End Function
    '==========================================
    '功能：生成增加语句
    '==========================================
    Private Function GetInsertSQL() As String
        ' The key column is left out of the insert; SaveToDB takes the new key from DB_GetInsertID
        ' instead.
        Dim strSQL As String

        strSQL = "Insert Into PriTrkFeeOP ("
        strSQL = strSQL & "TrkFeeOPType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "FrtFeeMin,"
        strSQL = strSQL & "FrtFeeRt,"
        strSQL = strSQL & "FrtFeeWt,"
        strSQL = strSQL & "FrtFeeVol,"
        strSQL = strSQL & "FrtFeeQty,"
        strSQL = strSQL & "FrtFeePercent,"
        strSQL = strSQL & "FrtFeeBk,"
        strSQL = strSQL & "FrtFeeFormular,"
        strSQL = strSQL & "PriTrkMainID,"
        strSQL = strSQL & "PriTrkDetailID,"
        strSQL = strSQL & "TrkFeeGroupNo"
        strSQL = strSQL & ") Values("
        ' Values follow the column list above one for one, so both lists must change together.
        strSQL = strSQL & lTrkFeeOPType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & cFrtFeeMin & ","
        strSQL = strSQL & cFrtFeeRt & ","
        strSQL = strSQL & cFrtFeeWt & ","
        strSQL = strSQL & cFrtFeeVol & ","
        strSQL = strSQL & cFrtFeeQty & ","
        strSQL = strSQL & cFrtFeePercent & ","
        strSQL = strSQL & cFrtFeeBk & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrtFeeFormular) & "',"
        strSQL = strSQL & lPriTrkMainID & ","
        strSQL = strSQL & lPriTrkDetailID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkFeeGroupNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    '==========================================
    '功能：清除数据,
    ' bCopy=true表示清除数据时是在做拷贝动作
    '==========================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置为初始状态
        '注意：更改默认值，必须修改构造函数的值
        lObjStatus = SysObjStatusConstants.OSTATUS_ADDNEW
        '数据初始
        lPriTrkFeeOPID = -1
        ' Defaults are 0 for numbers and empty for text. Keys and links get -1, the value
        ' LoadFromDB, CopyFromDB and Delete treat as no key.
        lTrkFeeOPType = 0
        strCustomerNo = ""
        cFrtFeeMin = 0
        cFrtFeeRt = 0
        cFrtFeeWt = 0
        cFrtFeeVol = 0
        cFrtFeeQty = 0
        cFrtFeePercent = 0
        cFrtFeeBk = 0
        strFrtFeeFormular = ""
        lPriTrkMainID = -1
        lPriTrkDetailID = -1
        strTrkFeeGroupNo = ""
    End Sub
    '==========================================
    '功能：设置默认新建时的值
    '==========================================
    Private Sub SetDefaultNew()
        ' New objects start from the same state ClearData gives, so construction and a reset
        ' agree.
        Call ClearData()
    End Sub
    '==========================================
    '功能：更改状态
    '     连接状态变为更改状态
    '==========================================
    Private Sub ChangeObjStatus()
        ' Only OSTATUS_DBCONNECT moves, to OSTATUS_CHANGED. A new object stays ADDNEW so its edits
        ' still go out as an insert, and the changed and deleted states are kept.
        Select Case lObjStatus
            Case SysObjStatusConstants.OSTATUS_ADDNEW
            Case SysObjStatusConstants.OSTATUS_CHANGED
            Case SysObjStatusConstants.OSTATUS_DBCONNECT
                lObjStatus = SysObjStatusConstants.OSTATUS_CHANGED
            Case SysObjStatusConstants.OSTATUS_DELETE
        End Select
    End Sub

End Class
