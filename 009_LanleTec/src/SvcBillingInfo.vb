' Holds one row of the SvcBillingInfo table in memory and moves it to and from the database
' through the server object given to SetService. Property setters record edits through
' ChangeObjStatus, which turns a loaded (INITIAL) object into UPDATE, while ClearData resets it to
' a blank NEW record with ID -1. SaveToDB picks insert, update or nothing from that status and
' builds the SQL with GetInsertSQL or GetUpdateSQL. LoadFromDB, CopyFromDB and Delete read the row
' by BillingInfoID through LoadDataFromDB. Results come back as Booleans, with the reason in
' ErrorMessage.
Imports CalvoBex.SysConst

Public Class SvcBillingInfo
    Inherits CalvoBex.SysBaseCargo

#Region "内部变量定义"

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, UPDATE updates and INITIAL writes nothing. Outside
    ''' ChangeObjStatus it is changed by ClearData, the load, copy and save paths, and the ObjStatus
    ''' setter.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants  'Object状态
    ''' <summary>
    ''' Load, save and delete failures write or append to this text, and nothing in the class resets
    ''' it, so text from earlier failures can remain in ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Database key of the row. -1 marks an object tied to no row, which the methods that default
    ''' to this key treat as no key.
    ''' </summary>
    Private lBillingInfoID As Integer
    Private strObjectNo As String '客户编号
    Private strObjectNameC As String '客户名称
    Private strRemberCode As String '代号
    Private strTaxCode As String '税号
    Private strTaxAddress As String '地址
    Private strRMBBankCode As String '国内银行号
    Private strRMBBankName As String '国内账号名称
    Private strUSDBankCode As String '国外银行号
    Private strUSDBankName As String '国外账户名称
    Private strMakingPersonNo As String '员工编号
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and both SQL builders write it as quoted text in
    ''' yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtMakingDate As Date '申请时间
    Private strNote As String '备注
    Private lpriority As Integer '优先顺序
    Private strBillingInfoNo As String '开票信息编号
    Private lValidFlag As Integer '有效标识:0-无效; 1-有效


#End Region

    Public Sub New()
        Call SetDefaultNew()
    End Sub

#Region "属性定义"

    ''' <summary>
    ''' Stores the server for all later database calls only when it reports a live connection. On
    ''' False the server held before is kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' 对象状态。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Writing the status directly bypasses ChangeObjStatus, so a caller can force SaveToDB
            ' to insert, update or skip.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 获得这个类的错误消息。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 设置或获取编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BillingInfoID() As Integer
        Get
            BillingInfoID = lBillingInfoID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the data setters, this does not mark the object changed. It only picks the
            ' row used by a parameterless LoadFromDB, CopyFromDB or Delete, and the WHERE key of
            ' GetUpdateSQL.
            lBillingInfoID = value
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取客户编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal value As String)
            ' Every data setter follows this pattern: an equal value is ignored, so assigning the
            ' same text again leaves a loaded object INITIAL, while a different value is stored
            ' and may mark the object for update. Under VB string comparison, Nothing and an empty
            ' string count as equal.
            If strObjectNo <> value Then
                strObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取客户名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectNameC() As String
        Get
            ObjectNameC = strObjectNameC
        End Get
        Set(ByVal value As String)
            If strObjectNameC <> value Then
                strObjectNameC = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取代号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal value As String)
            If strRemberCode <> value Then
                strRemberCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''设置或获取税号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TaxCode() As String
        Get
            TaxCode = strTaxCode
        End Get
        Set(ByVal value As String)
            If strTaxCode <> value Then
                strTaxCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TaxAddress() As String
        Get
            TaxAddress = strTaxAddress
        End Get
        Set(ByVal value As String)
            If strTaxAddress <> value Then
                strTaxAddress = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取国内银行号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RMBBankCode() As String
        Get
            RMBBankCode = strRMBBankCode
        End Get
        Set(ByVal value As String)
            If strRMBBankCode <> value Then
                strRMBBankCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取国内账号名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RMBBankName() As String
        Get
            RMBBankName = strRMBBankName
        End Get
        Set(ByVal value As String)
            If strRMBBankName <> value Then
                strRMBBankName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取国外银行号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property USDBankCode() As String
        Get
            USDBankCode = strUSDBankCode
        End Get
        Set(ByVal value As String)
            If strUSDBankCode <> value Then
                strUSDBankCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取国外账户名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property USDBankName() As String
        Get
            USDBankName = strUSDBankName
        End Get
        Set(ByVal value As String)
            If strUSDBankName <> value Then
                strUSDBankName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取员工编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 设置或获取申请时间 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''  设置或获取备注 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal value As String)
            If strNote <> value Then
                strNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''  设置或获取优先顺序
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property priority() As Integer
        Get
            priority = lpriority
        End Get
        Set(ByVal value As Integer)
            If lpriority <> value Then
                lpriority = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''  设置或获取编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BillingInfoNo() As String
        Get
            BillingInfoNo = strBillingInfoNo
        End Get
        Set(ByVal value As String)
            ' SaveToDB replaces this number when inserting a NEW object, so a value set here
            ' reaches the database only through an update.
            If strBillingInfoNo <> value Then
                strBillingInfoNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    '''  设置或获取有效标识
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Integer)
            If lValidFlag <> value Then
                lValidFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "公用方法"

    ''' <summary>
    ''' Reads the row for lKey, or for the object's own ID when lKey is negative or omitted. On
    ''' success it takes that key as its ID and marks the object INITIAL. A negative key with ID -1
    ''' returns False at once, leaving the fields and message as they were; any later failure,
    ''' including a missing row or no connection, goes to L1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从DB获取数值，设置初始状态
        On Error GoTo L1
        Dim bOK As Boolean = False
        If lKey < 0 Then '装入没有指明编号，采用对象内部编号
            lKey = lBillingInfoID
        End If
        If lKey < 0 Then '如果没有指明编号
            Return False
        End If
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then '装入成功
                lBillingInfoID = lKey
                bOK = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read, so the fields and the status agree with the stored
        ' row.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL

        LoadFromDB = bOK

        Exit Function

L1:
        ' ClearData also resets the ID to -1 and the status to NEW, so after a failed load the
        ' object no longer refers to any row.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Produces an unsaved duplicate of a stored row: the fields are kept, the ID becomes -1 and
    ''' the status NEW, so the next SaveToDB inserts a new row with a fresh BillingInfoNo. Example:
    ''' an unedited object loaded from ID 12 calls CopyFromDB() and takes the shortcut with no read.
    ''' If it had been edited (UPDATE), LoadFromDB(12) reloads it first and the unsaved edits are
    ''' lost.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从DB装入对象并准备新增一个相似对象
        If lKey < 0 Then '装入没有指明编号，采用对象内部编号
            lKey = lBillingInfoID
        End If
        If lKey < 0 Then '如果没有指明编号
            Return False
        End If
        ' When the key is this object's own row and its data is saved and unchanged, memory
        ' already matches the database, so it is not read again. As on the reload path, the ID is
        ' cleared and the status changes.
        If lKey = lBillingInfoID And lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL Then
            lBillingInfoID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            CopyFromDB = True
        Else
            ' A failed load has already cleared the object inside LoadFromDB.
            If LoadFromDB(lKey) = True Then
                lBillingInfoID = -1
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement from the status. After success the object is INITIAL, so calling again
    ''' writes nothing. Failures go to L1, which appends any runtime error text and returns False
    ''' without touching the status.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQLCmd As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW 'NEW
                    ' The number is fetched before GetInsertSQL because the insert writes
                    ' strBillingInfoNo. The arguments give the table and column, an extra
                    ' condition limiting the search to five-character numbers, and the text 00001;
                    ' any number the caller set is replaced.
                    strBillingInfoNo = G_objService.SB_GetNextIndex( _
                         "SvcBillingInfo", "BillingInfoNo", "And LEN(BillingInfoNo)=5", "00001")
                    strSQLCmd = GetInsertSQL()
                    ' The returned value becomes the key, and only a value above zero counts as
                    ' success. On failure the status stays NEW and lBillingInfoID keeps the
                    ' returned value, so a retry asks for another number and inserts again.
                    lBillingInfoID = G_objService.DB_GetInsertID(strSQLCmd, False)
                    If lBillingInfoID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE
                    ' The update writes every column, not only the edited ones, and targets the
                    ' row held in lBillingInfoID.
                    strSQLCmd = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write.
                Case SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL
                    SaveToDB = True
                ' Any other status, such as INSERT, is refused.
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

    ''' <summary>
    ''' Removes the row for lKey, or for the object's own ID when none is given. It loads that row
    ''' first to confirm it exists; this overwrites the fields but leaves the ID and status
    ''' unchanged. A missing row returns False without clearing, but any failure after the load
    ''' clears the object, as a success does.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除指定编号的数据
        On Error GoTo L1
        Dim strSQLCmd As String
        If lKey < 0 Then '没有指明编号，采用对象内部编号
            lKey = lBillingInfoID
        End If
        If lKey < 0 Then '没有指明编号
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If
        If LoadDataFromDB(lKey) = False Then '装入失败，数据可能不存在
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        If G_objService.DB_IsConnect Then
            strSQLCmd = "Delete From SvcBillingInfo Where BillingInfoID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                ' As in svcApplication, the fields are cleared after a delete. The object is left
                ' empty with status NEW, so a later SaveToDB starts from a blank record.
                Call ClearData()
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
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
#End Region

#Region "内部方法"

    ''' <summary>
    ''' Fills the fields from the row matching lKey but sets neither the ID nor the status; callers
    ''' do that. EOF means no match and returns False with the fields untouched. The result is set
    ''' to True before the fields are read, so an error partway jumps to L0, which returns False and
    ''' appends the error text, while fields already read keep their new values.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset = Nothing

        rs = G_objService.DB_ExecSelectSQL("Select * From SvcBillingInfo Where BillingInfoID= " & lKey, False)
        If rs.EOF Then
            LoadDataFromDB = False
            ' Each exit path, L0 included, closes the recordset through CloseRecordset.
            Call CloseRecordset(rs)
            Exit Function
        End If

        LoadDataFromDB = True
        strObjectNo = G_objService.SB_MyTrim(rs.Fields("ObjectNo").Value)
        strObjectNameC = G_objService.SB_MyTrim(rs.Fields("ObjectNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        strTaxCode = G_objService.SB_MyTrim(rs.Fields("TaxCode").Value)
        strTaxAddress = G_objService.SB_MyTrim(rs.Fields("TaxAddress").Value)
        strRMBBankCode = G_objService.SB_MyTrim(rs.Fields("RMBBankCode").Value)
        strRMBBankName = G_objService.SB_MyTrim(rs.Fields("RMBBankName").Value)
        strUSDBankCode = G_objService.SB_MyTrim(rs.Fields("USDBankCode").Value)
        strUSDBankName = G_objService.SB_MyTrim(rs.Fields("USDBankName").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
        lpriority = G_objService.SB_MyVal(rs.Fields("priority").Value)
        strBillingInfoNo = G_objService.SB_MyTrim(rs.Fields("BillingInfoNo").Value)
        lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
        Call CloseRecordset(rs)
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Call CloseRecordset(rs)
    End Function

    ''' <summary>
    ''' Closes only a recordset that exists and is still open. This lets the error path call it
    ''' whether or not the select produced a recordset.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rs As ADODB.Recordset)
        If rs IsNot Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then
            rs.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds one UPDATE that sets every column from the fields. Text goes through
    ''' SB_FormatSQLString inside quotes, priority and ValidFlag are written as bare numbers, and
    ''' MakingDate becomes yyyy-MM-dd HH:mm:ss, so the ClearData default is written as '1900-01-01
    ''' 00:00:00'. The WHERE key is the current lBillingInfoID.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSqlCmd As String

        strSqlCmd = "Update SvcBillingInfo Set "
        strSqlCmd += "ObjectNo ='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSqlCmd += "ObjectNameC ='" & G_objService.SB_FormatSQLString(strObjectNameC) & "',"
        strSqlCmd += "RemberCode ='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSqlCmd += "TaxCode ='" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSqlCmd += "TaxAddress ='" & G_objService.SB_FormatSQLString(strTaxAddress) & "',"
        strSqlCmd += "RMBBankCode ='" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSqlCmd += "RMBBankName ='" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSqlCmd += "USDBankCode ='" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSqlCmd += "USDBankName ='" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSqlCmd += "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSqlCmd += "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSqlCmd += "priority =" & lpriority & ","
        strSqlCmd += "BillingInfoNo ='" & G_objService.SB_FormatSQLString(strBillingInfoNo) & "',"
        ' This is the last SET column, so it has no trailing comma; a column added after it needs
        ' one here.
        strSqlCmd += "ValidFlag =" & lValidFlag & ""

        strSqlCmd = strSqlCmd & " Where BillingInfoID =" & lBillingInfoID

        Return strSqlCmd
    End Function

    ''' <summary>
    ''' Builds an INSERT that lists fifteen columns and their values in the same order.
    ''' BillingInfoID is not listed; SaveToDB takes the key from DB_GetInsertID instead. A new
    ''' column must go into both lists at the same position.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSqlCmd As String

        strSqlCmd = "Insert Into SvcBillingInfo ("
        strSqlCmd += "ObjectNo,"
        strSqlCmd += "ObjectNameC,"
        strSqlCmd += "RemberCode,"
        strSqlCmd += "TaxCode,"
        strSqlCmd += "TaxAddress,"
        strSqlCmd += "RMBBankCode,"
        strSqlCmd += "RMBBankName,"
        strSqlCmd += "USDBankCode,"
        strSqlCmd += "USDBankName,"
        strSqlCmd += "MakingPersonNo,"
        strSqlCmd += "MakingDate,"
        strSqlCmd += "Note,"
        strSqlCmd += "priority,"
        strSqlCmd += "BillingInfoNo,"
        strSqlCmd += "ValidFlag"
        strSqlCmd += ") Values("
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strObjectNameC) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strTaxAddress) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSqlCmd += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSqlCmd += "" & lpriority & ","
        strSqlCmd += "'" & G_objService.SB_FormatSQLString(strBillingInfoNo) & "',"
        strSqlCmd += "" & lValidFlag & ""
        strSqlCmd += ")"

        Return strSqlCmd
    End Function

    ''' <summary>
    ''' Resets every field to its blank default, the ID to -1 and the status to NEW. As a result the
    ''' next SaveToDB inserts, and a parameterless LoadFromDB, CopyFromDB or Delete stops at the
    ''' negative key.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置缺省的数值
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        lBillingInfoID = -1
        strObjectNo = ""
        strObjectNameC = ""
        strRemberCode = ""
        strTaxCode = ""
        strTaxAddress = ""
        strRMBBankCode = ""
        strRMBBankName = ""
        strUSDBankCode = ""
        strUSDBankName = ""
        strMakingPersonNo = ""
        ' The text is converted to a Date on assignment.
        dtMakingDate = "1900-01-01"
        strNote = ""
        lpriority = 0
        lValidFlag = 0
        strBillingInfoNo = ""

    End Sub

    ''' <summary>
    ''' Constructor path: a new object starts as the cleared NEW record.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Called by the data setters after a real change. Only INITIAL moves, to UPDATE; NEW, UPDATE
    ''' and INSERT stay as they are. Example: after LoadFromDB(12) the status is INITIAL; setting
    ''' TaxCode to a different value makes it UPDATE, and SaveToDB issues the UPDATE and returns it
    ''' to INITIAL.
    ''' </summary>
    Private Sub ChangeObjStatus() '状态变成Update
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW '没有改变
            Case SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE '没有改变
            Case SysObjStatusConstants.SYS_OBJ_STATUS_INITIAL '变为更新
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_UPDATE '变为更新
            Case SysObjStatusConstants.SYS_OBJ_STATUS_INSERT
        End Select
    End Sub
#End Region

End Class
