' Maps one row of the SvcOrderProcess table onto an object that has one typed field and property
' per column, and loads, inserts, updates and deletes that row through the shared G_objService
' connection. A status field drives persistence. ClearData sets it to NotInit, a successful load
' or save sets it to Actived, and a property setter that really changes a value moves Actived to
' ChangeActived. SaveToDB then chooses INSERT, UPDATE or no write from that status. G_objService
' must be set, for example by SetService, before any database method runs, because each one calls
' through it. Database failures return False and leave their text in ErrorMessage.
Option Explicit On

Imports CalvoBex

''' <summary>
''' Each instance holds at most one SvcOrderProcess row; an OrderProcessID of -1 means the instance
''' has no stored row yet.
''' </summary>
Public Class SvcOrderProcess
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' It is changed only by ChangeObjStatus, the ObjStatus setter, LoadFromDB, CopyFromDB,
    ''' SaveToDB, Delete and ClearData. SaveToDB reads it to pick INSERT, UPDATE, no write, or an
    ''' error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants    '对象状态
    ''' <summary>
    ''' Fixed failure messages overwrite this field, and the error handlers then append the current
    ''' runtime error text. LoadDataFromDB only appends, so text from an earlier failure can remain
    ''' in front.
    ''' </summary>
    Private strErrorMsg As String                           '最后错误信息

    ''' <summary>
    ''' Primary key of the row, assigned by the database on insert. Its setter, unlike the other
    ''' column setters, never calls ChangeObjStatus.
    ''' </summary>
    Private lOrderProcessID As Integer
    Private lOrderBillID As Integer
    ''' <summary>
    ''' When this is below zero and OrderBillID is positive at insert time, SaveToDB fetches a value
    ''' from the service and stores it here before building the INSERT.
    ''' </summary>
    Private lHBillID As Integer
    Private strWorkCode As String
    Private strWorkTypeNo As String
    Private dtBeginDate As Date
    Private strBeginPersonNo As String
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strProcessNote As String
    Private strPrcNote As String
    Private strWorkCorpNo As String
    Private strBeginTime As String
    Private strOverTime As String
    Private strPrcTel As String
    Private strPrcAddr As String
    Private strPrcContact As String
    Private strSubWorkCode As String
    Private lBillStatus As Integer
    Private lOverFlag As Integer
    Private lSvcAttitudeFlag As Integer
    Private lSvcQualityFlag As Integer
    Private lSvcScoreFlag As Integer
    Private strSvcScorePersonNo As String
    Private dtSvcScoreDate As Date
    Private strDriverPersonNo As String
    Private dtScheduleDate As Date
    Private dtArriveDate As Date
    Private strScheduleNote As String
    Private strArriveNote As String
    Private strOverNote As String
    Private strPrcDepNo As String
    Private strPrcSecNo As String
    ''' <summary>
    ''' It is cleared to -1 like the other IDs, while the remaining integer columns are cleared to
    ''' 0.
    ''' </summary>
    Private lTrkCarBillID As Integer
    Private lPrcTransType As Integer
    Private lPrcCarIndex As Integer


    ''' <summary>
    ''' ClearData leaves a new instance in NotInit with -1 keys, so its first SaveToDB takes the
    ''' INSERT path.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Stores the service in the shared G_objService only when it reports a live connection. On
    ''' False, whatever G_objService held before stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' The setter takes any value without going through ChangeObjStatus. Forcing Actived makes
    ''' SaveToDB skip writing, and forcing ChangeNotInit makes SaveToDB fail with its state error.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants    '对象状态
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String       '最后错误信息
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Setting the key does not mark the object changed. On a ChangeActived object, the next UPDATE
    ''' targets whatever key was set here.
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
    ''' Every setter from here on stores the value and calls ChangeObjStatus only when the value
    ''' differs. Assigning an equal value leaves an Actived object Actived, so SaveToDB then writes
    ''' nothing.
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

    ''' <summary>
    ''' Giving this a non-negative value before the first SaveToDB stops the insert path from
    ''' fetching it from the service.
    ''' </summary>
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

    ''' <summary>
    ''' A cleared object holds 1900-01-01 here, and the SQL builders write that date as a literal,
    ''' not as a null.
    ''' </summary>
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

    ''' <summary>
    ''' Held as an integer, but both SQL builders send it inside quotes, unlike the other integer
    ''' columns.
    ''' </summary>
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

    ''' <summary>
    ''' Cleared to -1 by ClearData, not to 0.
    ''' </summary>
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
    ''' Reads the row with the given key, or the current OrderProcessID, into the fields. It returns
    ''' True and makes the object Actived only when LoadDataFromDB finds the row.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' An omitted key (-1) falls back to the current ID. A cleared object also holds -1, so the
        ' second test returns False without touching ErrorMessage or the fields.
        If lKey < 0 Then lKey = lOrderProcessID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect() = True Then
            ' A missing row makes LoadDataFromDB return False with no message, and the jump to L1
            ' then clears the object, including any unsaved edits.
            If LoadDataFromDB(lKey) = True Then
                ' The key is recorded only after all fields have loaded.
                lOrderProcessID = lKey

                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the fields directly, not through the setters, so the status is
        ' still unchanged here and is set to Actived last.
        lObjStatus = SysConst.SysObjStatusConstants.lcSOC_Actived

        Exit Function
' Reached both by explicit jumps and by runtime errors. ClearData resets the status to NotInit and
' every key to -1, so a failed load never leaves a half-filled Actived object.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into the template for a new one. The fields keep the row's values, but
    ''' the key becomes -1 and the status NotInit, so the next SaveToDB inserts a copy. Example:
    ''' with row 42 loaded and Actived, CopyFromDB() keeps the fields, sets ID -1, and a SaveToDB
    ''' inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderProcessID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lOrderProcessID And lObjStatus = SysConst.SysObjStatusConstants.lcSOC_Actived Then
            lOrderProcessID = -1
            lObjStatus = SysConst.SysObjStatusConstants.lcSOC_NotInit
            Return True
        ElseIf Me.LoadFromDB(lKey) = True Then
            lOrderProcessID = -1
            lObjStatus = SysConst.SysObjStatusConstants.lcSOC_NotInit
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and sets it to Actived on success. The fields are
    ''' left untouched on failure, so the caller can adjust them and call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        SaveToDB = False
        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.lcSOC_NotInit
                    ' Example: OrderBillID 15 and HBillID -1 make the service look up a value for
                    ' order bill 15, using the order-bill share type and the OrderProcessID
                    ' constant, and that value is stored in HBillID.
                    If lHBillID < 0 And lOrderBillID > 0 Then
                        lHBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.lcSTST_OrderBill, lOrderBillID, SysConst.SvcIDOrderBillConstants.lcSIOB_OrderProcessID)
                    End If
                    Dim strSQL As String
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, which is stored
                    ' before it is checked. After a failure the object therefore holds the
                    ' returned non-positive value as its key and stays NotInit.
                    lOrderProcessID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderProcessID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.lcSOC_Actived
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.lcSOC_ChangeActived
                    ' Each Case block is its own scope in Visual Basic, so this second strSQL
                    ' declaration does not clash with the one in the insert case.
                    Dim strSQL As String
                    strSQL = GetUpdateSQL()
                    ' The UPDATE matches on the current OrderProcessID, so the object must carry
                    ' the key of an existing row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.lcSOC_Actived
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded object needs no write. This still succeeds only when the
                ' connection check above passed.
                Case SysConst.SysObjStatusConstants.lcSOC_Actived
                    SaveToDB = True
                ' ChangeObjStatus never produces ChangeNotInit, so only a direct ObjStatus
                ' assignment leads here.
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
        Return False
    End Function

    ''' <summary>
    ''' Deletes by key and ignores the status. After a successful delete this object is cleared even
    ''' when an explicit key named a different row from the one it holds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderProcessID
        ' This early exit sets only the fixed message and does not append the runtime error text.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() = True Then
            Dim strSQL As String
            ' lKey is an Integer, so only digits and a sign can be concatenated into this
            ' statement.
            strSQL = "Delete SvcOrderProcess Where OrderProcessID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' Also reached when DB_ExecUpdateSQL returns True. ClearData below sets the same
                ' status again and resets every field.
                lObjStatus = SysConst.SysObjStatusConstants.lcSOC_NotInit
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
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Runs a SELECT for one key and copies each column into its field, using the service's value,
    ''' trim and date helpers. It returns True as soon as a row exists, and False on no row or on
    ''' any runtime error.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        ' r stays Nothing if DB_ExecSelectSQL raises, which is why the handler checks it before
        ' closing.
        Dim r As ADODB.Recordset
        r = G_objService.DB_ExecSelectSQL("Select * From SvcOrderProcess Where OrderProcessID = " & lKey, False)
        ' An empty result means the key is not in the table. The recordset is closed and False is
        ' returned without an error message.
        If r.EOF Then
            LoadDataFromDB = False
            r.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' CInt raises on a value outside the Integer range. The jump to L0 then leaves the fields
        ' partly filled, and LoadFromDB clears them after seeing False.
        lOrderBillID = CInt(G_objService.SB_MyVal(r.Fields("OrderBillID").Value))
        lHBillID = CInt(G_objService.SB_MyVal(r.Fields("HBillID").Value))
        strWorkCode = G_objService.SB_MyTrim(r.Fields("WorkCode").Value)
        strWorkTypeNo = G_objService.SB_MyTrim(r.Fields("WorkTypeNo").Value)
        dtBeginDate = G_objService.DB_MyDate(r.Fields("BeginDate").Value)
        strBeginPersonNo = G_objService.SB_MyTrim(r.Fields("BeginPersonNo").Value)
        dtOverDate = G_objService.DB_MyDate(r.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(r.Fields("OverPersonNo").Value)
        strProcessNote = G_objService.SB_MyTrim(r.Fields("ProcessNote").Value)
        strPrcNote = G_objService.SB_MyTrim(r.Fields("PrcNote").Value)
        strWorkCorpNo = G_objService.SB_MyTrim(r.Fields("WorkCorpNo").Value)
        strBeginTime = G_objService.SB_MyTrim(r.Fields("BeginTime").Value)
        strOverTime = G_objService.SB_MyTrim(r.Fields("OverTime").Value)
        strPrcTel = G_objService.SB_MyTrim(r.Fields("PrcTel").Value)
        strPrcAddr = G_objService.SB_MyTrim(r.Fields("PrcAddr").Value)
        strPrcContact = G_objService.SB_MyTrim(r.Fields("PrcContact").Value)
        strSubWorkCode = G_objService.SB_MyTrim(r.Fields("SubWorkCode").Value)
        lBillStatus = CInt(G_objService.SB_MyVal(r.Fields("BillStatus").Value))
        lOverFlag = CInt(G_objService.SB_MyVal(r.Fields("OverFlag").Value))
        lSvcAttitudeFlag = CInt(G_objService.SB_MyVal(r.Fields("SvcAttitudeFlag").Value))
        lSvcQualityFlag = CInt(G_objService.SB_MyVal(r.Fields("SvcQualityFlag").Value))
        lSvcScoreFlag = CInt(G_objService.SB_MyVal(r.Fields("SvcScoreFlag").Value))
        strSvcScorePersonNo = G_objService.SB_MyTrim(r.Fields("SvcScorePersonNo").Value)
        dtSvcScoreDate = G_objService.DB_MyDate(r.Fields("SvcScoreDate").Value)
        strDriverPersonNo = G_objService.SB_MyTrim(r.Fields("DriverPersonNo").Value)
        dtScheduleDate = G_objService.DB_MyDate(r.Fields("ScheduleDate").Value)
        dtArriveDate = G_objService.DB_MyDate(r.Fields("ArriveDate").Value)
        strScheduleNote = G_objService.SB_MyTrim(r.Fields("ScheduleNote").Value)
        strArriveNote = G_objService.SB_MyTrim(r.Fields("ArriveNote").Value)
        strOverNote = G_objService.SB_MyTrim(r.Fields("OverNote").Value)
        strPrcDepNo = G_objService.SB_MyTrim(r.Fields("PrcDepNo").Value)
        strPrcSecNo = G_objService.SB_MyTrim(r.Fields("PrcSecNo").Value)
        lTrkCarBillID = CInt(G_objService.SB_MyVal(r.Fields("TrkCarBillID").Value))
        lPrcTransType = CInt(G_objService.SB_MyVal(r.Fields("PrcTransType").Value))
        lPrcCarIndex = CInt(G_objService.SB_MyVal(r.Fields("PrcCarIndex").Value))

        r.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was opened, so the handler works whether the error
        ' came from the query or from a field conversion.
        If Not r Is Nothing AndAlso r.State = ADODB.ObjectStateEnum.adStateOpen Then r.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets every column, not only the changed ones, so the stored row ends
    ''' up equal to the whole object.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderProcess Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        ' String columns pass through SB_FormatSQLString before being wrapped in single quotes,
        ' and integer columns are concatenated bare.
        strSQL = strSQL & "WorkCode='" & G_objService.SB_FormatSQLString(strWorkCode) & "',"
        strSQL = strSQL & "WorkTypeNo='" & G_objService.SB_FormatSQLString(strWorkTypeNo) & "',"
        ' Dates are written as quoted text in the pattern yyyy-MM-dd HH:mm:ss. For example, the
        ' cleared value gives '1900-01-01 00:00:00'.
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
        ' BillStatus is quoted here and in GetInsertSQL, so any change to how it is written should
        ' be made in both builders.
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
        ' The last column carries no trailing comma, so the WHERE clause that follows directly
        ' makes the statement complete.
        strSQL = strSQL & "PrcCarIndex=" & lPrcCarIndex & ""

        ' The row is chosen by the current in-memory key. A key changed through the OrderProcessID
        ' setter redirects the UPDATE to that other row.
        strSQL = strSQL & " Where OrderProcessID=" & lOrderProcessID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list leaves out OrderProcessID, because SaveToDB takes the new key from
    ''' DB_GetInsertID.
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
        ' The values must follow the column list above one for one. A new column has to be added
        ' to the field, its property, ClearData, LoadDataFromDB, GetUpdateSQL and both halves of
        ' this statement.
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
        ' The empty string concatenated here only keeps the line in the same shape as the others.
        ' The closing parenthesis comes next.
        strSQL = strSQL & lPrcCarIndex & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its cleared value and the status to NotInit. It is used by the
    ''' constructor, by failed loads and by successful deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.lcSOC_NotInit
        ' -1 is the value LoadFromDB, CopyFromDB and Delete treat as "no key", and SaveToDB's
        ' HBillID test treats as "fetch from the service".
        lOrderProcessID = -1
        lOrderBillID = -1
        lHBillID = -1
        strWorkCode = ""
        strWorkTypeNo = ""
        ' Every date column is cleared to 1900-01-01, and that value is written as is if the
        ' object is inserted without setting the date.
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
    ''' Constructor helper that only clears the data, so new objects start in the same state as
    ''' cleared ones.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Status moves in one direction only: Actived becomes ChangeActived, and NotInit,
    ''' ChangeActived and ChangeNotInit stay as they are. Edits to a new object therefore keep it on
    ''' the INSERT path, and repeated edits cause a single UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.lcSOC_NotInit
                Exit Sub
            Case SysConst.SysObjStatusConstants.lcSOC_ChangeActived
                Exit Sub
            Case SysConst.SysObjStatusConstants.lcSOC_Actived
                lObjStatus = SysConst.SysObjStatusConstants.lcSOC_ChangeActived
            Case SysConst.SysObjStatusConstants.lcSOC_ChangeNotInit
                Exit Sub
        End Select
    End Sub

End Class
