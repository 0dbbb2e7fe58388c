' Keeps one row of the SvcUnloking table in memory and moves it to and from the database through
' the shared G_objService connection. Property setters mark a loaded object as modified. SaveToDB
' reads that status to choose between an INSERT and an UPDATE. LoadFromDB and CopyFromDB fill the
' fields from a row and set the status. OpenLock and ClosLock skip this in-memory cycle: each
' checks the stored flags of a row and then updates that row's lock columns in the database
' directly.
Imports Fennoza.CalvoBex
Imports ADODB

Public Class SvcUnloking
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: ObjIsNew inserts, ObjIsModified updates, ObjIsLoad writes nothing, and any
    ''' other value is an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text rather than replace it, so messages from earlier failed
    ''' calls stay in front unless the caller clears it. OpenLock and ClosLock also put their
    ''' success text here.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means the object has no database row yet. ClearData and CopyFromDB set this, and SaveToDB
    ''' replaces it with the ID the insert returns.
    ''' </summary>
    Private lUnlokingID As Integer
    Private strWarehouseNo As String
    Private strWarehouseName As String
    Private strProposerNo As String
    Private strProposerName As String
    Private dtProposerDate As Date
    Private lApprovalFlag As Integer
    Private strApprovalPerSonNo As String
    Private strApprovalPerSonName As String
    Private dtApprovalDate As Date
    Private strApprovalNode As String
    Private lUnLokingFlag As Integer
    Private strUnLokingPerSonNo As String
    Private strUnLokingPerSonName As String
    Private dtUnLokingDate As Date
    Private lShutFlag As Integer
    Private strShutPerSonNo As String
    Private strShutPerSonName As String
    Private dtShutDate As Date
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLaststPersonNo As String
    Private dtLaststDate As Date

    Sub New()
        ' The new object starts cleared: status ObjIsNew and ID -1, so saving it straight away
        ' inserts a row.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Replaces the service only when it reports a live connection. Otherwise it returns False and
    ''' keeps the service the object already had.
    ''' </summary>
    Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the same value is a no-op. Other values are stored as given, so callers
            ' can force any status, including ObjIsDelete, which SaveToDB rejects.
            If (lObjStatus = Value) Then Return
            lObjStatus = Value
        End Set
    End Property
    Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

	'ID
	Property UnlokingID() As Integer
		Get
			Return lUnlokingID
		End Get
		Set (ByVal Value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so changing only
            ' the ID leaves the status as it is. GetUpdateSQL still uses this ID in its WHERE
            ' clause.
            lUnlokingID = Value
        End Set
    End Property

	'仓库编号
	Property WarehouseNo() As String
		Get
			Return strWarehouseNo
		End Get
		Set (ByVal Value As String)
            ' Every data setter follows this pattern: an equal value returns early so the status
            ' is not touched, and any real change goes through ChangeObjStatus.
            If (strWarehouseNo = Value) Then Return
			strWarehouseNo = Value
			' For example, after LoadFromDB the status is ObjIsLoad; setting a different warehouse
			' number turns it into ObjIsModified, so the next SaveToDB sends an UPDATE.
			ChangeObjStatus()
        End Set
    End Property

	'仓库名称
	Property WarehouseName() As String
		Get
			Return strWarehouseName
		End Get
		Set (ByVal Value As String)
            If (strWarehouseName = Value) Then Return
			strWarehouseName = Value
			ChangeObjStatus()
        End Set
    End Property

	'申请人编号
	Property ProposerNo() As String
		Get
			Return strProposerNo
		End Get
		Set (ByVal Value As String)
            If (strProposerNo = Value) Then Return
			strProposerNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'申请人姓名
	Property ProposerName() As String
		Get
			Return strProposerName
		End Get
		Set (ByVal Value As String)
            If (strProposerName = Value) Then Return
			strProposerName = Value
			ChangeObjStatus()
        End Set
    End Property

	'申请时间
	Property ProposerDate() As Date
		Get
			Return dtProposerDate
		End Get
		Set (ByVal Value As Date)
            ' Date equality compares the full value including time, so the same day at a different
            ' time still counts as a change.
            If (dtProposerDate = Value) Then Return
			dtProposerDate = Value
			ChangeObjStatus()
        End Set
    End Property

	'批准序号
	Property ApprovalFlag() As Integer
		Get
			Return lApprovalFlag
		End Get
		Set (ByVal Value As Integer)
            If (lApprovalFlag = Value) Then Return
			lApprovalFlag = Value
			ChangeObjStatus()
        End Set
    End Property

	'审批人编号
	Property ApprovalPerSonNo() As String
		Get
			Return strApprovalPerSonNo
		End Get
		Set (ByVal Value As String)
            If (strApprovalPerSonNo = Value) Then Return
			strApprovalPerSonNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'审批人姓名
	Property ApprovalPerSonName() As String
		Get
			Return strApprovalPerSonName
		End Get
		Set (ByVal Value As String)
            If (strApprovalPerSonName = Value) Then Return
			strApprovalPerSonName = Value
			ChangeObjStatus()
        End Set
    End Property

	'审批时间
	Property ApprovalDate() As Date
		Get
			Return dtApprovalDate
		End Get
		Set (ByVal Value As Date)
            If (dtApprovalDate = Value) Then Return
			dtApprovalDate = Value
			ChangeObjStatus()
        End Set
    End Property

	'审批节点
	Property ApprovalNode() As String
		Get
			Return strApprovalNode
		End Get
		Set (ByVal Value As String)
            If (strApprovalNode = Value) Then Return
			strApprovalNode = Value
			ChangeObjStatus()
        End Set
    End Property

	'开锁标识
	Property UnLokingFlag() As Integer
		Get
			Return lUnLokingFlag
		End Get
		Set (ByVal Value As Integer)
            If (lUnLokingFlag = Value) Then Return
			lUnLokingFlag = Value
			ChangeObjStatus()
        End Set
    End Property

	'开锁人编号
	Property UnLokingPerSonNo() As String
		Get
			Return strUnLokingPerSonNo
		End Get
		Set (ByVal Value As String)
            If (strUnLokingPerSonNo = Value) Then Return
			strUnLokingPerSonNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'开锁人姓名
	Property UnLokingPerSonName() As String
		Get
			Return strUnLokingPerSonName
		End Get
		Set (ByVal Value As String)
            If (strUnLokingPerSonName = Value) Then Return
			strUnLokingPerSonName = Value
			ChangeObjStatus()
        End Set
    End Property

	'开锁时间
	Property UnLokingDate() As Date
		Get
			Return dtUnLokingDate
		End Get
		Set (ByVal Value As Date)
            If (dtUnLokingDate = Value) Then Return
			dtUnLokingDate = Value
			ChangeObjStatus()
        End Set
    End Property

	'关锁标识
	Property ShutFlag() As Integer
		Get
			Return lShutFlag
		End Get
		Set (ByVal Value As Integer)
            If (lShutFlag = Value) Then Return
			lShutFlag = Value
			ChangeObjStatus()
        End Set
    End Property

	'关锁人编号
	Property ShutPerSonNo() As String
		Get
			Return strShutPerSonNo
		End Get
		Set (ByVal Value As String)
            If (strShutPerSonNo = Value) Then Return
			strShutPerSonNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'关锁人姓名
	Property ShutPerSonName() As String
		Get
			Return strShutPerSonName
		End Get
		Set (ByVal Value As String)
            If (strShutPerSonName = Value) Then Return
			strShutPerSonName = Value
			ChangeObjStatus()
        End Set
    End Property

	'关锁时间
	Property ShutDate() As Date
		Get
			Return dtShutDate
		End Get
		Set (ByVal Value As Date)
            If (dtShutDate = Value) Then Return
			dtShutDate = Value
			ChangeObjStatus()
        End Set
    End Property

	'制表人编号
	Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set (ByVal Value As String)
            If (strMakingPersonNo = Value) Then Return
			strMakingPersonNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'制表时间
	Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set (ByVal Value As Date)
            If (dtMakingDate = Value) Then Return
			dtMakingDate = Value
			ChangeObjStatus()
        End Set
    End Property

	'最后修改人编号
	Property LaststPersonNo() As String
		Get
			Return strLaststPersonNo
		End Get
		Set (ByVal Value As String)
            If (strLaststPersonNo = Value) Then Return
			strLaststPersonNo = Value
			ChangeObjStatus()
        End Set
    End Property

	'最后修改时间
	Property LaststDate() As Date
		Get
			Return dtLaststDate
		End Get
		Set (ByVal Value As Date)
            If (dtLaststDate = Value) Then Return
			dtLaststDate = Value
			ChangeObjStatus()
        End Set
	End Property

	''' <summary>
	''' Reads one row by key into the fields. It returns True only when the row exists, and then the
	''' status is ObjIsLoad.
	''' </summary>
	Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		' A negative or missing key falls back to the current ID. A cleared object still has -1,
		' so it returns False here without touching the database. Key 0 is passed on.
		If (lKey < 0) Then lKey = lUnlokingID
        If (lKey < 0) Then Return False

        Dim bResult As Boolean = False

        '1.查主表
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB already copies every column, including the ID; the key is stored
            ' again here so the ID matches the requested key.
            If LoadDataFromDB(lKey) = True Then
                lUnlokingID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '3.设定状态
        lObjStatus = SysConst.SysObjStatusConstants.ObjIsLoad
        Return bResult

L1:
        ' Any failure, whether the row is missing, there is no connection or a runtime error
        ' occurs, leaves the object fully cleared as a new, unsaved record with ID -1.
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record. On success the field values are kept, the ID
    ''' becomes -1 and the status becomes ObjIsNew, so the next SaveToDB inserts a copy instead of
    ''' updating the source row.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If (lKey < 0) Then lKey = lUnlokingID
        If (lKey < 0) Then Return False

        '1.如果被读对象已调入,则不重复调入
        If lKey = lUnlokingID And lObjStatus = SysConst.SysObjStatusConstants.ObjIsLoad Then
            ' The record is already loaded from this key, so it is not reread. The in-memory
            ' values are reused, and ID -1 with the new mark makes the next SaveToDB insert them
            ' as a fresh row.
            lUnlokingID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjIsNew
            Return True
        End If

        '2.主表从数据库装入数据
        If (LoadFromDB(lKey) = False) Then Return False

        ' Reached only after a fresh load. For example, CopyFromDB(12) on an object holding row 5
        ' loads row 12 and then detaches it, giving ID -1 and status ObjIsNew.
        lUnlokingID = -1
        lObjStatus = SysConst.SysObjStatusConstants.ObjIsNew

        Return True
    End Function

    ''' <summary>
    ''' Writes the in-memory record according to the status. On success the status becomes
    ''' ObjIsLoad, so calling it again without changes does nothing.
    ''' </summary>
    Function SaveToDB() As Boolean
        On Error GoTo L1

        '检查是否可存储
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Dim strSql As String
        Select Case (lObjStatus)
            Case SysConst.SysObjStatusConstants.ObjIsNew
                strSql = GetInsertSQL()
                ' DB_GetInsertID both runs the INSERT and returns the new key. The result goes
                ' straight into the ID field, so a failed insert leaves the field holding that
                ' result, not -1.
                lUnlokingID = G_objService.DB_GetInsertID(strSql, False)
                ' Zero and negative IDs are both treated as a failed insert.
                If (lUnlokingID <= 0) Then
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
                ' After this step the object refers to the new row, and later setter changes will
                ' produce an UPDATE for it.
                lObjStatus = SysConst.SysObjStatusConstants.ObjIsLoad
                SaveToDB = True
            Case SysConst.SysObjStatusConstants.ObjIsModified
                strSql = GetUpdateSQL()
                If Not G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
                lObjStatus = SysConst.SysObjStatusConstants.ObjIsLoad
                SaveToDB = True
            ' Nothing has changed since the load or the last save, so no SQL is sent and the call
            ' still succeeds.
            Case SysConst.SysObjStatusConstants.ObjIsLoad
                SaveToDB = True
            ' This covers ObjIsDelete and any other value set through ObjStatus.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select

        Return SaveToDB

L1:
        ' Both the explicit failures above and runtime errors trapped by On Error reach here and
        ' return False. The status is left unchanged, so a failed save can be retried.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a row by key, falling back to the current ID. Unlike LoadFromDB, a missing key
    ''' produces a message before returning False.
    ''' </summary>
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If (lKey < 0) Then lKey = lUnlokingID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False
        '删除
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so concatenating it yields only digits in the WHERE clause.
            Dim strSql As String = "Delete From SvcUnloking Where UnlokingID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' On success the object is reset by ClearData below, which also sets the status to
                ' ObjIsNew and the ID to -1. A later save would therefore insert a new row, not
                ' update the deleted one.
                lObjStatus = SysConst.SysObjStatusConstants.ObjIsNew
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

        '清空数据
        ClearData()
        Return Delete

L1:
        ' Failures keep the field values as they are; only a successful delete clears them.
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies every column of the matching row into the fields without calling the setters, so the
    ''' status is left for LoadFromDB to set. It returns False when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRsMaster As Recordset
        ' The key is an Integer, so only digits reach the WHERE clause.
        objRsMaster = G_objService.DB_ExecSelectSQL("Select * From SvcUnloking Where UnlokingID = " & lKey, False)
        ' An empty recordset is a normal "not found" result: it returns False with no error text,
        ' and LoadFromDB then clears the object.
        If objRsMaster.EOF Then
            LoadDataFromDB = False
            objRsMaster.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numeric, text and date columns each go through the service's conversion helper for their
        ' type instead of being assigned directly.
        lUnlokingID = G_objService.SB_MyVal(objRsMaster.Fields("UnlokingID").Value)
        strWarehouseNo = G_objService.SB_MyTrim(objRsMaster.Fields("WarehouseNo").Value)
        strWarehouseName = G_objService.SB_MyTrim(objRsMaster.Fields("WarehouseName").Value)
        strProposerNo = G_objService.SB_MyTrim(objRsMaster.Fields("ProposerNo").Value)
        strProposerName = G_objService.SB_MyTrim(objRsMaster.Fields("ProposerName").Value)
        dtProposerDate = G_objService.DB_MyDate(objRsMaster.Fields("ProposerDate").Value)
        lApprovalFlag = G_objService.SB_MyVal(objRsMaster.Fields("ApprovalFlag").Value)
        strApprovalPerSonNo = G_objService.SB_MyTrim(objRsMaster.Fields("ApprovalPerSonNo").Value)
        strApprovalPerSonName = G_objService.SB_MyTrim(objRsMaster.Fields("ApprovalPerSonName").Value)
        dtApprovalDate = G_objService.DB_MyDate(objRsMaster.Fields("ApprovalDate").Value)
        strApprovalNode = G_objService.SB_MyTrim(objRsMaster.Fields("ApprovalNode").Value)
        lUnLokingFlag = G_objService.SB_MyVal(objRsMaster.Fields("UnLokingFlag").Value)
        strUnLokingPerSonNo = G_objService.SB_MyTrim(objRsMaster.Fields("UnLokingPerSonNo").Value)
        strUnLokingPerSonName = G_objService.SB_MyTrim(objRsMaster.Fields("UnLokingPerSonName").Value)
        dtUnLokingDate = G_objService.DB_MyDate(objRsMaster.Fields("UnLokingDate").Value)
        lShutFlag = G_objService.SB_MyVal(objRsMaster.Fields("ShutFlag").Value)
        strShutPerSonNo = G_objService.SB_MyTrim(objRsMaster.Fields("ShutPerSonNo").Value)
        strShutPerSonName = G_objService.SB_MyTrim(objRsMaster.Fields("ShutPerSonName").Value)
        dtShutDate = G_objService.DB_MyDate(objRsMaster.Fields("ShutDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRsMaster.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRsMaster.Fields("MakingDate").Value)
        strLaststPersonNo = G_objService.SB_MyTrim(objRsMaster.Fields("LaststPersonNo").Value)
        dtLaststDate = G_objService.DB_MyDate(objRsMaster.Fields("LaststDate").Value)

        ' The recordset is closed on both the success path and the not-found path; the error
        ' handler below closes it only if it is still open.
        objRsMaster.Close()
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' The state check avoids closing a recordset that never opened or is already closed, which
        ' would raise a second error inside the handler.
        If Not objRsMaster Is Nothing AndAlso objRsMaster.State = ADODB.ObjectStateEnum.adStateOpen Then objRsMaster.Close()
        Return False
    End Function
    '生成Update 语句
    Friend Function GetUpdateSQL() As String
        ' Builds one UPDATE that writes every column except the key, whether or not it changed,
        ' using the values currently in the fields.
        Dim strSql As String
        strSql = "Update SvcUnloking Set "

strSql &= "WarehouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo)  & "',"
strSql &= "WarehouseName='" & G_objService.SB_FormatSQLString(strWarehouseName)  & "',"
strSql &= "ProposerNo='" & G_objService.SB_FormatSQLString(strProposerNo)  & "',"
strSql &= "ProposerName='" & G_objService.SB_FormatSQLString(strProposerName)  & "',"
' Dates are written as text in the pattern year-month-day hours:minutes:seconds. A cleared date is
' therefore written as 1900-01-01 00:00:00.
strSql &= "ProposerDate='" & Format(dtProposerDate, "yyyy-MM-dd HH:mm:ss") & "',"
' Integer flags are concatenated without quotes. String fields are passed through
' SB_FormatSQLString and wrapped in single quotes.
strSql &= "ApprovalFlag=" & lApprovalFlag  & ","
strSql &= "ApprovalPerSonNo='" & G_objService.SB_FormatSQLString(strApprovalPerSonNo)  & "',"
strSql &= "ApprovalPerSonName='" & G_objService.SB_FormatSQLString(strApprovalPerSonName)  & "',"
strSql &= "ApprovalDate='" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "ApprovalNode='" & G_objService.SB_FormatSQLString(strApprovalNode)  & "',"
strSql &= "UnLokingFlag=" & lUnLokingFlag  & ","
strSql &= "UnLokingPerSonNo='" & G_objService.SB_FormatSQLString(strUnLokingPerSonNo)  & "',"
strSql &= "UnLokingPerSonName='" & G_objService.SB_FormatSQLString(strUnLokingPerSonName)  & "',"
strSql &= "UnLokingDate='" & Format(dtUnLokingDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "ShutFlag=" & lShutFlag  & ","
strSql &= "ShutPerSonNo='" & G_objService.SB_FormatSQLString(strShutPerSonNo)  & "',"
strSql &= "ShutPerSonName='" & G_objService.SB_FormatSQLString(strShutPerSonName)  & "',"
strSql &= "ShutDate='" & Format(dtShutDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo)  & "',"
strSql &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "LaststPersonNo='" & G_objService.SB_FormatSQLString(strLaststPersonNo)  & "',"
strSql &= "LaststDate='" & Format(dtLaststDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The WHERE clause uses the current ID, so the UPDATE targets the row that was loaded or
        ' last inserted.
        strSql &= " Where UnlokingID=" & lUnlokingID


        Return strSql
    End Function
    '生成insert语句
    Friend Function GetInsertSQL() As String
        ' The column list and the value list must stay in the same order and have the same count.
        ' Adding a column means adding it to both, and also to GetUpdateSQL, LoadDataFromDB and
        ' ClearData.
        Dim strSql As String
        strSql = "Insert Into SvcUnloking ("
        strSql &= "WarehouseNo,"
        strSql &= "WarehouseName,"
        strSql &= "ProposerNo,"
        strSql &= "ProposerName,"
        strSql &= "ProposerDate,"
        strSql &= "ApprovalFlag,"
        strSql &= "ApprovalPerSonNo,"
        strSql &= "ApprovalPerSonName,"
        strSql &= "ApprovalDate,"
        strSql &= "ApprovalNode,"
        strSql &= "UnLokingFlag,"
        strSql &= "UnLokingPerSonNo,"
        strSql &= "UnLokingPerSonName,"
        strSql &= "UnLokingDate,"
        strSql &= "ShutFlag,"
        strSql &= "ShutPerSonNo,"
        strSql &= "ShutPerSonName,"
        strSql &= "ShutDate,"
        strSql &= "MakingPersonNo,"
        strSql &= "MakingDate,"
        strSql &= "LaststPersonNo,"
        strSql &= "LaststDate"
        strSql &= ") Values("

strSql &= "'" & G_objService.SB_FormatSQLString(strWarehouseNo)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strWarehouseName)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strProposerNo)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strProposerName)  & "',"
strSql &= "'" & Format(dtProposerDate, "yyyy-MM-dd HH:mm:ss") & "',"
' Numeric values go in unquoted, matching the quoting rules in GetUpdateSQL.
strSql &= lApprovalFlag  & ","
strSql &= "'" & G_objService.SB_FormatSQLString(strApprovalPerSonNo)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strApprovalPerSonName)  & "',"
strSql &= "'" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strApprovalNode)  & "',"
strSql &= lUnLokingFlag  & ","
strSql &= "'" & G_objService.SB_FormatSQLString(strUnLokingPerSonNo)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strUnLokingPerSonName)  & "',"
strSql &= "'" & Format(dtUnLokingDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= lShutFlag  & ","
strSql &= "'" & G_objService.SB_FormatSQLString(strShutPerSonNo)  & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strShutPerSonName)  & "',"
strSql &= "'" & Format(dtShutDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo)  & "',"
strSql &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
strSql &= "'" & G_objService.SB_FormatSQLString(strLaststPersonNo)  & "',"
strSql &= "'" & Format(dtLaststDate, "yyyy-MM-dd HH:mm:ss") & "'"
		strSql &= ")"
        Return strSql
    End Function

    ''' <summary>
    ''' Resets the object to an unsaved state: status ObjIsNew, ID -1, empty strings, zero flags and
    ''' the date 1900-01-01. It is used by the constructor, by load failures and by a successful
    ''' Delete.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysConst.SysObjStatusConstants.ObjIsNew
		lUnlokingID = -1
		strWarehouseNo = ""
		strWarehouseName = ""
		strProposerNo = ""
		strProposerName = ""
		' 1900-01-01 is the value the SQL builders write for any date that was never set.
		dtProposerDate = CDate("1900-01-01")
		lApprovalFlag = 0
		strApprovalPerSonNo = ""
		strApprovalPerSonName = ""
		dtApprovalDate = CDate("1900-01-01")
		strApprovalNode = ""
		lUnLokingFlag = 0
		strUnLokingPerSonNo = ""
		strUnLokingPerSonName = ""
		dtUnLokingDate = CDate("1900-01-01")
		lShutFlag = 0
		strShutPerSonNo = ""
		strShutPerSonName = ""
		dtShutDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		dtMakingDate = CDate("1900-01-01")
		strLaststPersonNo = ""
		dtLaststDate = CDate("1900-01-01")
	End Sub

    Private Sub SetDefaultNew()
        ClearData()
	End Sub
    ''' <summary>
    ''' Moves only ObjIsLoad to ObjIsModified. ObjIsNew stays new so the object is still inserted,
    ''' ObjIsModified stays as it is, and ObjIsDelete is left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ObjIsNew
            Case SysConst.SysObjStatusConstants.ObjIsModified
            Case SysConst.SysObjStatusConstants.ObjIsLoad
                lObjStatus = SysConst.SysObjStatusConstants.ObjIsModified
            Case SysConst.SysObjStatusConstants.ObjIsDelete
        End Select
    End Sub


    ''' <summary>
    ''' Marks a request row as unlocked in the database. The row must have ApprovalFlag 1 and
    ''' ShutFlag 0, and the current user's number and name are recorded. It works on the row by key
    ''' and never changes ObjStatus.
    ''' </summary>
    Function OpenLock(ByVal lUnlokingID As Integer) As Boolean
        If lUnlokingID > 0 Then
            Dim strSQL As String = ""
            Dim objData As DataTable = Nothing
            '查询登录用户姓名
            strSQL = "select EmployeeNameC from MTEmployee where EmployeeNo  = '" & Me.G_objService.SB_FormatSQLString(Me.G_objService.LG_GetParaStr(101)) & "'"

            ' The user's number comes from LG_GetParaStr(101), and the matching employee name is
            ' stored in this object's approval-person-name field without going through the setter,
            ' so the status does not change.
            objData = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objData.Rows.Count > 0 Then
                Me.strApprovalPerSonName = objData.Rows(0)("EmployeeNameC")
            End If

            ' The parameter hides the ID field, so the check runs against the requested row, not
            ' the one held in memory. The flags read here overwrite the in-memory flag fields
            ' directly.
            strSQL = "Select ApprovalFlag,ShutFlag from SvcUnloking where UnlokingID=" & lUnlokingID

            objData = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If objData.Rows.Count > 0 Then
                lApprovalFlag = objData.Rows(0).Item("ApprovalFlag")
                lShutFlag = objData.Rows(0).Item("ShutFlag")
            End If

            ' For example, ApprovalFlag 1 and ShutFlag 0 lead to the update. ShutFlag 1 is refused
            ' whatever the approval state, and ApprovalFlag 0 with ShutFlag 0 is refused as not
            ' yet approved.
            If lShutFlag = 0 Then
                If lApprovalFlag = 1 Then
                    ' ApprovalFlag=1 is repeated in the WHERE clause, so the database applies the
                    ' approval condition again when it writes the row. GETDATE() stamps the unlock
                    ' time with the database server's clock.
                    strSQL = "Update SvcUnloking set UnLokingFlag=1,ShutFlag=0,UnLokingDate=GETDATE(),UnLokingPerSonNo='" & Me.G_objService.SB_FormatSQLString(Me.G_objService.LG_GetParaStr(101)) & "',UnLokingPerSonName='" & _
                        Me.G_objService.SB_FormatSQLString(Me.strApprovalPerSonName) & "' where UnlokingID=" & lUnlokingID & " And  ApprovalFlag=1"
                    If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.strErrorMsg = "开锁成功！"
                        Return True
                    End If
                Else
                    Me.strErrorMsg = "开锁失败！该申请未审批！"
                    Return False
                End If
            Else
                Me.strErrorMsg = "该申请已失效！不允许开锁！"
            End If

        Else
            ' Zero and negative IDs are rejected before any query is run, and the rejected value
            ' appears at the start of the message.
            Me.strErrorMsg = lUnlokingID & "错误！开锁失败！"
            Return False
        End If

    End Function


    ''' <summary>
    ''' Marks an approved request as closed. It clears UnLokingFlag, sets ShutFlag and records the
    ''' current user and the server time. ShutFlag is not checked first, so an already closed row is
    ''' closed again.
    ''' </summary>
    Function ClosLock(ByVal lUnlokingID As Integer) As Boolean
        If lUnlokingID > 0 Then
            Dim strSQL As String = ""
            Dim objData As DataTable = Nothing
            '查询登录用户姓名
            strSQL = "select EmployeeNameC from MTEmployee where EmployeeNo  = '" & Me.G_objService.SB_FormatSQLString(Me.G_objService.LG_GetParaStr(101)) & "'"

            objData = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objData.Rows.Count > 0 Then
                Me.strApprovalPerSonName = objData.Rows(0)("EmployeeNameC")
            End If

            ' Only the approval flag is read here. After a successful close, ShutFlag is 1, so
            ' OpenLock refuses that request from then on.
            strSQL = "Select ApprovalFlag from SvcUnloking where UnlokingID=" & lUnlokingID
            objData = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objData.Rows.Count > 0 Then
                lApprovalFlag = objData.Rows(0).Item("ApprovalFlag")
            End If
            If lApprovalFlag = 1 Then
                ' As in OpenLock, the approval condition is repeated in the WHERE clause, and the
                ' shut time comes from the database server through GETDATE().
                strSQL = "Update SvcUnloking set UnLokingFlag=0,ShutFlag=1,ShutDate=GETDATE(),ShutPerSonNo='" & Me.G_objService.SB_FormatSQLString(Me.G_objService.LG_GetParaStr(101)) & "',ShutPerSonName='" & _
                    Me.G_objService.SB_FormatSQLString(Me.strApprovalPerSonName) & "' where UnlokingID=" & lUnlokingID & "And  ApprovalFlag=1"
                If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    Me.strErrorMsg = "关锁成功！"
                    Return True
                End If
            Else
                ' A request that is not approved can be neither opened nor closed; both methods
                ' refuse it with their own message.
                Me.strErrorMsg = "关锁失败！该申请未审批！"
                Return False
            End If

        Else
            Me.strErrorMsg = lUnlokingID & "错误！关锁失败！"
            Return False
        End If

    End Function

End Class
