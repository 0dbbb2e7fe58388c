' Maps one row of the ConMOP table to an in-memory object and moves it to and from the database
' through G_objService, which SetService assigns only when the given service reports a live
' connection. Each column has a backing field, and the property setters mark a loaded object as
' modified. SaveToDB uses that status to choose INSERT, UPDATE or no write. LoadFromDB reads a row
' by key, CopyFromDB loads a row and detaches it so the next save inserts a copy, and Delete
' removes the row together with the ConMStatus rows it points to. Failures return False and append
' text to ErrorMessage.
Imports ADODB.CommandTypeEnum
Imports ADODB.ConnectModeEnum
Imports ADODB.CursorOptionEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.EventStatusEnum
Imports ADODB.EventReasonEnum
Imports ADODB.FieldAttributeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.IsolationLevelEnum
Imports ADODB.SchemaEnum

''' <summary>集装箱用箱单位操作过程表</summary>
Public Class ConMOP
    ''' <summary> 设置数据库联结 </summary>
    ''' <param name="objSvc">数据库服务对象</param>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a live connection; on False any service
        ' assigned earlier stays in place and later calls keep using it.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Record state that drives SaveToDB: NEW inserts, MODIFIED updates, LOADED writes nothing, and
    ''' any other value is an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary> 对象状态 </summary>
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            objStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing the property sets the state directly and skips ChangeObjStatus, so a caller
            ' can force NEW or MODIFIED to make the next SaveToDB insert or update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Error text is only assigned or appended and is never cleared, neither by ClearData nor by a
    ''' successful call, so it can still hold text from earlier failures; read it right after a call
    ''' returns False.
    ''' </summary>
    Private strErrorMsg As String    '取得错误信息
    ''' <summary>返回错误信息</summary>
    Public ReadOnly Property [ErrorMessage]() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Primary key, where -1 means no database row; it is set by a successful LoadFromDB and by the
    ''' insert in SaveToDB.
    ''' </summary>
    Private lConMOpID As Integer
    ''' <summary>编号</summary>
    Public Property ConMOpID() As Integer
        Get
            ConMOpID = lConMOpID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this one does not call ChangeObjStatus, so changing only
            ' the key leaves the state as it is; an UPDATE built afterwards targets the row with
            ' the new key.
            lConMOpID = Value
        End Set
    End Property
    Private lConMConID As Integer
    ''' <summary>集装箱编号</summary>
    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter writes only on a real change and then calls ChangeObjStatus, so
            ' assigning the same value to a loaded object keeps it LOADED and SaveToDB skips the
            ' write.
            If lConMConID <> Value Then
                lConMConID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lConOpType As Integer
    ''' <summary>箱动操作类型</summary>
    Public Property ConOpType() As Integer
        Get
            ConOpType = lConOpType
        End Get
        Set(ByVal Value As Integer)
            If lConOpType <> Value Then
                lConOpType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lOpIndex As Integer
    ''' <summary>箱动操作序号</summary>
    Public Property OpIndex() As Integer
        Get
            OpIndex = lOpIndex
        End Get
        Set(ByVal Value As Integer)
            If lOpIndex <> Value Then
                lOpIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strOPCompanyNo As String
    ''' <summary>场动操作发生所代表的单位编号</summary>
    Public Property OPCompanyNo() As String
        Get
            OPCompanyNo = strOPCompanyNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so replacing one
            ' with the other does not count as a change.
            If strOPCompanyNo <> Value Then
                strOPCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lConOPPayType As Integer
    ''' <summary>箱动单位的结算方式</summary>
    Public Property ConOPPayType() As Integer
        Get
            ConOPPayType = lConOPPayType
        End Get
        Set(ByVal Value As Integer)
            If lConOPPayType <> Value Then
                lConOPPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field keeps any time of day, but GetInsertSQL and GetUpdateSQL write only the date part;
    ''' the same holds for the Get and Back dates.
    ''' </summary>
    Private dtMakingDate As Date
    ''' <summary>编制日期</summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strMakingPersonNo As String
    ''' <summary>制单人编号</summary>
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strConOPNote As String
    ''' <summary>操作说明</summary>
    Public Property ConOPNote() As String
        Get
            ConOPNote = strConOPNote
        End Get
        Set(ByVal Value As String)
            If strConOPNote <> Value Then
                strConOPNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lStatusOPType As Integer
    ''' <summary>本次操作有关的状态操作（做在一个表内的集装箱状态）</summary>
    Public Property StatusOPType() As Integer
        Get
            StatusOPType = lStatusOPType
        End Get
        Set(ByVal Value As Integer)
            If lStatusOPType <> Value Then
                lStatusOPType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lGetFlag As Integer
    ''' <summary>是否包含接收操作</summary>
    Public Property GetFlag() As Integer
        Get
            GetFlag = lGetFlag
        End Get
        Set(ByVal Value As Integer)
            If lGetFlag <> Value Then
                lGetFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ID of a linked ConMStatus row; a value above 0 makes Delete remove that row as well, and
    ''' ClearData resets it to -1.
    ''' </summary>
    Private lGetConStatusID As Integer
    Public Property GetConStatusID() As Integer
        Get
            GetConStatusID = lGetConStatusID
        End Get
        Set(ByVal Value As Integer)
            If lGetConStatusID <> Value Then
                lGetConStatusID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strGetNote As String
    Public Property GetNote() As String
        Get
            GetNote = strGetNote
        End Get
        Set(ByVal Value As String)
            If strGetNote <> Value Then
                strGetNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private dtGetMakingDate As Date
    Public Property GetMakingDate() As Date
        Get
            GetMakingDate = dtGetMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtGetMakingDate <> Value Then
                dtGetMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strGetMakingPersonNo As String
    Public Property GetMakingPersonNo() As String
        Get
            GetMakingPersonNo = strGetMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strGetMakingPersonNo <> Value Then
                strGetMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lBackFlag As Integer
    ''' <summary>是否包含转还操作</summary>
    Public Property BackFlag() As Integer
        Get
            BackFlag = lBackFlag
        End Get
        Set(ByVal Value As Integer)
            If lBackFlag <> Value Then
                lBackFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same rule as GetConStatusID: above 0, Delete also removes this ConMStatus row.
    ''' </summary>
    Private lBackConStatusID As Integer
    Public Property BackConStatusID() As Integer
        Get
            BackConStatusID = lBackConStatusID
        End Get
        Set(ByVal Value As Integer)
            If lBackConStatusID <> Value Then
                lBackConStatusID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBackNote As String
    Public Property BackNote() As String
        Get
            BackNote = strBackNote
        End Get
        Set(ByVal Value As String)
            If strBackNote <> Value Then
                strBackNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private dtBackMakingDate As Date
    Public Property BackMakingDate() As Date
        Get
            BackMakingDate = dtBackMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtBackMakingDate <> Value Then
                dtBackMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBackMakingPersonNo As String
    Public Property BackMakingPersonNo() As String
        Get
            BackMakingPersonNo = strBackMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strBackMakingPersonNo <> Value Then
                strBackMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>从数据库中载入数据</summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A missing key falls back to the current ConMOpID; if that is still negative, as after
        ' ClearData, the call returns False with no fields cleared and no error text.
        If lKey < 0 Then lKey = lConMOpID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the backing fields directly, so no setter runs and the state is
            ' not pushed to MODIFIED while reading.
            If LoadDataFromDB(lKey) Then
                ' The key is set only after a row was found; on a miss the L1 path clears every
                ' field and ConMOpID stays -1.
                lConMOpID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success; LOADED makes later setter calls switch the state to MODIFIED.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED
        Exit Function
L1:
        ' Any failure, including a row that does not exist, resets the object to an empty NEW
        ' record, so earlier field values are lost.
        Call ClearData()
        ' ErrorToString() is appended to whatever message was set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>从数据库中复制数据</summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lConMOpID
        If lKey < 0 Then CopyFromDB = False : Exit Function
        ' When this record is already loaded under the same key, no database read is made. As on
        ' the reload path, the key is dropped and the status changes to new.
        If lKey = lConMOpID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED Then
            lConMOpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
            CopyFromDB = True
            Exit Function
        End If
        ' LoadFromDB fills the fields from row lKey, then the key drops to -1 and the state goes
        ' to NEW, so the next SaveToDB inserts those values as a new row instead of updating the
        ' source. For example, CopyFromDB(15) followed by SaveToDB stores a second row with the
        ' values of row 15, and this object takes the new key. On a failed load the fields have
        ' already been cleared.
        If LoadFromDB(lKey) Then
            lConMOpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
            Return True
        End If
        CopyFromDB = False
    End Function
    ''' <summary>存入数据库</summary>
    Public Function SaveToDB() As Boolean

        Dim sSQL As String
        On Error GoTo L1
        ' Every branch below needs a live connection on the shared service.
        If G_objService.DB_IsConnect() Then
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
                sSQL = GetInsertSQL()
                ' DB_GetInsertID runs the INSERT and returns the new key, which is written to
                ' ConMOpID before it is checked; only a value above 0 counts as success and moves
                ' the state to LOADED.
                lConMOpID = G_objService.DB_GetInsertID(sSQL, False)
                If lConMOpID > 0 Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_MODIFIED
                ' The UPDATE writes every column, not only the changed ones, and selects the row
                ' by the current ConMOpID.
                sSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            ' A LOADED object has no unsaved edits, so True is returned without touching the
            ' database.
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED
                SaveToDB = True
            ' The DELETED state, or any other value set through objStatus, cannot be saved.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>从数据库中删除此对象</summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' As in LoadFromDB, a missing key falls back to ConMOpID; a key still below 0 sets an
        ' error and returns False.
        If lKey < 0 Then lKey = lConMOpID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        ' When this exact row is already loaded its fields are reused; otherwise it is loaded
        ' first, so that GetConStatusID and BackConStatusID come from the row being deleted. A
        ' failed load leaves the return value at its default of False and replaces the error text.
        If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED And lConMOpID = lKey Then
        Else
            If LoadFromDB(lKey) = False Then strErrorMsg = "Load From DB Error!" : Exit Function
        End If
        Delete = False
        Dim sSQL As String
        If G_objService.DB_IsConnect() Then
            ' The statements are joined by line breaks and sent in one DB_ExecUpdateSQL call. For
            ' key 7 with GetConStatusID 12 and BackConStatusID -1, the text holds two DELETE
            ' statements: one for ConMOP row 7 and one for ConMStatus row 12.
            sSQL = "Delete From ConMOP Where ConMOpID= " & lKey & vbCrLf
            If lGetConStatusID > 0 Then
                sSQL = sSQL & "Delete From ConMStatus Where ConMStatusID= " & lGetConStatusID & vbCrLf
            End If
            If lBackConStatusID > 0 Then
                sSQL = sSQL & "Delete From ConMStatus Where ConMStatusID= " & lBackConStatusID & vbCrLf
            End If
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                ' The state becomes NEW; ClearData below then resets the rest of the object.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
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

        ' After a successful delete every field is reset and the key becomes -1. A SaveToDB
        ' without further edits would insert a row with the cleared values.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>从数据库中读入数据</summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rdSet As ADODB.Recordset
        ' SELECT * is read by column name, so the names below must match the table columns; the
        ' Integer key is concatenated without quotes.
        rdSet = G_objService.DB_ExecSelectSQL("Select * From ConMOP Where ConMOpID = " & lKey, False)
        ' With no matching row the recordset is closed and False is returned, with no error text
        ' added.
        If rdSet.EOF Then LoadDataFromDB = False : rdSet.Close() : Exit Function
        LoadDataFromDB = True
        ' Numbers, text and dates each go through their own service helper before being stored;
        ' ConMOpID itself is not read here, because the caller sets it.
        lConMConID = G_objService.SB_MyVal(rdSet.Fields("ConMConID").Value)
        lConOpType = G_objService.SB_MyVal(rdSet.Fields("ConOpType").Value)
        lOpIndex = G_objService.SB_MyVal(rdSet.Fields("OpIndex").Value)
        strOPCompanyNo = G_objService.SB_MyTrim(rdSet.Fields("OPCompanyNo").Value)
        lConOPPayType = G_objService.SB_MyVal(rdSet.Fields("ConOPPayType").Value)
        dtMakingDate = G_objService.DB_MyDate(rdSet.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdSet.Fields("MakingPersonNo").Value)
        strConOPNote = G_objService.SB_MyTrim(rdSet.Fields("ConOPNote").Value)
        lStatusOPType = G_objService.SB_MyVal(rdSet.Fields("StatusOPType").Value)
        lGetFlag = G_objService.SB_MyVal(rdSet.Fields("GetFlag").Value)
        lGetConStatusID = G_objService.SB_MyVal(rdSet.Fields("GetConStatusID").Value)
        strGetNote = G_objService.SB_MyTrim(rdSet.Fields("GetNote").Value)
        dtGetMakingDate = G_objService.DB_MyDate(rdSet.Fields("GetMakingDate").Value)
        strGetMakingPersonNo = G_objService.SB_MyTrim(rdSet.Fields("GetMakingPersonNo").Value)
        lBackFlag = G_objService.SB_MyVal(rdSet.Fields("BackFlag").Value)
        lBackConStatusID = G_objService.SB_MyVal(rdSet.Fields("BackConStatusID").Value)
        strBackNote = G_objService.SB_MyTrim(rdSet.Fields("BackNote").Value)
        dtBackMakingDate = G_objService.DB_MyDate(rdSet.Fields("BackMakingDate").Value)
        strBackMakingPersonNo = G_objService.SB_MyTrim(rdSet.Fields("BackMakingPersonNo").Value)
        rdSet.Close()
        Exit Function
L0:
        ' The recordset is closed only if it was opened before the error, and the error text is
        ' appended for the caller.
        If Not rdSet Is Nothing AndAlso rdSet.State = ADODB.ObjectStateEnum.adStateOpen Then rdSet.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>得到更新SQL语句</summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every column is written from the backing fields. When a column is added, this list must
        ' be kept in step with GetInsertSQL and LoadDataFromDB.
        strSQL = "Update ConMOP Set "
        strSQL = strSQL & "ConMConID=" & lConMConID & ","
        strSQL = strSQL & "ConOpType=" & lConOpType & ","
        strSQL = strSQL & "OpIndex=" & lOpIndex & ","
        strSQL = strSQL & "OPCompanyNo='" & SqlText(strOPCompanyNo) & "',"
        strSQL = strSQL & "ConOPPayType=" & lConOPPayType & ","
        ' Dates are written as quoted yyyy-MM-dd text, so any time of day is dropped and the
        ' database parses the text; the 1900-01-01 default from ClearData is written the same way.
        strSQL = strSQL & "MakingDate='" & Strings.Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "MakingPersonNo='" & SqlText(strMakingPersonNo) & "',"
        strSQL = strSQL & "ConOPNote='" & SqlText(strConOPNote) & "',"
        strSQL = strSQL & "StatusOPType=" & lStatusOPType & ","
        strSQL = strSQL & "GetFlag=" & lGetFlag & ","
        strSQL = strSQL & "GetConStatusID=" & lGetConStatusID & ","
        strSQL = strSQL & "GetNote='" & SqlText(strGetNote) & "',"
        strSQL = strSQL & "GetMakingDate='" & Strings.Format(dtGetMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "GetMakingPersonNo='" & SqlText(strGetMakingPersonNo) & "',"
        strSQL = strSQL & "BackFlag=" & lBackFlag & ","
        strSQL = strSQL & "BackConStatusID=" & lBackConStatusID & ","
        strSQL = strSQL & "BackNote='" & SqlText(strBackNote) & "',"
        strSQL = strSQL & "BackMakingDate='" & Strings.Format(dtBackMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "BackMakingPersonNo='" & SqlText(strBackMakingPersonNo) & "'"
        ' The row is chosen by ConMOpID, which is not itself updated.
        strSQL = strSQL & " Where ConMOpID=" & lConMOpID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>得到SQL字符串常量的内容</summary>
    Private Function SqlText(ByVal Value As String) As String
        ' The value is trimmed through SB_MyTrim, then each single quote is doubled so the value
        ' stays inside its quoted literal; for example a'b becomes a''b.
        Return Replace(G_objService.SB_MyTrim(Value), "'", "''")
    End Function
    ''' <summary>得到插入SQL语句</summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' ConMOpID is left out of the column list so the database assigns it; SaveToDB gets it
        ' back from DB_GetInsertID.
        strSQL = "Insert Into ConMOP ("
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "ConOpType,"
        strSQL = strSQL & "OpIndex,"
        strSQL = strSQL & "OPCompanyNo,"
        strSQL = strSQL & "ConOPPayType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ConOPNote,"
        strSQL = strSQL & "StatusOPType,"
        strSQL = strSQL & "GetFlag,"
        strSQL = strSQL & "GetConStatusID,"
        strSQL = strSQL & "GetNote,"
        strSQL = strSQL & "GetMakingDate,"
        strSQL = strSQL & "GetMakingPersonNo,"
        strSQL = strSQL & "BackFlag,"
        strSQL = strSQL & "BackConStatusID,"
        strSQL = strSQL & "BackNote,"
        strSQL = strSQL & "BackMakingDate,"
        strSQL = strSQL & "BackMakingPersonNo"
        strSQL = strSQL & ") Values("
        ' Values follow the order of the column list above exactly: numbers unquoted, text through
        ' SqlText, and dates as quoted yyyy-MM-dd.
        strSQL = strSQL & lConMConID & ","
        strSQL = strSQL & lConOpType & ","
        strSQL = strSQL & lOpIndex & ","
        strSQL = strSQL & "'" & SqlText(strOPCompanyNo) & "',"
        strSQL = strSQL & lConOPPayType & ","
        strSQL = strSQL & "'" & Strings.Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & SqlText(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & SqlText(strConOPNote) & "',"
        strSQL = strSQL & lStatusOPType & ","
        strSQL = strSQL & lGetFlag & ","
        strSQL = strSQL & lGetConStatusID & ","
        strSQL = strSQL & "'" & SqlText(strGetNote) & "',"
        strSQL = strSQL & "'" & Strings.Format(dtGetMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & SqlText(strGetMakingPersonNo) & "',"
        strSQL = strSQL & lBackFlag & ","
        strSQL = strSQL & lBackConStatusID & ","
        strSQL = strSQL & "'" & SqlText(strBackNote) & "',"
        strSQL = strSQL & "'" & Strings.Format(dtBackMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & SqlText(strBackMakingPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>清除数据</summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Resets to a NEW record with key -1, so a following SaveToDB inserts rather than updates.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
        lConMOpID = -1
        ' -1 is the empty value for ID fields; Delete removes only status rows whose IDs are above
        ' 0.
        lConMConID = -1
        lConOpType = 0
        lOpIndex = 0
        strOPCompanyNo = ""
        lConOPPayType = 0
        ' Dates start at 1900-01-01 rather than the default value of the Date type.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strConOPNote = ""
        lStatusOPType = 0
        lGetFlag = 0
        lGetConStatusID = -1
        strGetNote = ""
        dtGetMakingDate = CDate("1900-01-01")
        strGetMakingPersonNo = ""
        lBackFlag = 0
        lBackConStatusID = -1
        strBackNote = ""
        dtBackMakingDate = CDate("1900-01-01")
        strBackMakingPersonNo = ""
    End Sub
    ''' <summary>设置缺省值</summary>
    Private Sub SetDefaultNew()
        ' New objects start from the same empty state that ClearData sets up.
        Call ClearData()
    End Sub
    ''' <summary>改变对象状态</summary>
    Private Sub ChangeObjStatus()
        ' Only LOADED moves to MODIFIED. NEW stays NEW so edits before the first save still lead
        ' to an INSERT, MODIFIED stays as it is, and DELETED is left unchanged.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.SC_OBJ_STATUS_DELETED
        End Select
    End Sub

    ''' <summary>
    ''' 初始化
    ''' </summary>
    Public Sub New()
        ' A fresh object is NEW with ConMOpID -1; it needs LoadFromDB or property values before
        ' SaveToDB has anything meaningful to write.
        Call SetDefaultNew()
    End Sub

End Class
