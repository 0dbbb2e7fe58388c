''' <summary>
''' Keeps one row of the MTAccountingRate table in memory, plus a status flag that decides what
''' SaveToDB sends to the database. Each data setter compares the new value and, only when it
''' differs, calls ChangeObjStatus, which moves a Saved object to EditStatus while a New object
''' stays New. SaveToDB then runs GetInsertSQL's text for New, GetUpdateSQL's text for EditStatus,
''' or nothing for Saved. LoadFromDB fills the fields through LoadDataFromDB and marks the object
''' Saved, and ClearData puts it back to New with ID -1. All database work goes through
''' G_objService, which SetService replaces only with a server that reports a connection.
''' </summary>
Public Class MTAccountingRate
    Inherits CalvoBex.SysBaseCargo

    '-- 基本属性 --
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants      ' 对象状态,0-新增,1-保存态,2-编辑态,3-删除态
    ''' <summary>
    ''' Failing paths set or append to this text. No success path and not ClearData resets it, so a
    ''' message can outlive the call that produced it until a later failure replaces it.
    ''' </summary>
    Private strErrorMsg As String                   ' 错误消息

    ''' <summary>
    ''' The row key, where -1 means no row yet; ClearData and CopyFromDB set that value. Its setter
    ''' does not call ChangeObjStatus, so assigning only the ID never moves a Saved object to
    ''' EditStatus.
    ''' </summary>
    Private lAccountingRateID As Integer        ' 核算汇率编号
    Private lAccountingCurrency As Integer      ' 核算货币
    Private cAccountingRate As Decimal          ' 核算汇率，1核算货币=N本位币
    Private lStandardCurrency As Integer        ' 本位币
    Private strAccountingNote As String
    Private strMakingPersonNo As String
    ''' <summary>
    ''' ClearData sets this date and the other two date fields to 1900-01-01, and both SQL builders
    ''' write them as yyyy-MM-dd HH:mm:ss text inside quotes.
    ''' </summary>
    Private dtMakingDate As Date
    Private dtLastDate As Date
    Private strLastPersonNo As String
    Private dtAccountingRateDate As Date

    Public Sub New()
        ' Every new instance starts as New with ID -1 and empty fields, so its first SaveToDB
        ' takes the INSERT branch.
        Call SetDefaultNew()
    End Sub

    '-- 结构定义 --

    '-- 属性操作 --
    '-- 设置服务器 --
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' On False the service already in G_objService is left in place, so later database calls
        ' keep using it.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '-- 对象状态 --
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus. Setting Saved makes the next
            ' SaveToDB write nothing, and setting EditStatus makes it run an UPDATE against the
            ' current ID.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '-- 错误消息 --
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '-- 核算汇率编号 --
    Public Property AccountingRateID() As Integer
        Get
            Return lAccountingRateID
        End Get
        Set(ByVal Value As Integer)
            ' GetUpdateSQL's Where clause uses this value, so a changed ID only reaches the
            ' database once a data setter has moved the status to EditStatus.
            lAccountingRateID = Value
        End Set
    End Property

    '-- 核算货币 --
    Public Property AccountingCurrency() As Integer
        Get
            Return lAccountingCurrency
        End Get
        Set(ByVal Value As Integer)
            ' The early return on an equal value means that reassigning what was loaded keeps a
            ' Saved object Saved, and SaveToDB then issues no UPDATE.
            If lAccountingCurrency = Value Then Exit Property
            lAccountingCurrency = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 核算汇率 --
    '-- 1核算货币=N本位币 --
    Public Property AccountingRate() As Decimal
        Get
            Return cAccountingRate
        End Get
        Set(ByVal Value As Decimal)
            If cAccountingRate = Value Then Exit Property
            cAccountingRate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 本位币 --
    Public Property StandardCurrency() As Integer
        Get
            Return lStandardCurrency
        End Get
        Set(ByVal Value As Integer)
            If lStandardCurrency = Value Then Exit Property
            lStandardCurrency = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AccountingNote() As String
        Get
            Return strAccountingNote
        End Get
        Set(ByVal Value As String)
            ' VB's = counts Nothing and "" as equal, so setting Nothing over ClearData's empty
            ' string returns here and leaves the status alone.
            If strAccountingNote = Value Then Exit Property
            strAccountingNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LastDate() As Date
        Get
            Return dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate = Value Then Exit Property
            dtLastDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LastPersonNo() As String
        Get
            Return strLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strLastPersonNo = Value Then Exit Property
            strLastPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AccountingRateDate() As Date
        Get
            Return dtAccountingRateDate
        End Get
        Set(ByVal Value As Date)
            If dtAccountingRateDate = Value Then Exit Property
            dtAccountingRateDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '****************************************************************************
    '功能：从数据库载入数据
    '参数：lKey－系统编号
    '     <缺省> －以lCode装载数据
    '返回：成功true/失败false
    '****************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative argument, including the default -1, falls back to the current ID. If that is
        ' also negative, as after ClearData, the call returns False without touching the fields or
        ' the message.
        If lKey < 0 Then lKey = lAccountingRateID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A miss or a read error jumps to L1, where ClearData runs. A failed load therefore
            ' leaves the object New with ID -1 instead of holding the previous record's values.
            If LoadDataFromDB(lKey) Then
                lAccountingRateID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This is reached only after a successful read, so a freshly loaded object is Saved and
        ' SaveToDB does nothing until a setter changes a field.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
        Exit Function

L1:     '表示出现错误或没有找到
        Call ClearData()
        ' ErrorToString with no argument gives the message of the current runtime error. On the
        ' plain not-found path no such error exists, so the text set earlier carries the meaning.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '****************************************************************************
    '功能：拷贝数据
    '参数：lKey－系统编号
    '     <缺省> －以lCode装载数据
    '返回：成功true/失败false
    '****************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRtn As Boolean

        If lKey < 0 Then lKey = lAccountingRateID
        If lKey < 0 Then Return False
        ' If the object already holds this record unchanged, it is not read again. As on the reload
        ' path, the ID drops to -1 and the status flips to New, so the next SaveToDB inserts a
        ' second row with the same values.
        If lKey = lAccountingRateID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved Then
            lAccountingRateID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
            Return True
        Else
            ' A failed LoadFromDB has already cleared the object through its L1 path, so False
            ' comes back with ID -1 and New status.
            bRtn = LoadFromDB(lKey)
            If bRtn Then
                lAccountingRateID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                Return True
            Else
                Return bRtn
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        SaveToDB = False
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                    '--新增状态--
                    strSQL = GetInsertSQL()
                    ' The value returned by DB_GetInsertID becomes the key. Any result of zero or
                    ' below counts as a failed insert and is kept in the ID field; it is not reset
                    ' to -1.
                    lAccountingRateID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccountingRateID > 0 Then
                        '--执行新增数据--
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                        '--保存对象-状态为以保存--
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
                    '--编辑状态--
                    strSQL = GetUpdateSQL()
                    ' Only DB_ExecUpdateSQL's Boolean result decides success here. On True the
                    ' object returns to Saved, so saving again without changes writes nothing.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '--执行编辑语句--
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                    '--保存态--
                    SaveToDB = True
                ' Deleted, or any other value set through ObjStatus, ends here with an error and
                ' no SQL is run.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '****************************************************************************
    '使用lCode从数据库中删除数据
    '****************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        ' The same fallback as LoadFromDB applies: a negative key takes the current ID, and if
        ' that is negative too the call stops with a prompt message and no database access.
        If lKey < 0 Then lKey = lAccountingRateID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' A key with no row fails here before any delete runs. On success, the current fields and
        ' ID are overwritten with that row.
        If LoadDataFromDB(lKey) = 0 Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        lAccountingRateID = lKey

        ' The connection is checked only after the load above, which already queried through
        ' G_objService.
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From MTAccountingRate" & " Where AccountingRateID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The row is gone, so the object reverts to New. ClearData below then resets every
                ' field, and the instance can be filled and saved as a new record.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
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

        ' ClearData runs only on the success path; on failure the fields loaded above stay in
        ' place.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        ' The key is an Integer joined into the text, so only digits and an optional minus sign
        ' reach the Where clause.
        strSQL = "Select * From MTAccountingRate Where AccountingRateID= " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' With no row the recordset is closed and False is returned. The fields keep their
        ' previous values, and the caller decides whether to clear them.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' Each column passes through the service's SB_MyVal, SB_MyTrim or DB_MyDate helper before
        ' assignment. The AccountingRateID column is not read; callers set the ID themselves after
        ' a successful read.
        lAccountingCurrency = G_objService.SB_MyVal(rs.Fields("AccountingCurrency").Value)
        cAccountingRate = G_objService.SB_MyVal(rs.Fields("AccountingRate").Value)
        lStandardCurrency = G_objService.SB_MyVal(rs.Fields("StandardCurrency").Value)
        strAccountingNote = G_objService.SB_MyTrim(rs.Fields("AccountingNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        dtLastDate = G_objService.DB_MyDate(rs.Fields("LastDate").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rs.Fields("LastPersonNo").Value)
        dtAccountingRateDate = G_objService.DB_MyDate(rs.Fields("AccountingRateDate").Value)

        rs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only when it exists and its ADO State is not 0 (closed), so an
        ' error raised before the query returned does not cause a second error here.
        If Not rs Is Nothing AndAlso rs.State <> 0 Then rs.Close()
    End Function

    ''' <summary>
    ''' Produces one UPDATE that writes every data column from the fields and is keyed on
    ''' lAccountingRateID. Numbers are joined in directly, strings go through SB_FormatSQLString
    ''' inside single quotes, and dates become yyyy-MM-dd HH:mm:ss text. For example, currencies 2
    ''' and 1 give "AccountingCurrency =2," and "StandardCurrency =1,".
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTAccountingRate Set "
        strSQL = strSQL & "AccountingCurrency =" & lAccountingCurrency & ","
        strSQL = strSQL & "AccountingRate =" & cAccountingRate & ","
        strSQL = strSQL & "StandardCurrency =" & lStandardCurrency & ","
        strSQL = strSQL & "AccountingNote ='" & G_objService.SB_FormatSQLString(strAccountingNote) & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastDate ='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastPersonNo ='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "AccountingRateDate ='" & Format(dtAccountingRateDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where AccountingRateID =" & lAccountingRateID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Lists nine columns and then nine values in the same order, so adding or moving a column
    ''' means editing both lists together. The ID column is left out, and its value comes back
    ''' through DB_GetInsertID in SaveToDB.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTAccountingRate ("
        strSQL = strSQL & "AccountingCurrency,"
        strSQL = strSQL & "AccountingRate,"
        strSQL = strSQL & "StandardCurrency,"
        strSQL = strSQL & "AccountingNote,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "AccountingRateDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lAccountingCurrency & ","
        strSQL = strSQL & cAccountingRate & ","
        strSQL = strSQL & lStandardCurrency & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountingNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtAccountingRateDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '****************************************************************************
    '功能：清除数据
    '****************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status New and ID -1 together make the next SaveToDB insert. Numbers reset to 0, strings
        ' to empty and dates to 1900-01-01, while strErrorMsg is left as it was.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
        lAccountingRateID = -1
        lAccountingCurrency = 0
        cAccountingRate = 0
        lStandardCurrency = 0
        strAccountingNote = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        dtLastDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtAccountingRateDate = CDate("1900-01-01")

    End Sub

    '****************************************************************************
    '功能：初始化,当建立Object的时候执行
    '****************************************************************************
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub


    '****************************************************************************
    '功能：改变对象状态
    '****************************************************************************
    Private Sub ChangeObjStatus()
        ' Only Saved changes, and it becomes EditStatus. New stays New so an unsaved object still
        ' inserts, and Deleted is left as it is.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                '新增状态不受任何影响
                '不需要任何操作
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
                '编辑态也不受任何影响
                '不需要任何操作
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                '保存态
                '改变到编辑状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Deleted
                '删除状态
                Return
        End Select
    End Sub

End Class
