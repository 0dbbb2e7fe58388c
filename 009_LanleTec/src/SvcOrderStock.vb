' Holds one row of the SvcOrderStock table in memory and moves it to and from the database through
' G_objService, which SetService assigns here. Each property setter that sees a real change calls
' ChangeObjStatus, which moves a saved record from OB_NORMAL to OB_CHANGED. SaveToDB reads
' lObjStatus to choose its action: an INSERT for OB_EMPTY, an UPDATE for OB_CHANGED, nothing for
' OB_NORMAL, and a failure for any other state. LoadFromDB and Delete fetch the row by
' OrderStockID through LoadDataFromDB. CopyFromDB loads a row and then detaches it from its key,
' so the next save inserts it as a new row.
Option Strict Off
Option Explicit On
Imports CalvoBex
Public Class SvcOrderStock
	Inherits SysBaseCargo
	'本地数据
    Private lObjStatus As SysConst.SysObjStatusConstants '数据状态
	''' <summary>
	''' Set by SaveToDB and Delete when they fail, and never cleared by a later success, so read it
	''' only after a False return. A failed LoadFromDB does not set it, because LoadDataFromDB sends
	''' its exception text to Sys_WriteDebug instead.
	''' </summary>
	Private strErrorMsg As String '错误信息

	''' <summary>
	''' Primary key of the row. -1 means no row: ClearData and CopyFromDB set it, and LoadFromDB,
	''' CopyFromDB and Delete fall back to it when called without a key.
	''' </summary>
	Private lOrderStockID As Integer '报账编号
	''' <summary>
	''' ClearData sets this and lHBillID to -1, and the SQL builders write that value as is, e.g.
	''' "OrderBillID =-1,".
	''' </summary>
	Private lOrderBillID As Integer '委托报账编号
	Private lHBillID As Integer '汇票编号
	Private strStockCode As String '报账编号
	Private strStockCompanyNo As String '委托单位编号
	''' <summary>
	''' The three date fields default to 1900-01-01 from ClearData, not to Nothing, so they always
	''' have a value to format into SQL.
	''' </summary>
	Private dtStockDate As Date '委托报账日期
	Private lStatusStockType As Integer '报账状态
	Private strStockNote As String '内部备注
	Private strBadNote As String '异常原因
	Private dtStockOutDate As Date '报账完成日期
	Private dtStockCutDate As Date '票据截单日期
	Private lStkGetType As Integer '取票方式
	Private strStkGetTime As String '取票时间
	Private strStkGetContactor As String '取票联系人
	Private strStkGetAddress As String '取票公司地址
	Private strStkGetTel As String '联系电话
	Private strStockSysNote As String '系统备注
	Private lStockResultType As Integer '报账结果
	Private lStockOptType As Integer '操作类型
	Private lStockBreakCount As Integer '延迟、失败次数
	Private lTruckResultType As Integer '货车反馈类型
	Private lTruckOptType As Integer '操作类型
	Private strTruckCompanyNo As String '货车报账委托单位
	Private strTruckNote As String '货车报账情况
	Private strDevSign As String '开发标记
    Private strSize As String '状态控制
	Private lStockOutFlag As Integer '报账完成标记
	Private strStockOutPerNo As String '报账完成经办人
	Private lStockFlag As Integer '核销标记
	Private strStockPerNo As String '核销经办人

    ''' <summary>
    ''' A new instance starts cleared: OB_EMPTY with OrderStockID -1, so SaveToDB inserts it unless
    ''' a load comes first.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Takes the service only when DB_IsConnect is true. On False, the G_objService already held
    ''' stays in place and is still used by every later SQL call.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writing this overrides the state machine. Setting OB_EMPTY on a loaded record makes the next
    ''' SaveToDB insert a new row and replace OrderStockID with the new key; setting OB_NORMAL makes
    ''' SaveToDB skip the write.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' does not mark a record dirty. If the record is already OB_CHANGED, the next UPDATE goes to
    ''' the row with the new key.
    ''' </summary>
    Public Property OrderStockID() As Integer
        Get
            Return lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            lOrderStockID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every setter from here on follows one rule: it assigns and calls ChangeObjStatus only when
    ''' the value differs, so reassigning the same value does not make an OB_NORMAL record be
    ''' written again.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCode() As String
        Get
            Return strStockCode
        End Get
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and "" as equal, so replacing one with the other is
            ' not counted as a change and the status stays as it is.
            If strStockCode <> Value Then
                strStockCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCompanyNo() As String
        Get
            Return strStockCompanyNo
        End Get
        Set(ByVal Value As String)
            If strStockCompanyNo <> Value Then
                strStockCompanyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockDate() As Date
        Get
            Return dtStockDate
        End Get
        Set(ByVal Value As Date)
            If dtStockDate <> Value Then
                dtStockDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusStockType() As Integer
        Get
            Return lStatusStockType
        End Get
        Set(ByVal Value As Integer)
            If lStatusStockType <> Value Then
                lStatusStockType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockNote() As String
        Get
            Return strStockNote
        End Get
        Set(ByVal Value As String)
            If strStockNote <> Value Then
                strStockNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadNote() As String
        Get
            Return strBadNote
        End Get
        Set(ByVal Value As String)
            If strBadNote <> Value Then
                strBadNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockOutDate() As Date
        Get
            Return dtStockOutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockOutDate <> Value Then
                dtStockOutDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCutDate() As Date
        Get
            Return dtStockCutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockCutDate <> Value Then
                dtStockCutDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetType() As Integer
        Get
            Return lStkGetType
        End Get
        Set(ByVal Value As Integer)
            If lStkGetType <> Value Then
                lStkGetType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetTime() As String
        Get
            Return strStkGetTime
        End Get
        Set(ByVal Value As String)
            If strStkGetTime <> Value Then
                strStkGetTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetContactor() As String
        Get
            Return strStkGetContactor
        End Get
        Set(ByVal Value As String)
            If strStkGetContactor <> Value Then
                strStkGetContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetAddress() As String
        Get
            Return strStkGetAddress
        End Get
        Set(ByVal Value As String)
            If strStkGetAddress <> Value Then
                strStkGetAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkGetTel() As String
        Get
            Return strStkGetTel
        End Get
        Set(ByVal Value As String)
            If strStkGetTel <> Value Then
                strStkGetTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockSysNote() As String
        Get
            Return strStockSysNote
        End Get
        Set(ByVal Value As String)
            If strStockSysNote <> Value Then
                strStockSysNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockResultType() As Integer
        Get
            Return lStockResultType
        End Get
        Set(ByVal Value As Integer)
            If lStockResultType <> Value Then
                lStockResultType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockOptType() As Integer
        Get
            Return lStockOptType
        End Get
        Set(ByVal Value As Integer)
            If lStockOptType <> Value Then
                lStockOptType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockBreakCount() As Integer
        Get
            Return lStockBreakCount
        End Get
        Set(ByVal Value As Integer)
            If lStockBreakCount <> Value Then
                lStockBreakCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckResultType() As Integer
        Get
            Return lTruckResultType
        End Get
        Set(ByVal Value As Integer)
            If lTruckResultType <> Value Then
                lTruckResultType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckOptType() As Integer
        Get
            Return lTruckOptType
        End Get
        Set(ByVal Value As Integer)
            If lTruckOptType <> Value Then
                lTruckOptType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyNo() As String
        Get
            Return strTruckCompanyNo
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyNo <> Value Then
                strTruckCompanyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckNote() As String
        Get
            Return strTruckNote
        End Get
        Set(ByVal Value As String)
            If strTruckNote <> Value Then
                strTruckNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DevSign() As String
        Get
            Return strDevSign
        End Get
        Set(ByVal Value As String)
            If strDevSign <> Value Then
                strDevSign = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backs the table column named Size; LoadDataFromDB, GetUpdateSQL and GetInsertSQL all use
    ''' that column name.
    ''' </summary>
    Public Property Size() As String
        Get
            Return strSize
        End Get
        Set(ByVal Value As String)
            If strSize <> Value Then
                strSize = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockOutFlag() As Integer
        Get
            Return lStockOutFlag
        End Get
        Set(ByVal Value As Integer)
            If lStockOutFlag <> Value Then
                lStockOutFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockOutPerNo() As String
        Get
            Return strStockOutPerNo
        End Get
        Set(ByVal Value As String)
            If strStockOutPerNo <> Value Then
                strStockOutPerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockFlag() As Integer
        Get
            Return lStockFlag
        End Get
        Set(ByVal Value As Integer)
            If lStockFlag <> Value Then
                lStockFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockPerNo() As String
        Get
            Return strStockPerNo
        End Get
        Set(ByVal Value As String)
            If strStockPerNo <> Value Then
                strStockPerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key, or any negative key, this reloads the current OrderStockID. A fresh object
    ''' holds -1 there, so LoadFromDB() returns False without touching the database. A key of 0
    ''' passes both checks and is queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderStockID

        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) Then
            lOrderStockID = lKey
            ' The loaded record is marked OB_CHANGED, not OB_NORMAL, so a SaveToDB right after a
            ' load sends an UPDATE carrying the values just read.
            lObjStatus = SysConst.SysObjStatusConstants.OB_CHANGED
            Return True
        Else
            ' ClearData wipes every field, including unsaved edits, and resets the key to -1.
            ' After a failed load the object behaves like a new one, and the next save inserts.
            Call ClearData()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies a stored row's values into this object and detaches them from their key, so the next
    ''' SaveToDB inserts them as a new row. The key falls back to the current OrderStockID in the
    ''' same way as in LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderStockID

        If lKey < 0 Then Return False

        ' When the copy source is already the saved current record, its fields are still in
        ' memory, so it skips the reload; as on the reload path, OrderStockID drops to -1 and the
        ' status flips to OB_EMPTY.
        If lKey = lOrderStockID And lObjStatus = SysConst.SysObjStatusConstants.OB_NORMAL Then
            ' LoadFromDB never sets OB_NORMAL, so this branch is taken only after a successful
            ' SaveToDB or an explicit ObjStatus assignment. A copy made right after a load still
            ' rereads the row below.
            lOrderStockID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OB_EMPTY
            Return True
        End If

        ' If the fetch fails, LoadFromDB has already run ClearData, so a failed copy also discards
        ' whatever the object held before.
        If LoadFromDB(lKey) Then
            lOrderStockID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OB_EMPTY
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True when the database now matches
    ''' memory. On success the status is OB_NORMAL; on failure it is left unchanged, so the same
    ''' call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OB_EMPTY
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the key the table gave the row;
                    ' only a value above zero counts as success. The INSERT leaves out
                    ' OrderStockID, so this is the only place the new key is learned.
                    lOrderStockID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderStockID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OB_NORMAL
                        Return True
                    Else

                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysConst.SysObjStatusConstants.OB_CHANGED
                    ' The UPDATE is keyed on lOrderStockID and sets every column from memory, not
                    ' just the ones edited, so the key must point at the intended row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OB_NORMAL
                        Return True
                    Else

                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                ' Nothing has changed since the last save, so no SQL is sent.
                Case SysConst.SysObjStatusConstants.OB_NORMAL
                    Return True

                ' Any other state, including OB_ADDNEW, is refused, and ChangeObjStatus never
                ' moves a record out of OB_ADDNEW.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Deletes by key, falling back to the current OrderStockID. A negative key fails at once with
    ''' a message, and nothing is sent to the database.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        If lKey < 0 Then lKey = lOrderStockID

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read first, so a missing key fails before any DELETE runs. On success this
        ' overwrites the in-memory fields with that row, while lOrderStockID and the status stay
        ' as they were until the delete finishes.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' For key 42 this gives "Delete From SvcOrderStock Where OrderStockID= 42".
        strSQL = "Delete From SvcOrderStock Where OrderStockID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.OB_EMPTY
                ' After a successful delete the object is empty with key -1, so a later SaveToDB
                ' would insert its field values as a new row.
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Fills every field except the key and the status from the first row the key query returns;
    ''' callers set those two themselves. It returns False for a null table, for zero rows, or for
    ''' any exception, which is logged through Sys_WriteDebug rather than ErrorMessage.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim dtTable As DataTable = Nothing

        Try
            dtTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderStock Where OrderStockID= " & lKey, False)

            If dtTable Is Nothing Then
                Return False
            End If

            If dtTable.Rows.Count = 0 Then
                Return False
            End If

            ' Each column goes through the service helper for its kind: SB_MyVal for integers,
            ' SB_MyTrim for text and DB_MyDate for dates. If a named column is missing from the
            ' result, the DataRow indexer throws and control goes to the Catch. Fields assigned
            ' before that column keep their new values.
            lOrderBillID = G_objService.SB_MyVal(dtTable.Rows(0)("OrderBillID"))
            lHBillID = G_objService.SB_MyVal(dtTable.Rows(0)("HBillID"))
            strStockCode = G_objService.SB_MyTrim(dtTable.Rows(0)("StockCode"))
            strStockCompanyNo = G_objService.SB_MyTrim(dtTable.Rows(0)("StockCompanyNo"))
            dtStockDate = G_objService.DB_MyDate(dtTable.Rows(0)("StockDate"))
            lStatusStockType = G_objService.SB_MyVal(dtTable.Rows(0)("StatusStockType"))
            strStockNote = G_objService.SB_MyTrim(dtTable.Rows(0)("StockNote"))
            strBadNote = G_objService.SB_MyTrim(dtTable.Rows(0)("BadNote"))
            dtStockOutDate = G_objService.DB_MyDate(dtTable.Rows(0)("StockOutDate"))
            dtStockCutDate = G_objService.DB_MyDate(dtTable.Rows(0)("StockCutDate"))
            lStkGetType = G_objService.SB_MyVal(dtTable.Rows(0)("StkGetType"))
            strStkGetTime = G_objService.SB_MyTrim(dtTable.Rows(0)("StkGetTime"))
            strStkGetContactor = G_objService.SB_MyTrim(dtTable.Rows(0)("StkGetContactor"))
            strStkGetAddress = G_objService.SB_MyTrim(dtTable.Rows(0)("StkGetAddress"))
            strStkGetTel = G_objService.SB_MyTrim(dtTable.Rows(0)("StkGetTel"))
            strStockSysNote = G_objService.SB_MyTrim(dtTable.Rows(0)("StockSysNote"))
            lStockResultType = G_objService.SB_MyVal(dtTable.Rows(0)("StockResultType"))
            lStockOptType = G_objService.SB_MyVal(dtTable.Rows(0)("StockOptType"))
            lStockBreakCount = G_objService.SB_MyVal(dtTable.Rows(0)("StockBreakCount"))
            lTruckResultType = G_objService.SB_MyVal(dtTable.Rows(0)("TruckResultType"))
            lTruckOptType = G_objService.SB_MyVal(dtTable.Rows(0)("TruckOptType"))
            strTruckCompanyNo = G_objService.SB_MyTrim(dtTable.Rows(0)("TruckCompanyNo"))
            strTruckNote = G_objService.SB_MyTrim(dtTable.Rows(0)("TruckNote"))
            strDevSign = G_objService.SB_MyTrim(dtTable.Rows(0)("DevSign"))
            strSize = G_objService.SB_MyTrim(dtTable.Rows(0)("Size"))
            lStockOutFlag = G_objService.SB_MyVal(dtTable.Rows(0)("StockOutFlag"))
            strStockOutPerNo = G_objService.SB_MyTrim(dtTable.Rows(0)("StockOutPerNo"))
            lStockFlag = G_objService.SB_MyVal(dtTable.Rows(0)("StockFlag"))
            strStockPerNo = G_objService.SB_MyTrim(dtTable.Rows(0)("StockPerNo"))
            Return True

        Catch ex As Exception
            G_objService.Sys_WriteDebug("SvcOrderStock.LoadDataFromDB", ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every stored column from the fields. Text goes through
    ''' SB_FormatSQLString inside single quotes, integers are concatenated bare, and dates are
    ''' formatted as text inside quotes.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderStock Set "
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "StockCode ='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "StockCompanyNo ='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        ' HH is the 24-hour clock and seconds are kept, so the three date columns round-trip to
        ' the second; ClearData's default is written as 1900-01-01 00:00:00.
        strSQL = strSQL & "StockDate ='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusStockType =" & lStatusStockType & ","
        strSQL = strSQL & "StockNote ='" & G_objService.SB_FormatSQLString(strStockNote) & "',"
        strSQL = strSQL & "BadNote ='" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL = strSQL & "StockOutDate ='" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StockCutDate ='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkGetType =" & lStkGetType & ","
        strSQL = strSQL & "StkGetTime ='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "StkGetContactor ='" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
        strSQL = strSQL & "StkGetAddress ='" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
        strSQL = strSQL & "StkGetTel ='" & G_objService.SB_FormatSQLString(strStkGetTel) & "',"
        strSQL = strSQL & "StockSysNote ='" & G_objService.SB_FormatSQLString(strStockSysNote) & "',"
        strSQL = strSQL & "StockResultType =" & lStockResultType & ","
        strSQL = strSQL & "StockOptType =" & lStockOptType & ","
        strSQL = strSQL & "StockBreakCount =" & lStockBreakCount & ","
        strSQL = strSQL & "TruckResultType =" & lTruckResultType & ","
        strSQL = strSQL & "TruckOptType =" & lTruckOptType & ","
        strSQL = strSQL & "TruckCompanyNo ='" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "TruckNote ='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "DevSign ='" & G_objService.SB_FormatSQLString(strDevSign) & "',"
        strSQL = strSQL & "Size ='" & G_objService.SB_FormatSQLString(strSize) & "',"
        strSQL = strSQL & "StockOutFlag =" & lStockOutFlag & ","
        strSQL = strSQL & "StockOutPerNo ='" & G_objService.SB_FormatSQLString(strStockOutPerNo) & "',"
        strSQL = strSQL & "StockFlag =" & lStockFlag & ","
        ' The last assignment has no trailing comma. A column added after it needs a comma added
        ' back here, or the SQL breaks.
        strSQL = strSQL & "StockPerNo ='" & G_objService.SB_FormatSQLString(strStockPerNo) & "'"
        ' The key is appended as is; for 42 this gives " Where OrderStockID =42".
        strSQL = strSQL & " Where OrderStockID =" & lOrderStockID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are built separately and matched only by position. A
    ''' column added to, removed from or moved in one list must change at the same place in the
    ''' other, or values land in the wrong columns.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' OrderStockID is not listed, so the table supplies the key and SaveToDB reads it back
        ' through DB_GetInsertID.
        strSQL = "Insert Into SvcOrderStock ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "StockCode,"
        strSQL = strSQL & "StockCompanyNo,"
        strSQL = strSQL & "StockDate,"
        strSQL = strSQL & "StatusStockType,"
        strSQL = strSQL & "StockNote,"
        strSQL = strSQL & "BadNote,"
        strSQL = strSQL & "StockOutDate,"
        strSQL = strSQL & "StockCutDate,"
        strSQL = strSQL & "StkGetType,"
        strSQL = strSQL & "StkGetTime,"
        strSQL = strSQL & "StkGetContactor,"
        strSQL = strSQL & "StkGetAddress,"
        strSQL = strSQL & "StkGetTel,"
        strSQL = strSQL & "StockSysNote,"
        strSQL = strSQL & "StockResultType,"
        strSQL = strSQL & "StockOptType,"
        strSQL = strSQL & "StockBreakCount,"
        strSQL = strSQL & "TruckResultType,"
        strSQL = strSQL & "TruckOptType,"
        strSQL = strSQL & "TruckCompanyNo,"
        strSQL = strSQL & "TruckNote,"
        strSQL = strSQL & "DevSign,"
        strSQL = strSQL & "Size,"
        strSQL = strSQL & "StockOutFlag,"
        strSQL = strSQL & "StockOutPerNo,"
        strSQL = strSQL & "StockFlag,"
        strSQL = strSQL & "StockPerNo"
        strSQL = strSQL & ") Values("
        ' The values below follow the column order above, one entry per column, with the same
        ' quoting as in GetUpdateSQL.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lStatusStockType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL = strSQL & "'" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lStkGetType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockSysNote) & "',"
        strSQL = strSQL & lStockResultType & ","
        strSQL = strSQL & lStockOptType & ","
        strSQL = strSQL & lStockBreakCount & ","
        strSQL = strSQL & lTruckResultType & ","
        strSQL = strSQL & lTruckOptType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDevSign) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSize) & "',"
        strSQL = strSQL & lStockOutFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockOutPerNo) & "',"
        strSQL = strSQL & lStockFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockPerNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field and sets the status to OB_EMPTY. ID fields go to -1, integer type, flag
    ''' and count fields go to 0, text goes to "", and dates go to 1900-01-01. Used by the
    ''' constructor, by a failed LoadFromDB and by a successful Delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.OB_EMPTY
        lOrderStockID = -1
        lOrderBillID = -1
        lHBillID = -1
        strStockCode = ""
        strStockCompanyNo = ""
        ' The string is converted to a Date implicitly, which Option Strict Off allows.
        dtStockDate = "1900-01-01"
        lStatusStockType = 0
        strStockNote = ""
        strBadNote = ""
        dtStockOutDate = "1900-01-01"
        dtStockCutDate = "1900-01-01"
        lStkGetType = 0
        strStkGetTime = ""
        strStkGetContactor = ""
        strStkGetAddress = ""
        strStkGetTel = ""
        strStockSysNote = ""
        lStockResultType = 0
        lStockOptType = 0
        lStockBreakCount = 0
        lTruckResultType = 0
        lTruckOptType = 0
        strTruckCompanyNo = ""
        strTruckNote = ""
        strDevSign = ""
        strSize = ""
        lStockOutFlag = 0
        strStockOutPerNo = ""
        lStockFlag = 0
        strStockPerNo = ""
    End Sub


    ''' <summary>
    ''' Gives the constructor the same starting state as ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only OB_NORMAL moves, to OB_CHANGED. OB_EMPTY stays, so an unsaved record still inserts on
    ''' save, and OB_CHANGED and OB_ADDNEW are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OB_EMPTY

            Case SysConst.SysObjStatusConstants.OB_CHANGED

            Case SysConst.SysObjStatusConstants.OB_NORMAL
                lObjStatus = SysConst.SysObjStatusConstants.OB_CHANGED


            Case SysConst.SysObjStatusConstants.OB_ADDNEW

        End Select
    End Sub


End Class
