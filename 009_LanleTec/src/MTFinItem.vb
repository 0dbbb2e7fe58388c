' Holds one MTFinItem row in memory and moves it to and from the database through the G_objService
' object that SetService stores. A private status field drives persistence. The constructor and
' ClearData start it at sstNew. Setters that change a value move sstEvent to sstChange through
' ChangeObjStatus. SaveToDB then issues an INSERT for sstNew, an UPDATE for sstChange and nothing
' for sstEvent. LoadFromDB and Delete read the row by FinItemNo through LoadDataFromDB, CopyFromDB
' loads a row and blanks its key so the next save inserts, and SetService must supply a connected
' service before any of these run.
Imports ADODB
Public Class MTFinItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB reads this state to choose its action. ChangeObjStatus only promotes sstEvent to
    ''' sstChange, so edits made while the object is sstNew keep it new and are inserted on save.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants      '对象处理状态
    ''' <summary>
    ''' Holds the text of the last failure. The failure paths append ErrorToString() to it rather
    ''' than replacing it, and ClearData does not reset it, so the text of several failed calls can
    ''' build up.
    ''' </summary>
    Private strErrorMsg As String               '错误消息

    ''' <summary>
    ''' This is the key used in every WHERE clause that this class builds.
    ''' </summary>
    Private strFinItemNo As String   '金蝶摘要编号 VARCHAR(20) 0 False
    ''' <summary>
    ''' ClearData resets each Integer field below to -1, so -1 is the value of a field that was
    ''' never loaded or assigned since the last clear.
    ''' </summary>
    Private lFinItemType As Integer   '金蝶摘要类型 INT (38) 0 False
    Private lFinItemLevel As Integer   '金蝶摘要层次 INT (38) 0 False
    Private strFinItemNameC As String   '金蝶摘要中文名称 VARCHAR(100) 0 False
    Private strFinItemNameE As String   '金蝶摘要英文名称 VARCHAR(100) 0 False
    Private lFinItemDiffCurFlag As Integer   '金蝶折en币核算 INT (38) 0 False
    Private lFinItemCDType As Integer   '金蝶借贷方向 INT (38) 0 False
    Private lFinItemDepartmentFlag As Integer   '金蝶部门核算 INT (38) 0 False
    Private lFinItemSessionFlag As Integer   '金蝶团组核算 INT (38) 0 False
    Private lFinItemUserFlag As Integer   '金蝶个人核算 INT (38) 0 False
    Private lFinItemCostCenterFlag As Integer   '金蝶成本中心核算 INT (38) 0 False
    Private lFinItemObjectFlag As Integer   '金蝶核算对象(0是,1不是) INT (38) 0 False
    Private strFinItemNote As String   '金蝶摘要备注 VARCHAR(300) 0 False
    Private lValidFlag As Integer   '金蝶摘要是否有效 INT (38) 0 False
    Private strMakingPersonNo As String   '建立人员 VARCHAR(20) 0 False
    ''' <summary>
    ''' ClearData resets both date fields to 1900-01-01. Both SQL builders write them as quoted
    ''' 'yyyy-MM-dd HH:mm:ss' literals.
    ''' </summary>
    Private dtMakingDate As Date   '建立日期 DATETIME 0 False
    Private strLastPersonNo As String   '最后修改人员 VARCHAR(20) 0 False
    Private dtLastDate As Date   '最后修改日期 DATETIME 0 False
    Private lFinItemProjectFlag As Integer   'FinItemProjectFlag INT (38) 0 False
    Private lBankReportFlag As Integer   'BankReportFlag INT (38) 0 False
    Private lDailyReportFlag As Integer   'DailyReportFlag INT (38) 0 False
    Private lFinitemexchangeflag As Integer   'Finitemexchangeflag INT (38) 0 False
    Private lDebitCreditFlag As Integer   'DebitCreditFlag INT (38) 0 False
    ''' <summary>
    ''' The constructor clears every field through SetDefaultNew, so a fresh object is sstNew and a
    ''' SaveToDB on it builds an INSERT.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports an open connection. On False, any service stored
    ''' earlier stays in place, and every database method below uses whatever G_objService holds.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal iValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here bypasses ChangeObjStatus. A caller can force sstNew to
            ' make SaveToDB insert, or sstEvent to make it skip writing.
            If lObjStatus = iValue Then Exit Property
            lObjStatus = iValue
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The setter only stores the key and does not call ChangeObjStatus. Changing the key on a
    ''' loaded, unedited item leaves it sstEvent. On an sstChange item, the UPDATE then targets the
    ''' row with the new key value.
    ''' </summary>
    Public Property FinItemNo() As String     '金蝶摘要编号
        Get
            Return strFinItemNo
        End Get
        Set(ByVal iValue As String)
            strFinItemNo = iValue
        End Set
    End Property
    ''' <summary>
    ''' Like every data setter below, assigning an equal value returns early, so a no-op assignment
    ''' does not turn a loaded sstEvent object into sstChange. A different value calls
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property FinItemType() As Integer     '金蝶摘要类型
        Get
            Return lFinItemType
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemType = iValue Then Exit Property
            lFinItemType = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemLevel() As Integer     '金蝶摘要层次
        Get
            Return lFinItemLevel
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemLevel = iValue Then Exit Property
            lFinItemLevel = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemNameC() As String     '金蝶摘要中文名称
        Get
            Return strFinItemNameC
        End Get
        Set(ByVal iValue As String)
            If strFinItemNameC = iValue Then Exit Property
            strFinItemNameC = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemNameE() As String     '金蝶摘要英文名称
        Get
            Return strFinItemNameE
        End Get
        Set(ByVal iValue As String)
            If strFinItemNameE = iValue Then Exit Property
            strFinItemNameE = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemDiffCurFlag() As Integer     '金蝶折en币核算
        Get
            Return lFinItemDiffCurFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemDiffCurFlag = iValue Then Exit Property
            lFinItemDiffCurFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemCDType() As Integer     '金蝶借贷方向
        Get
            Return lFinItemCDType
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemCDType = iValue Then Exit Property
            lFinItemCDType = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemDepartmentFlag() As Integer     '金蝶部门核算
        Get
            Return lFinItemDepartmentFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemDepartmentFlag = iValue Then Exit Property
            lFinItemDepartmentFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemSessionFlag() As Integer     '金蝶团组核算
        Get
            Return lFinItemSessionFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemSessionFlag = iValue Then Exit Property
            lFinItemSessionFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemUserFlag() As Integer     '金蝶个人核算
        Get
            Return lFinItemUserFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemUserFlag = iValue Then Exit Property
            lFinItemUserFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemCostCenterFlag() As Integer     '金蝶成本中心核算
        Get
            Return lFinItemCostCenterFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemCostCenterFlag = iValue Then Exit Property
            lFinItemCostCenterFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemObjectFlag() As Integer     '金蝶核算对象(0是,1不是)
        Get
            Return lFinItemObjectFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemObjectFlag = iValue Then Exit Property
            lFinItemObjectFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemNote() As String     '金蝶摘要备注
        Get
            Return strFinItemNote
        End Get
        Set(ByVal iValue As String)
            If strFinItemNote = iValue Then Exit Property
            strFinItemNote = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property ValidFlag() As Integer     '金蝶摘要是否有效
        Get
            Return lValidFlag
        End Get
        Set(ByVal iValue As Integer)
            If lValidFlag = iValue Then Exit Property
            lValidFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String     '建立人员
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal iValue As String)
            If strMakingPersonNo = iValue Then Exit Property
            strMakingPersonNo = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date     '建立日期
        Get
            Return dtMakingDate
        End Get
        Set(ByVal iValue As Date)
            If dtMakingDate = iValue Then Exit Property
            dtMakingDate = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property LastPersonNo() As String     '最后在修改人员
        Get
            Return strLastPersonNo
        End Get
        Set(ByVal iValue As String)
            If strLastPersonNo = iValue Then Exit Property
            strLastPersonNo = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property LastDate() As Date     '最后在修改日期
        Get
            Return dtLastDate
        End Get
        Set(ByVal iValue As Date)
            If dtLastDate = iValue Then Exit Property
            dtLastDate = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property FinItemProjectFlag() As Integer     'FinItemProjectFlag
        Get
            Return lFinItemProjectFlag
        End Get
        Set(ByVal iValue As Integer)
            If lFinItemProjectFlag = iValue Then Exit Property
            lFinItemProjectFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property BankReportFlag() As Integer     'BankReportFlag
        Get
            Return lBankReportFlag
        End Get
        Set(ByVal iValue As Integer)
            If lBankReportFlag = iValue Then Exit Property
            lBankReportFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property DailyReportFlag() As Integer     'DailyReportFlag
        Get
            Return lDailyReportFlag
        End Get
        Set(ByVal iValue As Integer)
            If lDailyReportFlag = iValue Then Exit Property
            lDailyReportFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property Finitemexchangeflag() As Integer     'Finitemexchangeflag
        Get
            Return lFinitemexchangeflag
        End Get
        Set(ByVal iValue As Integer)
            If lFinitemexchangeflag = iValue Then Exit Property
            lFinitemexchangeflag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property DebitCreditFlag() As Integer     'DebitCreditFlag
        Get
            Return lDebitCreditFlag
        End Get
        Set(ByVal iValue As Integer)
            If lDebitCreditFlag = iValue Then Exit Property
            lDebitCreditFlag = iValue
            Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Reads the row for strKey, or for the current FinItemNo when no key is passed, and then marks
    ''' the object sstEvent. With both keys empty it returns False at once, without touching the
    ''' fields or the error text. A missing row, a closed connection or a raised error all take the
    ''' L1 path, which clears every field back to sstNew before returning False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bFunc As Boolean
        If strKey = "" Then strKey = strFinItemNo
        If strKey = "" Then Exit Function
        bFunc = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                ' LoadDataFromDB fills every column except the key, so the key is copied in only
                ' after a successful read.
                strFinItemNo = strKey
                bFunc = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The fields were filled directly rather than through the setters, so the load itself does
        ' not count as an edit, and SaveToDB right after it writes nothing.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstEvent
        LoadFromDB = bFunc
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of an existing row. On success FinItemNo is empty and
    ''' the status is sstNew, so the caller must assign a new FinItemNo before SaveToDB inserts.
    ''' Example: with FinItemNo empty, CopyFromDB("") returns False without any database access.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim bFunc As Boolean
        ' bFunc serves as a scratch flag for each test in turn before it holds the load result.
        bFunc = (strKey = "")
        If bFunc = True Then strKey = strFinItemNo
        bFunc = (strKey = "")
        If bFunc = True Then
            CopyFromDB = False
            Exit Function
        End If

        ' When this key is already loaded and unedited, no reload is done; as on the reload path
        ' below, FinItemNo is blanked and the item is marked sstNew.
        bFunc = (strKey = strFinItemNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstEvent)
        If bFunc = True Then
            strFinItemNo = ""
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstNew
            CopyFromDB = True
            Exit Function
        End If

        ' If the load fails, LoadFromDB has already cleared the fields, so the object is left
        ' blank and sstNew rather than keeping the previous item.
        bFunc = LoadFromDB(strKey)
        If bFunc = True Then
            strFinItemNo = ""
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status and sets sstEvent on success, so a second call
    ''' with no edits in between returns True without running SQL. sstError and any other status go
    ''' to the error path. A failed INSERT or UPDATE leaves the status unchanged, so the next call
    ''' tries the same statement again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bFunc As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sstNew
                    strSQL = GetInsertSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstEvent
                        bFunc = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sstChange
                    ' The UPDATE rewrites every non-key column, including the making person and
                    ' date, so every value held in memory replaces the stored one.
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstEvent
                        bFunc = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sstEvent
                    bFunc = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bFunc
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row for strKey, or for the held FinItemNo, after LoadDataFromDB confirms it
    ''' exists. That check also copies the row's columns into the fields. On success ClearData
    ''' resets everything to sstNew. On a failed DELETE the fields keep the values just read and the
    ''' status is unchanged.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bFunc As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If strKey = "" Then strKey = strFinItemNo
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' A missing row returns False here before any DELETE runs, so deleting a key that is not
        ' stored is reported as a failure.
        If Not LoadDataFromDB(strKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        If G_objService.DB_IsConnect Then
            ' As with every string value this class writes, the key passes through
            ' SB_FormatSQLString before it is placed inside quotes.
            strSQL = "Delete From MTFinItem Where FinItemNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstNew
                bFunc = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bFunc = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This line runs only after a successful DELETE. ClearData sets sstNew again and empties
        ' the key.
        Call ClearData()
        Delete = bFunc
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Runs SELECT * by key. When a row exists it copies every column except FinItemNo into the
    ''' fields, converting numbers with SB_MyVal, strings with SB_MyTrim and dates with DB_MyDate.
    ''' It sets neither the key nor the status; LoadFromDB does that. When no row matches it returns
    ''' False and leaves the fields untouched.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rsMyRst As Recordset
        rsMyRst = G_objService.DB_ExecSelectSQL("Select * From MTFinItem Where FinItemNo= '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' EOF right after the query opens means no row matched the key.
        If rsMyRst.EOF = True Then
            LoadDataFromDB = False
            rsMyRst.Close()
            Exit Function
        End If
        ' The result is set to True before the copies. A conversion error jumps to L0, which sets
        ' it back to False, and by then some fields may already hold values from the row.
        LoadDataFromDB = True
        lFinItemType = G_objService.SB_MyVal(rsMyRst.Fields("FinItemType").Value)  '金蝶摘要类型 INT (38) 0 False
        lFinItemLevel = G_objService.SB_MyVal(rsMyRst.Fields("FinItemLevel").Value)  '金蝶摘要层次 INT (38) 0 False
        strFinItemNameC = G_objService.SB_MyTrim(rsMyRst.Fields("FinItemNameC").Value)  '金蝶摘要中文名称 VARCHAR(100) 0 False
        strFinItemNameE = G_objService.SB_MyTrim(rsMyRst.Fields("FinItemNameE").Value)  '金蝶摘要英文名称 VARCHAR(100) 0 False
        lFinItemDiffCurFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemDiffCurFlag").Value)  '金蝶折en币核算 INT (38) 0 False
        lFinItemCDType = G_objService.SB_MyVal(rsMyRst.Fields("FinItemCDType").Value)  '金蝶借贷方向 INT (38) 0 False
        lFinItemDepartmentFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemDepartmentFlag").Value)  '金蝶部门核算 INT (38) 0 False
        lFinItemSessionFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemSessionFlag").Value)  '金蝶团组核算 INT (38) 0 False
        lFinItemUserFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemUserFlag").Value)  '金蝶个人核算 INT (38) 0 False
        lFinItemCostCenterFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemCostCenterFlag").Value)  '金蝶成本中心核算 INT (38) 0 False
        lFinItemObjectFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemObjectFlag").Value)  '金蝶核算对象(0是,1不是) INT (38) 0 False
        strFinItemNote = G_objService.SB_MyTrim(rsMyRst.Fields("FinItemNote").Value)  '金蝶摘要备注 VARCHAR(300) 0 False
        lValidFlag = G_objService.SB_MyVal(rsMyRst.Fields("ValidFlag").Value)  '金蝶摘要是否有效 INT (38) 0 False
        strMakingPersonNo = G_objService.SB_MyTrim(rsMyRst.Fields("MakingPersonNo").Value)  '建立人员 VARCHAR(20) 0 False
        dtMakingDate = G_objService.DB_MyDate(rsMyRst.Fields("MakingDate").Value)  '建立日期 DATETIME 0 False
        strLastPersonNo = G_objService.SB_MyTrim(rsMyRst.Fields("LastPersonNo").Value)  '最后修改人员 VARCHAR(20) 0 False
        dtLastDate = G_objService.DB_MyDate(rsMyRst.Fields("LastDate").Value)  '最后修改日期 DATETIME 0 False
        lFinItemProjectFlag = G_objService.SB_MyVal(rsMyRst.Fields("FinItemProjectFlag").Value)  'FinItemProjectFlag INT (38) 0 False
        lBankReportFlag = G_objService.SB_MyVal(rsMyRst.Fields("BankReportFlag").Value)  'BankReportFlag INT (38) 0 False
        lDailyReportFlag = G_objService.SB_MyVal(rsMyRst.Fields("DailyReportFlag").Value)  'DailyReportFlag INT (38) 0 False
        lFinitemexchangeflag = G_objService.SB_MyVal(rsMyRst.Fields("Finitemexchangeflag").Value)  'Finitemexchangeflag INT (38) 0 False
        lDebitCreditFlag = G_objService.SB_MyVal(rsMyRst.Fields("DebitCreditFlag").Value)  'DebitCreditFlag INT (38) 0 False
        rsMyRst.Close()
        Exit Function
L0:
        ' The recordset is closed only if it exists and is open, because the error may have come
        ' from the SELECT itself, before rsMyRst was assigned.
        If rsMyRst IsNot Nothing AndAlso rsMyRst.State = ObjectStateEnum.adStateOpen Then rsMyRst.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that sets the 22 columns other than FinItemNo and matches the row by
    ''' strFinItemNo. Integers are joined in bare, strings are quoted after SB_FormatSQLString, and
    ''' dates are quoted in yyyy-MM-dd HH:mm:ss form. Example: FinItemType 3 and FinItemNameC "Cash"
    ''' give "FinItemType =3," and "FinItemNameC ='Cash',".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTFinItem Set "
        strSQL = strSQL & "FinItemType =" & lFinItemType & ","
        strSQL = strSQL & "FinItemLevel =" & lFinItemLevel & ","
        strSQL = strSQL & "FinItemNameC ='" & G_objService.SB_FormatSQLString(strFinItemNameC) & "',"
        strSQL = strSQL & "FinItemNameE ='" & G_objService.SB_FormatSQLString(strFinItemNameE) & "',"
        strSQL = strSQL & "FinItemDiffCurFlag =" & lFinItemDiffCurFlag & ","
        strSQL = strSQL & "FinItemCDType =" & lFinItemCDType & ","
        strSQL = strSQL & "FinItemDepartmentFlag =" & lFinItemDepartmentFlag & ","
        strSQL = strSQL & "FinItemSessionFlag =" & lFinItemSessionFlag & ","
        strSQL = strSQL & "FinItemUserFlag =" & lFinItemUserFlag & ","
        strSQL = strSQL & "FinItemCostCenterFlag =" & lFinItemCostCenterFlag & ","
        strSQL = strSQL & "FinItemObjectFlag =" & lFinItemObjectFlag & ","
        strSQL = strSQL & "FinItemNote ='" & G_objService.SB_FormatSQLString(strFinItemNote) & "',"
        strSQL = strSQL & "ValidFlag =" & lValidFlag & ","
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastPersonNo ='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "LastDate ='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FinItemProjectFlag =" & lFinItemProjectFlag & ","
        strSQL = strSQL & "BankReportFlag =" & lBankReportFlag & ","
        strSQL = strSQL & "DailyReportFlag =" & lDailyReportFlag & ","
        strSQL = strSQL & "Finitemexchangeflag =" & lFinitemexchangeflag & ","
        ' The last assignment has no trailing comma, so the WHERE clause follows directly. A new
        ' column must go before this line and end with a comma.
        strSQL = strSQL & "DebitCreditFlag=" & lDebitCreditFlag & ""
        strSQL = strSQL & " Where FinItemNo ='" & G_objService.SB_FormatSQLString(strFinItemNo) & "'"
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT of 23 columns with FinItemNo first. Values are matched to columns by
    ''' position, so both lists must stay in the same order. Cleared fields are inserted as -1,
    ''' empty strings and 1900-01-01 00:00:00.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTFinItem ("
        strSQL = strSQL & "FinItemNo,"
        strSQL = strSQL & "FinItemType,"
        strSQL = strSQL & "FinItemLevel,"
        strSQL = strSQL & "FinItemNameC,"
        strSQL = strSQL & "FinItemNameE,"
        strSQL = strSQL & "FinItemDiffCurFlag,"
        strSQL = strSQL & "FinItemCDType,"
        strSQL = strSQL & "FinItemDepartmentFlag,"
        strSQL = strSQL & "FinItemSessionFlag,"
        strSQL = strSQL & "FinItemUserFlag,"
        strSQL = strSQL & "FinItemCostCenterFlag,"
        strSQL = strSQL & "FinItemObjectFlag,"
        strSQL = strSQL & "FinItemNote,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "FinItemProjectFlag,"
        strSQL = strSQL & "BankReportFlag,"
        strSQL = strSQL & "DailyReportFlag,"
        strSQL = strSQL & "Finitemexchangeflag,"
        strSQL = strSQL & "DebitCreditFlag"
        ' From here each value follows the column list one for one, with strings quoted after
        ' SB_FormatSQLString and integers left bare.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinItemNo) & "',"
        strSQL = strSQL & lFinItemType & ","
        strSQL = strSQL & lFinItemLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinItemNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinItemNameE) & "',"
        strSQL = strSQL & lFinItemDiffCurFlag & ","
        strSQL = strSQL & lFinItemCDType & ","
        strSQL = strSQL & lFinItemDepartmentFlag & ","
        strSQL = strSQL & lFinItemSessionFlag & ","
        strSQL = strSQL & lFinItemUserFlag & ","
        strSQL = strSQL & lFinItemCostCenterFlag & ","
        strSQL = strSQL & lFinItemObjectFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinItemNote) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lFinItemProjectFlag & ","
        strSQL = strSQL & lBankReportFlag & ","
        strSQL = strSQL & lDailyReportFlag & ","
        strSQL = strSQL & lFinitemexchangeflag & ","
        strSQL = strSQL & lDebitCreditFlag & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its blank value and the status to sstNew. The constructor calls it,
    ''' LoadFromDB calls it on failure, and Delete calls it on success, so after any of these a
    ''' SaveToDB attempts an INSERT.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstNew
        strFinItemNo = ""
        lFinItemType = -1
        lFinItemLevel = -1
        strFinItemNameC = ""
        strFinItemNameE = ""
        lFinItemDiffCurFlag = -1
        lFinItemCDType = -1
        lFinItemDepartmentFlag = -1
        lFinItemSessionFlag = -1
        lFinItemUserFlag = -1
        lFinItemCostCenterFlag = -1
        lFinItemObjectFlag = -1
        strFinItemNote = ""
        lValidFlag = -1
        strMakingPersonNo = ""
        ' 1900-01-01 is the blank date. The SQL builders write it unchanged if no other date is
        ' assigned.
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        lFinItemProjectFlag = -1
        lBankReportFlag = -1
        lDailyReportFlag = -1
        lFinitemexchangeflag = -1
        lDebitCreditFlag = -1
    End Sub
    ''' <summary>
    ''' Runs from the constructor. Any defaults set here after ClearData would apply to every newly
    ''' constructed object.
    ''' </summary>
    Private Sub SetDefaultNew()
        '默认自定义内容
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only sstEvent, meaning loaded or saved and unedited, moves to sstChange. sstNew stays new so
    ''' edits are inserted, and sstChange stays as it is. sstError or any other status is left
    ''' alone, and SaveToDB then rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sstNew
            Case CalvoBex.SysConst.SysObjStatusConstants.sstChange
            Case CalvoBex.SysConst.SysObjStatusConstants.sstEvent
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sstChange
            Case CalvoBex.SysConst.SysObjStatusConstants.sstError
            Case Else
        End Select
    End Sub
End Class
