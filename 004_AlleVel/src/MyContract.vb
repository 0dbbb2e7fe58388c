' Keeps one row of the MyContract table in memory as an object and tracks whether it still matches
' the database. A new instance starts cleared in the vbsSysNew state. LoadFromDB fills the fields
' from a row and sets vbsSysInit, and any property setter that changes a value moves vbsSysInit to
' vbsSysModified. SaveToDB then inserts a vbsSysNew object (taking the new ID from the database)
' or updates a vbsSysModified one, and either way returns it to vbsSysInit. Every database call
' goes through G_objService and needs it connected; failures return False and leave text in
' ErrorMessage.
Option Strict Off
Option Explicit On

Public Class MyContract
    ''' <summary>
    ''' The change-tracking state read by SaveToDB to choose between insert, update, no-op or
    ''' failure. It is set to vbsSysNew by ClearData, to vbsSysInit by a load or a successful save,
    ''' and to vbsSysModified by ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the last failure. Error handlers append the runtime error text to whatever
    ''' message was set just before the jump, so the result can hold both.
    ''' </summary>
    Private strErrorMsg As String

    '内部成员对应的变量
    Private lMyContractID As Integer
    Private strCustomerNo As String
    Private lContractType As Integer
    Private lValidFlag As Integer
    Private strContractCode As String
    Private strContents As String
    Private strConNote As String
    Private lEndFlag As Integer
    ''' <summary>
    ''' Every date field is reset to 1900-01-01 by ClearData. That value is written to the database
    ''' as-is if the caller never sets the field before SaveToDB.
    ''' </summary>
    Private dtEndDate As Date
    Private lTotalAmount As Integer
    Private lRestAmount As Integer
    Private lBadAmount As Integer
    Private strSalesNo As String
    ''' <summary>
    ''' Read with the same SB_MyVal helper as the Integer columns. It is written into SQL unquoted,
    ''' as a bare number.
    ''' </summary>
    Private cSalesRate As Decimal
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtSignDate As Date
    Private lContractStatus As Integer

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    '使用代码:
    '1．________________________1____________________________
    '对于生成比较重要的对象，在类的使用前必须先使用本函数。主要用于区分多个数据库的场合。
    '该函数将一个类于一个数据库服务器联结起来。如果只有一个数据库。本方法可以不调用，
    '该类会自动使用G_objService。如果有多个数据库，则必须分别给每个类设置联结。

    '2．________________________2_____________________________
    '如果调用SetDefaultNew函数，则在新增一个对象前，需要将各个属性设置为缺省的值,或指定值。
    '调用新增函数之后，该对象会自动转变为初始状态，所以不再需要调用设置状态的函数（初始状
    'objStatus.vbsSysNew）。对于从数据库中读来的数据，缺省的设置的状态为初始数据状态
    '（初始状态vbsSysInit），不需要再调用SetDefaultNew函数，否则会使对象状态混乱。
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is only adopted when it is already connected, so a False result leaves the
        ' previous G_objService in place. That variable is not a field of this instance, so
        ' replacing it changes the connection for any code that reads it, not just this object.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller force the state directly. For example, setting vbsSysInit after edits makes
    ''' SaveToDB return True without writing them, and setting vbsSysNew on a loaded object makes
    ''' the next save insert a second row.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one has no equality check and does not call ChangeObjStatus,
    ''' so changing the ID never marks the object modified. It does change which row a later update
    ''' or a default-key Delete targets.
    ''' </summary>
    Public Property MyContractID() As Integer
        Get
            Return lMyContractID
        End Get
        Set(ByVal Value As Integer)
                lMyContractID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each data setter follows this pattern: assigning the value it already holds exits early and
    ''' leaves the state untouched, while a real change calls ChangeObjStatus so a loaded object
    ''' becomes vbsSysModified.
    ''' </summary>
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
                If strCustomerNo = Value Then Exit Property
                strCustomerNo = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContractType() As Integer
        Get
            Return lContractType
        End Get
        Set(ByVal Value As Integer)
                    If lContractType = Value Then Exit Property
                    lContractType = Value
                    Call ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
                If lValidFlag = Value Then Exit Property
                lValidFlag = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal Value As String)
                If strContractCode = Value Then Exit Property
                strContractCode = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contents() As String
        Get
            Return strContents
        End Get
        Set(ByVal Value As String)
                If strContents = Value Then Exit Property
                strContents = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConNote() As String
        Get
            Return strConNote
        End Get
        Set(ByVal Value As String)
                If strConNote = Value Then Exit Property
                strConNote = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property EndFlag() As Integer
        Get
            Return lEndFlag
        End Get
        Set(ByVal Value As Integer)
                If lEndFlag = Value Then Exit Property
                lEndFlag = Value
                Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Date setters compare the full Date value including time, so the same day with a different
    ''' time still counts as a change.
    ''' </summary>
    Public Property EndDate() As Date
        Get
            Return dtEndDate
        End Get
        Set(ByVal Value As Date)
                If dtEndDate = Value Then Exit Property
                dtEndDate = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property TotalAmount() As Integer
        Get
            Return lTotalAmount
        End Get
        Set(ByVal Value As Integer)
                If lTotalAmount = Value Then Exit Property
                lTotalAmount = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property RestAmount() As Integer
        Get
            Return lRestAmount
        End Get
        Set(ByVal Value As Integer)
                If lRestAmount = Value Then Exit Property
                lRestAmount = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property BadAmount() As Integer
        Get
            Return lBadAmount
        End Get
        Set(ByVal Value As Integer)
                If lBadAmount = Value Then Exit Property
                lBadAmount = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal Value As String)
                If strSalesNo = Value Then Exit Property
                strSalesNo = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property SalesRate() As Decimal
        Get
            Return cSalesRate
        End Get
        Set(ByVal Value As Decimal)
                If cSalesRate = Value Then Exit Property
                cSalesRate = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
                If lOverFlag = Value Then Exit Property
                lOverFlag = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
                If dtOverDate = Value Then Exit Property
                dtOverDate = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
                If strOverPersonNo = Value Then Exit Property
                strOverPersonNo = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
                If lCheckFlag = Value Then Exit Property
                lCheckFlag = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
                If dtCheckDate = Value Then Exit Property
                dtCheckDate = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal Value As String)
                If strCheckPersonNo = Value Then Exit Property
                strCheckPersonNo = Value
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

    Public Property SignDate() As Date
        Get
            Return dtSignDate
        End Get
        Set(ByVal Value As Date)
                If dtSignDate = Value Then Exit Property
                dtSignDate = Value
                Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContractStatus() As Integer
        Get
            Return lContractStatus
        End Get
        Set(ByVal Value As Integer)
                If lContractStatus = Value Then Exit Property
                lContractStatus = Value
                Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Loads the row whose ID is lKey (or this object's own ID when lKey is omitted or negative)
    ''' into the fields. If both are negative the function exits returning False with no message and
    ''' no clearing. On success the ID is set to lKey and the state to vbsSysInit.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean 'Load the Information From the Database
        Dim bFound As Boolean 'Was it found in the Database
        On Error GoTo ErrHandle
        If lKey < 0 Then lKey = lMyContractID
        If lKey < 0 Then Exit Function

        LoadFromDB = False 'Assume failure
        ' LoadDataFromDB writes the fields one by one before it returns, so a failure part-way
        ' could leave a mix of values. The ErrHandle path therefore calls ClearData, which resets
        ' everything to defaults, ID -1 and vbsSysNew.
        If G_objService.DB_IsConnect Then
            'Call function to get the contract from the database
            bFound = LoadDataFromDB(lKey)
            If bFound Then
                lMyContractID = lKey
                LoadFromDB = True
            Else
                ' A missing row has no runtime error of its own, so the jump reaches ErrHandle
                ' with only whatever message text was already present.
                GoTo ErrHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' Set only after a successful read. Setting it earlier would let ClearData on the failure
        ' path be the last word anyway, but success must end in vbsSysInit so later setter changes
        ' are detected.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit
        Exit Function
ErrHandle:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row, so that the next SaveToDB inserts
    ''' rather than updates. Example: an object loaded with ID 7 calls CopyFromDB(); it keeps its
    ''' field values, its ID becomes -1 and its state vbsSysNew. SaveToDB then inserts a new row and
    ''' takes the new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库中将编号为lKey的记录数据，复制到当前对象本身
        '如果不设定lKey参数，或设定小于0，则以对象自定义的编号复制现有对象。
        '如果设定了lKey参数，则以它为对象编号。
        '复制完成后，改变后的对象仍保持原有的新增状态，但编号变成0或指定的值（大于等于0）。
        If lKey < 0 Then lKey = lMyContractID
        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' The shortcut only applies to an unchanged loaded object, since its fields already
            ' equal the stored row. If the same ID is given while the state is vbsSysModified, the
            ' else branch reloads from the database and the unsaved edits are replaced by the
            ' stored values.
            If lKey = lMyContractID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit Then
                ' The ID is cleared as in the other branch, so a copy is written and the source
                ' row is left as it was.
                lMyContractID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew
                CopyFromDB = True
            Else
                ' After a copy, ContractCode still holds the source row's value. SetFlowNo only
                ' generates a code when it is empty, so the inserted copy carries the same code
                ' unless the caller changes it.
                If LoadFromDB(lKey) Then
                    lMyContractID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its state. vbsSysNew inserts the row, vbsSysModified updates
    ''' it by ID, and vbsSysInit succeeds without touching the database. Any other state, including
    ''' vbsSysDeleted, fails with a message.
    ''' </summary>
    Public Function SaveToDB() As Boolean 'Save the object to the database
        Dim strSQL As String 'SQL string for execution
        On Error GoTo ErrHandle

        'Check the database is connected or not
        If G_objService.DB_IsConnect Then
            'We can not write directly to the database because there may be more than one
            'user trying to use the data.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew
                    '新增对象
                    Call SetFlowNo()
                    strSQL = GetInsertSQL
                    ' The returned value becomes the object's ID straight away. Only a value above
                    ' 0 counts as success; 0 or a negative value leaves the state at vbsSysNew, so
                    ' a retry performs another insert.
                    lMyContractID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMyContractID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysModified
                    'If not allow to change key, the Update SQL need add a WHERE Clause.
                    'Example: lMyContractID >0 (or some other condition)
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit '从数据库中读取数据时，用户没有改变数据。
                    SaveToDB = True
                Case Else '其它状态，不保存，返回失败。
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Removes the row with the given key (default: this object's ID). For the object's own row it
    ''' then resets the state to vbsSysNew and clears all fields via ClearData, so the instance can
    ''' be reused for a fresh insert.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean 'Delete the Object
        Dim strSQL As String 'The SQL statement
        Dim bRes As Boolean 'Was the operation successful
        On Error GoTo ErrHandle
        ' Any non-negative key is deleted, even one that differs from this object's ID. On success
        ' this object is cleared only when the key is its own.
        If lKey < 0 Then lKey = lMyContractID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so concatenating it yields only digits in the statement.
            strSQL = "Delete From MyContract Where MyContractID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                If lKey = lMyContractID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' Runs only on the success path. The comparison still sees the old ID here because
        ' ClearData, which sets it to -1, has not run yet.
        If lKey = lMyContractID Then Call ClearData(False)
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Runs the select for one ID and copies each column into its field through the G_objService
    ''' conversion helpers. It returns False for an empty result. Callers must not rely on the
    ''' fields on a False result, because LoadFromDB clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrHandle
        Dim objRS As ADODB.Recordset 'The Recordset that will get the data

        objRS = G_objService.DB_ExecSelectSQL("Select * From MyContract Where MyContractID = " & lKey, False)

        ' Closing here matters because the early Exit Function skips the Close at the end of the
        ' normal path.
        If objRS.EOF Then 'Is it an empty RecordSet
            LoadDataFromDB = False
            objRS.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        'Read the data from the database into member variable
        strCustomerNo = G_objService.SB_MyTrim(objRS.Fields("CustomerNo").Value) '客户编号
        lContractType = G_objService.SB_MyVal(objRS.Fields("ContractType").Value) '合同类型
        lValidFlag = G_objService.SB_MyVal(objRS.Fields("ValidFlag").Value) '有效否
        strContractCode = G_objService.SB_MyTrim(objRS.Fields("ContractCode").Value) '合同编码
        strContents = G_objService.SB_MyTrim(objRS.Fields("Contents").Value) '合同内容
        strConNote = G_objService.SB_MyTrim(objRS.Fields("ConNote").Value) '备注
        lEndFlag = G_objService.SB_MyVal(objRS.Fields("EndFlag").Value) '完结否
        dtEndDate = G_objService.DB_MyDate(objRS.Fields("EndDate").Value) '完结日期
        lTotalAmount = G_objService.SB_MyVal(objRS.Fields("TotalAmount").Value) '合同金额
        lRestAmount = G_objService.SB_MyVal(objRS.Fields("RestAmount").Value) '收款金额
        lBadAmount = G_objService.SB_MyVal(objRS.Fields("BadAmount").Value) '坏帐金额
        strSalesNo = G_objService.SB_MyTrim(objRS.Fields("SalesNo").Value) '提成人编号
        cSalesRate = G_objService.SB_MyVal(objRS.Fields("SalesRate").Value) '提成百分比
        lOverFlag = G_objService.SB_MyVal(objRS.Fields("OverFlag").Value) '审核否
        dtOverDate = G_objService.DB_MyDate(objRS.Fields("OverDate").Value) '审核日期
        strOverPersonNo = G_objService.SB_MyTrim(objRS.Fields("OverPersonNo").Value) '审核人编号
        lCheckFlag = G_objService.SB_MyVal(objRS.Fields("CheckFlag").Value) '部门审核否
        dtCheckDate = G_objService.DB_MyDate(objRS.Fields("CheckDate").Value) '部门审核日期
        strCheckPersonNo = G_objService.SB_MyTrim(objRS.Fields("CheckPersonNo").Value) '部门审核人编号
        dtMakingDate = G_objService.DB_MyDate(objRS.Fields("MakingDate").Value) '制单日期
        strMakingPersonNo = G_objService.SB_MyTrim(objRS.Fields("MakingPersonNo").Value) '制单人编号
        dtSignDate = G_objService.DB_MyDate(objRS.Fields("SignDate").Value) '签约日期
        lContractStatus = G_objService.SB_MyVal(objRS.Fields("ContractStatus").Value) '合同状态
        objRS.Close()
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing when the select call itself failed, so it is checked before
        ' its state is read. It is only closed when still open, to avoid raising a second error
        ' inside the handler.
        If Not objRS Is Nothing AndAlso objRS.State = ADODB.ObjectStateEnum.adStateOpen Then objRS.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every data column from the fields. Text values pass through
    ''' SB_FormatSQLString inside single quotes, dates are quoted in yyyy-MM-dd HH:mm:ss form, and
    ''' numbers are appended bare. The key column is not in the SET list.
    ''' </summary>
    Private Function GetUpdateSQL() As String 'Get the SQL statement to update the object
        Dim strSQL As String

        strSQL = "Update MyContract Set "
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "ContractType=" & lContractType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "Contents='" & G_objService.SB_FormatSQLString(strContents) & "',"
        strSQL = strSQL & "ConNote='" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & "EndFlag=" & lEndFlag & ","
        strSQL = strSQL & "EndDate='" & Format(dtEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TotalAmount=" & lTotalAmount & ","
        strSQL = strSQL & "RestAmount=" & lRestAmount & ","
        strSQL = strSQL & "BadAmount=" & lBadAmount & ","
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "SalesRate=" & cSalesRate & ","
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "SignDate='" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The empty string appended here leaves the last column without the trailing comma that
        ' every earlier column has, so the statement stays valid before the WHERE clause.
        strSQL = strSQL & "ContractStatus=" & lContractStatus & ""

        ' Example: with lMyContractID = 12 the statement ends in " Where MyContractID=12". With
        ' -1, from an object never loaded or saved, it matches no row.
        strSQL = strSQL & " Where MyContractID=" & lMyContractID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order with the same count. Adding
    ''' a column means adding it to both, and to GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' MyContractID is left out and comes back from DB_GetInsertID instead.
    ''' </summary>
    Private Function GetInsertSQL() As String 'Get the SQL statement to create a new object
        Dim strSQL As String

        strSQL = "Insert Into MyContract ("
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "ContractType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "Contents,"
        strSQL = strSQL & "ConNote,"
        strSQL = strSQL & "EndFlag,"
        strSQL = strSQL & "EndDate,"
        strSQL = strSQL & "TotalAmount,"
        strSQL = strSQL & "RestAmount,"
        strSQL = strSQL & "BadAmount,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "SalesRate,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "SignDate,"
        strSQL = strSQL & "ContractStatus"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & lContractType & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContents) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & lEndFlag & ","
        strSQL = strSQL & "'" & Format(dtEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lTotalAmount & ","
        strSQL = strSQL & lRestAmount & ","
        strSQL = strSQL & lBadAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & cSalesRate & ","
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' As in GetUpdateSQL, the last value has no trailing comma before the closing parenthesis.
        strSQL = strSQL & lContractStatus & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default and the ID to -1, and marks the object vbsSysNew. This is
    ''' why a following SaveToDB inserts rather than updates. The bCopy argument does not affect
    ''' what is reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '初始化或清空数据成员

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew
        lMyContractID = -1
        strCustomerNo = ""
        lContractType = 0
        lValidFlag = 0
        strContractCode = ""
        strContents = ""
        strConNote = ""
        lEndFlag = 0
        ' Option Strict Off lets this string be converted implicitly to a Date at run time.
        dtEndDate = "1900-01-01"
        lTotalAmount = 0
        lRestAmount = 0
        lBadAmount = 0
        strSalesNo = ""
        cSalesRate = 0
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtSignDate = "1900-01-01"
        lContractStatus = 0

    End Sub

    ''' <summary>
    ''' Called from the constructor, so every instance starts in the same cleared, vbsSysNew state
    ''' that ClearData produces.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. Only vbsSysInit moves, to vbsSysModified.
    ''' vbsSysNew stays as it is, so edits before the first save still lead to an insert, and
    ''' vbsSysModified and vbsSysDeleted are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        'This function is used to change the object status according to the 
        'present status and operation
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysNew 'Is it a new object
                'If object is new do nothing, as object does not yet exist in the database
            Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysModified 'Is the object modified
                'If object is modified do nothing, as we allready know it is modified

            Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysInit 'Is the object the same as the database
                'This is the only place we need to make a change
                'If object is existing and in the database then change it to modified
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.vbsSysModified

            Case CalvoBex.SysConst.SysObjStatusConstants.vbsSysDeleted 'Is the object deleted
                'You probbly would not allow a change to an object if it was deleted
                'But it would be up to you
                'If you allow changes then make sure you cater for it
        End Select
    End Sub

    ''' <summary>
    ''' Called only from the insert branch of SaveToDB. It fills ContractCode from FL_GenerateFlowNo
    ''' when the code is empty and keeps any code the caller supplied.
    ''' </summary>
    Private Sub SetFlowNo()

        ' ClearData sets the code to an empty string, so a new object reaches this check with a
        ' zero-length value unless a code was assigned.
        If strContractCode.Length = 0 Then
            strContractCode = G_objService.FL_GenerateFlowNo(2513, "")
        End If


    End Sub

End Class
