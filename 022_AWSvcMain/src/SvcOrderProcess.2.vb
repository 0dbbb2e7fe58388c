' Keeps one row of the SvcOrderProcess table in memory and moves it to and from the database
' through G_objService. Each property setter that really changes a value moves a saved object
' (status 1) to status 2, and SaveToDB reads that status to choose an INSERT for 0, an UPDATE for
' 2 and no database work for 1. LoadFromDB fills the fields from a row and marks the object saved.
' CopyFromDB loads a row the same way, then resets the key to -1 and the status to 0, so the next
' save inserts a new row. Delete removes a row and clears the object, and every database method
' checks DB_IsConnect first, reporting failure as False with text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Public Class SvcOrderProcess
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB: 0 means not yet in the database (insert), 1 means
    ''' matches the stored row (no write), 2 means changed since load or save (update); any value
    ''' outside these makes SaveToDB fail.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only ever appended to, and no shown code empties it, so text from an earlier failed call
    ''' stays in front of later messages.
    ''' </summary>
    Dim strErrorMsg As String

    Dim lOrderProcessID As Integer                          '编号
    Dim lOrderBillID As Integer                             '订单编号
    Dim lHBillID As Integer                                 '回传单编号
    Dim strWorkCode As String                               '作业码
    Dim strWorkTypeNo As String                             '作业类型编号
    Dim dtBeginDate As Date                                 '作业开始时间
    Dim strBeginPersonNo As String                          '开始结帐人编号
    Dim dtOverDate As Date                                  '结束时间
    Dim strOverPersonNo As String                           '结帐人编号
    Dim strProcessNote As String                            '作业说明
    Dim strPrcNote As String                                '异常原因
    Dim strWorkCorpNo As String                             '作业企业编号
    Dim strBeginTime As String '作业起始时间
    Dim strOverTime As String '作业结束时间
    Dim strPrcTel As String '引起异常客户电话
    Dim strPrcAddr As String '引起异常客户地址
    Dim strPrcContact As String '引起异常联系人
    Dim strSubWorkCode As String '作业子代码
    Dim lBillStatus As Integer '订单状态
    Dim lOverFlag As Integer '作业结束标志
    Dim lSvcAttitudeFlag As Integer '服务态度
    Dim lSvcQualityFlag As Integer '服务质量
    Dim lSvcScoreFlag As Integer '满意度
    Dim strSvcScorePersonNo As String '服务评分人员
    Dim dtSvcScoreDate As Date '服务评分日期
    Dim strDriverPersonNo As String '司机编号
    Dim dtScheduleDate As Date '发车时间
    Dim dtArriveDate As Date '到达现场时间

    Dim strScheduleNote As String '发车原因
    Dim strArriveNote As String '到达现场原因
    Dim strOverNote As String '完成作业原因

    Dim strPrcDepNo As String
    Dim strPrcSecNo As String

    ''' <summary>
    ''' Defaults to -1 after ClearData, like the other ID fields, while the other integer fields
    ''' default to 0.
    ''' </summary>
    Dim lTrkCarBillID As Integer
    Dim lPrcTransType As Integer '处理方式
    Dim lPrcCarIndex As Integer '车辆寻找方式

    ''' <summary>
    ''' Starting from ClearData leaves a fresh object at status 0 with OrderProcessID -1, so calling
    ''' SaveToDB straight away inserts a row built from the defaults.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Installs the service only when it already reports a live connection; with a disconnected
    ''' one, G_objService keeps whatever it held before and the method returns False.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the status directly without going through ChangeObjStatus, so a caller can
    ''' force the next SaveToDB to insert (0) or update (2), or skip it entirely (1).
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lStatus As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters this one never calls ChangeObjStatus, so changing only the key of a
    ''' saved object leaves it at status 1 and SaveToDB writes nothing, while a later UPDATE from
    ''' status 2 targets the new key.
    ''' </summary>
    Public Property OrderProcessID() As Integer
        Get
            Return lOrderProcessID
        End Get
        Set(ByVal Value As Integer)
            lOrderProcessID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each setter from here on follows the same pattern: the field and the status change only when
    ''' the value differs. Assigning 120 to a loaded object whose OrderBillID is already 120 keeps
    ''' it at status 1, while assigning 121 moves it to 2.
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
    Public Property WorkCode() As String
        Get
            Return strWorkCode
        End Get
        Set(ByVal Value As String)
            If strWorkCode <> Value Then
                strWorkCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WorkTypeNo() As String
        Get
            Return strWorkTypeNo
        End Get
        Set(ByVal Value As String)
            If strWorkTypeNo <> Value Then
                strWorkTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BeginDate() As Date
        Get
            Return dtBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtBeginDate <> Value Then
                dtBeginDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BeginPersonNo() As String
        Get
            Return strBeginPersonNo
        End Get
        Set(ByVal Value As String)
            If strBeginPersonNo <> Value Then
                strBeginPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProcessNote() As String
        Get
            Return strProcessNote
        End Get
        Set(ByVal Value As String)
            If strProcessNote <> Value Then
                strProcessNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcNote() As String
        Get
            Return strPrcNote
        End Get
        Set(ByVal Value As String)
            If strPrcNote <> Value Then
                strPrcNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WorkCorpNo() As String
        Get
            Return strWorkCorpNo
        End Get
        Set(ByVal Value As String)
            If strWorkCorpNo <> Value Then
                strWorkCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BeginTime() As String
        Get
            Return strBeginTime
        End Get
        Set(ByVal Value As String)
            If strBeginTime <> Value Then
                strBeginTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverTime() As String
        Get
            Return strOverTime
        End Get
        Set(ByVal Value As String)
            If strOverTime <> Value Then
                strOverTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcTel() As String
        Get
            Return strPrcTel
        End Get
        Set(ByVal Value As String)
            If strPrcTel <> Value Then
                strPrcTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcAddr() As String
        Get
            Return strPrcAddr
        End Get
        Set(ByVal Value As String)
            If strPrcAddr <> Value Then
                strPrcAddr = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcContact() As String
        Get
            Return strPrcContact
        End Get
        Set(ByVal Value As String)
            If strPrcContact <> Value Then
                strPrcContact = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubWorkCode() As String
        Get
            Return strSubWorkCode
        End Get
        Set(ByVal Value As String)
            If strSubWorkCode <> Value Then
                strSubWorkCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BillStatus() As Integer
        Get
            Return lBillStatus
        End Get
        Set(ByVal Value As Integer)
            If lBillStatus <> Value Then
                lBillStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SvcAttitudeFlag() As Integer
        Get
            Return lSvcAttitudeFlag
        End Get
        Set(ByVal Value As Integer)
            If lSvcAttitudeFlag <> Value Then
                lSvcAttitudeFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SvcQualityFlag() As Integer
        Get
            Return lSvcQualityFlag
        End Get
        Set(ByVal Value As Integer)
            If lSvcQualityFlag <> Value Then
                lSvcQualityFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SvcScoreFlag() As Integer
        Get
            Return lSvcScoreFlag
        End Get
        Set(ByVal Value As Integer)
            If lSvcScoreFlag <> Value Then
                lSvcScoreFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SvcScorePersonNo() As String
        Get
            Return strSvcScorePersonNo
        End Get
        Set(ByVal Value As String)
            If strSvcScorePersonNo <> Value Then
                strSvcScorePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SvcScoreDate() As Date
        Get
            Return dtSvcScoreDate
        End Get
        Set(ByVal Value As Date)
            If dtSvcScoreDate <> Value Then
                dtSvcScoreDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DriverPersonNo() As String
        Get
            Return strDriverPersonNo
        End Get
        Set(ByVal Value As String)
            If strDriverPersonNo <> Value Then
                strDriverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ScheduleDate() As Date
        Get
            Return dtScheduleDate
        End Get
        Set(ByVal Value As Date)
            If dtScheduleDate <> Value Then
                dtScheduleDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ArriveDate() As Date
        Get
            Return dtArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ScheduleNote() As String
        Get
            Return strScheduleNote
        End Get
        Set(ByVal Value As String)
            If strScheduleNote <> Value Then
                strScheduleNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ArriveNote() As String
        Get
            Return strArriveNote
        End Get
        Set(ByVal Value As String)
            If strArriveNote <> Value Then
                strArriveNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverNote() As String
        Get
            Return strOverNote
        End Get
        Set(ByVal Value As String)
            If strOverNote <> Value Then
                strOverNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcDepNo() As String
        Get
            Return strPrcDepNo
        End Get
        Set(ByVal Value As String)
            If strPrcDepNo <> Value Then
                strPrcDepNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrcSecNo() As String
        Get
            Return strPrcSecNo
        End Get
        Set(ByVal Value As String)
            If strPrcSecNo <> Value Then
                strPrcSecNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarBillID() As Integer
        Get
            Return lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrcTransType() As Integer
        Get
            Return lPrcTransType
        End Get
        Set(ByVal Value As Integer)
            If lPrcTransType <> Value Then
                lPrcTransType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrcCarIndex() As Integer
        Get
            Return lPrcCarIndex
        End Get
        Set(ByVal Value As Integer)
            If lPrcCarIndex <> Value Then
                lPrcCarIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Omitting the key (or passing any negative value) reloads the current OrderProcessID. If that
    ''' is also negative, for example -1 after ClearData, the method returns False at once and
    ''' leaves the fields and ErrorMessage untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle
        If lKey < 0 Then lKey = lOrderProcessID
        If lKey < 0 Then Return False

        LoadFromDB = False
        ' LoadDataFromDB assumes a live connection, so the check comes first. With no connection
        ' the object is cleared just as for a missing row.
        If G_objService.DB_IsConnect Then
            ' A False result here covers both "no row with this key" and a read error; both reach
            ' the handler, which wipes the object.
            If LoadDataFromDB(lKey) = True Then
                lOrderProcessID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' LoadDataFromDB writes the fields directly, bypassing the setters, so the status has to
        ' be set to saved here explicitly.
        lObjStatus = 1

        Exit Function
ErrorHandle:
        ' On any failure the object is reset to defaults (status 0, ID -1) rather than left
        ' half-filled. A failed load therefore also discards any unsaved edits.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Produces an unsaved duplicate of a stored row: after CopyFromDB(57) the fields hold row 57
    ''' but the key is -1 and the status 0, so SaveToDB inserts a second row and takes the ID it
    ''' gets back. A failed load clears the object, because LoadFromDB does.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderProcessID  '读取当前值
        If lKey < 0 Then Return False
        ' Fast path: after LoadFromDB(57), a call to CopyFromDB(57) skips the second read. The
        ' ID becomes -1 here too, as below.
        If lKey = lOrderProcessID And lObjStatus = 1 Then      '已经有拷贝存在 
            lOrderProcessID = -1
            lObjStatus = 0
            Return True
        Else
            ' A successful LoadFromDB leaves status 1, so both the key and the status must be
            ' overwritten afterwards for the copy to be saved as new.
            If LoadFromDB(lKey) = True Then
                lOrderProcessID = -1 '将编号设置为-1,使之与其后拷贝的对象条件不一致
                lObjStatus = 0
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True without touching the database when the status is 1. After a successful insert
    ''' or update the status becomes 1, so saving twice in a row issues only one write.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        Dim strSQL As String
        If G_objService.DB_IsConnect Then                       ' 数据库可获得
            Select Case lObjStatus
                Case 0 ' 纯新的
                    ' A new object whose HBillID is still the -1 default but which has a positive
                    ' OrderBillID gets HBillID from the service before the insert. With
                    ' OrderBillID 120 and HBillID -1 the lookup runs; with OrderBillID -1 it is
                    ' skipped and -1 is inserted.
                    If lHBillID < 0 And lOrderBillID > 0 Then
                        lHBillID = G_objService.SV_GetSubOrderBillID(CalvoBex.SysConst.SvcTabShareTypeConstants.HTAB_OBJ_TYPE, lOrderBillID, CalvoBex.SysConst.SvcIDOrderBillConstants.QC_DD_HBILLID)
                    End If

                    strSQL = GetInsertSQL()
                    '取回系统自动产生的编号
                    lOrderProcessID = G_objService.DB_GetInsertID(strSQL, False)

                    ' lOrderProcessID already holds whatever DB_GetInsertID returned, so on
                    ' failure it keeps that non-positive value while the status stays 0.
                    If lOrderProcessID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case 2 ' 需要更新的
                    ' The UPDATE rewrites every column from the in-memory fields, not just the
                    ' ones whose setters fired.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing is written; the object is taken to already match its row.
                Case 1 ' 已存盘的
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by the given key, or by the current OrderProcessID if none is given. A negative
    ''' result fails with a message and no database call.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lOrderProcessID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Dim strSQL As String

        Delete = False
        If G_objService.DB_IsConnect Then                       ' 数据库可获得
            ' Any row with that key is removed; no status check is made, so an object at status 0
            ' or 2 can issue this as well.
            strSQL = "Delete SvcOrderProcess Where OrderProcessID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = 0
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Runs only after a successful delete. It resets this object even when lKey named a
        ' different row, so a caller passing an explicit key loses the object's current data too.
        Call ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Returns False without setting a message when the query finds no row. The caller's handler
    ''' then adds only the runtime error text, if any.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle

        Dim strSQL As String
        Dim objRds As ADODB.Recordset

        ' The key is an Integer, so its decimal form goes straight into the query text, e.g. key
        ' 57 gives "Where OrderProcessID = 57".
        strSQL = "Select * From SvcOrderProcess Where OrderProcessID = " & lKey
        objRds = G_objService.DB_ExecSelectSQL(strSQL, False)

        If objRds.EOF Then
            objRds.Close()
            Return False
        End If

        LoadDataFromDB = True
        ' Each column is converted by a service helper chosen by field type: SB_MyVal for
        ' integers, SB_MyTrim for strings and DB_MyDate for dates. Only one row is read; any
        ' further rows with the same key are ignored.
        lOrderBillID = G_objService.SB_MyVal(objRds.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objRds.Fields("HBillID").Value)
        strWorkCode = G_objService.SB_MyTrim(objRds.Fields("WorkCode").Value)
        strWorkTypeNo = G_objService.SB_MyTrim(objRds.Fields("WorkTypeNo").Value)
        dtBeginDate = G_objService.DB_MyDate(objRds.Fields("BeginDate").Value)
        strBeginPersonNo = G_objService.SB_MyTrim(objRds.Fields("BeginPersonNo").Value)
        dtOverDate = G_objService.DB_MyDate(objRds.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRds.Fields("OverPersonNo").Value)
        strProcessNote = G_objService.SB_MyTrim(objRds.Fields("ProcessNote").Value)
        strPrcNote = G_objService.SB_MyTrim(objRds.Fields("PrcNote").Value)
        strWorkCorpNo = G_objService.SB_MyTrim(objRds.Fields("WorkCorpNo").Value)
        strBeginTime = G_objService.SB_MyTrim(objRds.Fields("BeginTime").Value)
        strOverTime = G_objService.SB_MyTrim(objRds.Fields("OverTime").Value)
        strPrcTel = G_objService.SB_MyTrim(objRds.Fields("PrcTel").Value)
        strPrcAddr = G_objService.SB_MyTrim(objRds.Fields("PrcAddr").Value)
        strPrcContact = G_objService.SB_MyTrim(objRds.Fields("PrcContact").Value)
        strSubWorkCode = G_objService.SB_MyTrim(objRds.Fields("SubWorkCode").Value)
        lBillStatus = G_objService.SB_MyVal(objRds.Fields("BillStatus").Value)
        lOverFlag = G_objService.SB_MyVal(objRds.Fields("OverFlag").Value)
        lSvcAttitudeFlag = G_objService.SB_MyVal(objRds.Fields("SvcAttitudeFlag").Value)
        lSvcQualityFlag = G_objService.SB_MyVal(objRds.Fields("SvcQualityFlag").Value)
        lSvcScoreFlag = G_objService.SB_MyVal(objRds.Fields("SvcScoreFlag").Value)
        strSvcScorePersonNo = G_objService.SB_MyTrim(objRds.Fields("SvcScorePersonNo").Value)
        dtSvcScoreDate = G_objService.DB_MyDate(objRds.Fields("SvcScoreDate").Value)
        strDriverPersonNo = G_objService.SB_MyTrim(objRds.Fields("DriverPersonNo").Value)
        dtScheduleDate = G_objService.DB_MyDate(objRds.Fields("ScheduleDate").Value)
        dtArriveDate = G_objService.DB_MyDate(objRds.Fields("ArriveDate").Value)
        strScheduleNote = G_objService.SB_MyTrim(objRds.Fields("ScheduleNote").Value)
        strArriveNote = G_objService.SB_MyTrim(objRds.Fields("ArriveNote").Value)
        strOverNote = G_objService.SB_MyTrim(objRds.Fields("OverNote").Value)
        strPrcDepNo = G_objService.SB_MyTrim(objRds.Fields("PrcDepNo").Value)
        strPrcSecNo = G_objService.SB_MyTrim(objRds.Fields("PrcSecNo").Value)
        lTrkCarBillID = G_objService.SB_MyVal(objRds.Fields("TrkCarBillID").Value)
        lPrcTransType = G_objService.SB_MyVal(objRds.Fields("PrcTransType").Value)
        lPrcCarIndex = G_objService.SB_MyVal(objRds.Fields("PrcCarIndex").Value)
        objRds.Close()

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be unassigned or already closed if the failure happened before or
        ' after the read, hence both checks before closing.
        If objRds IsNot Nothing AndAlso objRds.State = ADODB.ObjectStateEnum.adStateOpen Then objRds.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE covering all 35 data columns. Text goes through SB_FormatSQLString and is
    ''' single-quoted, dates are formatted as yyyy-MM-dd HH:mm:ss and quoted, and integers are
    ''' written bare.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderProcess Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "WorkCode='" & G_objService.SB_FormatSQLString(strWorkCode) & "',"
        strSQL = strSQL & "WorkTypeNo='" & G_objService.SB_FormatSQLString(strWorkTypeNo) & "',"
        ' An unset date left at the ClearData default is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BeginPersonNo='" & G_objService.SB_FormatSQLString(strBeginPersonNo) & "',"
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "ProcessNote='" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "PrcNote='" & G_objService.SB_FormatSQLString(strPrcNote) & "',"
        strSQL = strSQL & "WorkCorpNo='" & G_objService.SB_FormatSQLString(strWorkCorpNo) & "',"
        strSQL = strSQL & "BeginTime='" & G_objService.SB_FormatSQLString(strBeginTime) & "',"
        strSQL = strSQL & "OverTime='" & G_objService.SB_FormatSQLString(strOverTime) & "',"
        strSQL = strSQL & "PrcTel='" & G_objService.SB_FormatSQLString(strPrcTel) & "',"
        strSQL = strSQL & "PrcAddr='" & G_objService.SB_FormatSQLString(strPrcAddr) & "',"
        strSQL = strSQL & "PrcContact='" & G_objService.SB_FormatSQLString(strPrcContact) & "',"
        strSQL = strSQL & "SubWorkCode='" & G_objService.SB_FormatSQLString(strSubWorkCode) & "',"
        strSQL = strSQL & "BillStatus='" & lBillStatus & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "SvcAttitudeFlag=" & lSvcAttitudeFlag & ","
        strSQL = strSQL & "SvcQualityFlag=" & lSvcQualityFlag & ","
        strSQL = strSQL & "SvcScoreFlag=" & lSvcScoreFlag & ","
        strSQL = strSQL & "SvcScorePersonNo='" & G_objService.SB_FormatSQLString(strSvcScorePersonNo) & "',"
        strSQL = strSQL & "SvcScoreDate='" & Format(dtSvcScoreDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DriverPersonNo='" & G_objService.SB_FormatSQLString(strDriverPersonNo) & "',"
        strSQL = strSQL & "ScheduleDate='" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ScheduleNote='" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "ArriveNote='" & G_objService.SB_FormatSQLString(strArriveNote) & "',"
        strSQL = strSQL & "OverNote='" & G_objService.SB_FormatSQLString(strOverNote) & "',"
        strSQL = strSQL & "PrcDepNo='" & G_objService.SB_FormatSQLString(strPrcDepNo) & "',"
        strSQL = strSQL & "PrcSecNo='" & G_objService.SB_FormatSQLString(strPrcSecNo) & "',"
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strSQL = strSQL & "PrcTransType=" & lPrcTransType & ","
        strSQL = strSQL & "PrcCarIndex=" & lPrcCarIndex & ""
        ' The row updated is the one named by the in-memory key, normally the row LoadFromDB last
        ' read or SaveToDB last inserted.
        strSQL = strSQL & " Where OrderProcessID=" & lOrderProcessID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' OrderProcessID is left out of the column list; its value is produced by the database and
    ''' read back by DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderProcess ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "WorkCode,"
        strSQL = strSQL & "WorkTypeNo,"
        strSQL = strSQL & "BeginDate,"
        strSQL = strSQL & "BeginPersonNo,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "ProcessNote,"
        strSQL = strSQL & "PrcNote,"
        strSQL = strSQL & "WorkCorpNo,"
        strSQL = strSQL & "BeginTime,"
        strSQL = strSQL & "OverTime,"
        strSQL = strSQL & "PrcTel,"
        strSQL = strSQL & "PrcAddr,"
        strSQL = strSQL & "PrcContact,"
        strSQL = strSQL & "SubWorkCode,"
        strSQL = strSQL & "BillStatus,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "SvcAttitudeFlag,"
        strSQL = strSQL & "SvcQualityFlag,"
        strSQL = strSQL & "SvcScoreFlag,"
        strSQL = strSQL & "SvcScorePersonNo,"
        strSQL = strSQL & "SvcScoreDate,"
        strSQL = strSQL & "DriverPersonNo,"
        strSQL = strSQL & "ScheduleDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "ScheduleNote,"
        strSQL = strSQL & "ArriveNote,"
        strSQL = strSQL & "OverNote,"
        strSQL = strSQL & "PrcDepNo,"
        strSQL = strSQL & "PrcSecNo,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "PrcTransType,"
        strSQL = strSQL & "PrcCarIndex"
        ' The value list below must follow the column list above item for item, 35 of each;
        ' inserting a column in one list and not the other would shift every later value into the
        ' wrong column.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkTypeNo) & "',"
        strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBeginPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBeginTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcContact) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubWorkCode) & "',"
        strSQL = strSQL & "'" & lBillStatus & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & lSvcAttitudeFlag & ","
        strSQL = strSQL & lSvcQualityFlag & ","
        strSQL = strSQL & lSvcScoreFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSvcScorePersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSvcScoreDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArriveNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcSecNo) & "',"
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & lPrcTransType & ","
        strSQL = strSQL & lPrcCarIndex & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default: ID fields to -1, other integers to 0, strings to "" and
    ''' dates to 1900-01-01. It also sets status 0, which SaveToDB treats as an insert.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = 0

        lOrderProcessID = -1
        lOrderBillID = -1
        lHBillID = -1
        strWorkCode = ""
        strWorkTypeNo = ""
        ' The same 1900-01-01 value is used for all five dates, so any of them still at this value
        ' has not been set since the last clear.
        dtBeginDate = CDate("1900-01-01")
        strBeginPersonNo = ""
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strProcessNote = ""
        strPrcNote = ""
        strWorkCorpNo = ""
        strBeginTime = ""
        strOverTime = ""
        strPrcTel = ""
        strPrcAddr = ""
        strPrcContact = ""
        strSubWorkCode = ""
        lBillStatus = 0
        lOverFlag = 0
        lSvcAttitudeFlag = 0
        lSvcQualityFlag = 0
        lSvcScoreFlag = 0
        strSvcScorePersonNo = ""
        dtSvcScoreDate = CDate("1900-01-01")
        strDriverPersonNo = ""
        dtScheduleDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        strScheduleNote = ""
        strArriveNote = ""
        strOverNote = ""
        strPrcDepNo = ""
        strPrcSecNo = ""
        lTrkCarBillID = -1
        lPrcTransType = 0
        lPrcCarIndex = 0
    End Sub
    ''' <summary>
    ''' Kept separate from ClearData so that construction goes through a single private entry point.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a saved object (status 1) changes, moving to 2. A new object must stay 0 so it is still
    ''' inserted, and one already at 2 needs nothing more.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0         '新的，不需要更新状态
            Case 2         '已经是更新状态，也不需要标注
            Case 1         '已经存盘，需要标注它是新的
                lObjStatus = 2          '设置状态
            Case 3
        End Select
    End Sub
End Class
