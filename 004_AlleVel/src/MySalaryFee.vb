' Maps one row of the MySalaryFee table onto an object that can be loaded, copied, edited, saved
' and deleted through the service object held in G_objService. Every setter that changes a value,
' except SalaryFeeID, calls ChangeObjStatus, which turns ssLoaded into ssUpdating. SaveToDB then
' chooses an INSERT for ssEditing, an UPDATE for ssUpdating, or no SQL for ssLoaded. The fifteen
' fee amounts live in an array that CheckArray allocates only once G_objService is set, and
' CheckSalaryTotal recomputes SalaryFeeTotal from them right before each write. Failing methods
' return False and append text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Public Class MySalaryFee
'------------------------------------------------
    'MySalaryFee 业务对象 类模块
'------------------------------------------------

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '对象状态
    ''' <summary>
    ''' Failures append to this instead of replacing it, and no method here resets it, so it can
    ''' hold text from several earlier errors.
    ''' </summary>
    Private strErrorMsg As String                       '当前错误信息

    Private Structure TPMyOP    '结构的描述内容                   
        Dim cFeeAmount As Decimal '规费金额
    End Structure
    ''' <summary>
    ''' Holds the fee amounts at indexes 0 to lArrayCount-1; FeeAmount(n) maps to element n-1.
    ''' </summary>
    Private ArrayItem() As TPMyOP       '数组的描述
    ''' <summary>
    ''' Stays 0 until CheckArray runs with a service set, then becomes 15; while it is 0, every fee
    ''' loop and every FeeAmount access does nothing.
    ''' </summary>
    Private lArrayCount As Integer = 0      '数组的最大数值
    
    ''' <summary>
    ''' ClearData and CopyFromDB set this to -1 to mark a record with no row yet; SaveToDB replaces
    ''' it with the ID returned by the insert.
    ''' </summary>
    Private lSalaryFeeID As Integer '暂扣规费代码 Key;Not Null;
    Private lSalaryID As Integer 'SalaryID Key Not Null;
    Private strSalaryPersonNo As String 'SalaryPersonNo ;Size(30) ;
    Private cSalaryFeeTotal As Decimal 'SalaryFeeTotal  ;
    Private strSalaryFeeNote As String 'SalaryFeeNote ;Size(200) ;
    Private dtLatestDate As Date 'LatestDate  ;DateTime
    Private strLatestPersonNo As String 'LatestPersonNo ;Size(30) ;
    Private lCheckFlag As Integer 'CheckFlag  ;
    Private dtCheckDate As Date 'CheckDate  ;DateTime
    Private strCheckPersonNo As String 'CheckPersonNo ;Size(30) ;
    Private lOverFlag As Integer 'OverFlag  ;
    Private dtOverDate As Date 'OverDate  ;DateTime
    Private strOverPersonNo As String 'OverPersonNo ;Size(30) ;

    ''' <summary>
    ''' ClearData runs here, so a new object starts in ssEditing with key -1; its fee array is
    ''' allocated only if G_objService is already set at this point.
    ''' </summary>
    Public Sub New() '初始类框架
        'Class_Initialize
        SetDefaultNew()
    End Sub
    Public ReadOnly Property ErrorMessage() As String '读错误信息
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' The setter assigns directly without ChangeObjStatus, so a caller can force any state;
    ''' setting ssLoaded, for example, makes the next SaveToDB run no SQL.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants '读写对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored service is what every database method and CheckArray read, so this must succeed
    ''' before loading, saving or indexed fee access does useful work.
    ''' </summary>
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "属性方法 暂扣规费代码"
    ''' <summary>
    ''' Changing only the key does not mark the object for update, because ChangeObjStatus is not
    ''' called here.
    ''' </summary>
    Public Property SalaryFeeID() As Integer
        Get
            SalaryFeeID = lSalaryFeeID
        End Get
        Set(ByVal Value As Integer)
            lSalaryFeeID = Value
        End Set
    End Property

    Public Property SalaryID() As Integer
        Get
            SalaryID = lSalaryID
        End Get
        Set(ByVal Value As Integer)
            If lSalaryID <> Value Then
                lSalaryID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryPersonNo() As String
        Get
            SalaryPersonNo = strSalaryPersonNo
        End Get
        Set(ByVal Value As String)
            If strSalaryPersonNo <> Value Then
                strSalaryPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any value set here is overwritten by CheckSalaryTotal on each insert or update, so only the
    ''' sum of the fees is ever saved.
    ''' </summary>
    Public Property SalaryFeeTotal() As Decimal
        Get
            SalaryFeeTotal = cSalaryFeeTotal
        End Get
        Set(ByVal Value As Decimal)
            If cSalaryFeeTotal <> Value Then
                cSalaryFeeTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryFeeNote() As String
        Get
            SalaryFeeNote = strSalaryFeeNote
        End Get
        Set(ByVal Value As String)
            If strSalaryFeeNote <> Value Then
                strSalaryFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SQL builders write Now instead of this field, so a value set here is not saved.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SQL builders write LG_GetParaStr(101) instead of this field, so a value set here is not
    ''' saved.
    ''' </summary>
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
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
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indexes are 1-based and, as the default property, obj(3) reads element 2. Reads out of range
    ''' return 0 and writes out of range are dropped, which covers every index while lArrayCount is
    ''' still 0.
    ''' </summary>
    Default Public Property FeeAmount(ByVal lIdx As Integer) As Decimal
        '都进行数组检查，并变更数据
        Get
            FeeAmount = 0
            If lIdx > 0 And lIdx <= lArrayCount Then
                FeeAmount = ArrayItem(lIdx - 1).cFeeAmount
            End If
        End Get
        Set(ByVal Value As Decimal)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).cFeeAmount <> Value Then
                    ArrayItem(lIdx - 1).cFeeAmount = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

#End Region   '属性方法


#Region "类方法"
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        '读取单据内容,读取成功后状态为ssLoaded
        On Error GoTo L1
        ' With the default -1 the current key is used; if that is negative too, as after
        ' ClearData, the function returns False without touching the database or the error text.
        If lKey < 0 Then lKey = lSalaryFeeID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' The key is stored only after the row was read, and only a successful read leads to
            ' the ssLoaded status set below.
            If LoadDataFromDB(lKey) Then
                lSalaryFeeID = lKey
                LoadFromDB = True
            Else
                ' A missing row sets no message of its own, so the error text may gain only what
                ' ErrorToString returns.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysConst.SysObjStatusConstants.ssLoaded
        Exit Function

L1:     '读新条目出错，清除内容
        ' ClearData resets the status to ssEditing and the key to -1, so a SaveToDB after a failed
        ' load inserts a new row instead of updating one.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Turns an existing row into an unsaved new record: fields come from the row, the key becomes
    ''' -1 and the status ssEditing, so the next SaveToDB inserts a duplicate. Example: with row 42
    ''' loaded and unchanged, CopyFromDB(42) skips the read and only detaches the key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        '读取单据内容,读取成功后状态为ssEditing
        If lKey < 0 Then lKey = lSalaryFeeID
        If lKey < 0 Then
            '新条目
            Exit Function
        Else
            '不是新条目，并且条目无改变直接返回
            If lKey = lSalaryFeeID And lObjStatus = SysConst.SysObjStatusConstants.ssLoaded Then
                lSalaryFeeID = -1
                lObjStatus = SysConst.SysObjStatusConstants.ssEditing
                Return True
            End If
        End If

        ' If the object is in ssUpdating or holds another key, the row is read again, discarding
        ' in-memory edits before the key is detached.
        If LoadFromDB(lKey) Then
            'CopyFromDB succeed
            lSalaryFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ssEditing
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

        Exit Function
    End Function

    Public Function SaveToDB() As Boolean
        '将当前内容写进数据库,如果成功则状态从ssEditing , ssUpdating，变为 ssLoaded
        Dim strSQL As String

        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.ssEditing
                    ' The total is recomputed before the SQL is built, so the stored total matches
                    ' the fees: fees 100 and 50 with thirteen zeros give 150.
                    Call CheckSalaryTotal()
                    strSQL = GetInsertSQL()
                    ' A returned ID of 0 or less counts as failure; the status then stays
                    ' ssEditing and the key keeps that returned value.
                    lSalaryFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSalaryFeeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.ssLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.ssUpdating
                    Call CheckSalaryTotal()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.ssLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so no SQL runs and the call reports
                ' success.
                Case SysConst.SysObjStatusConstants.ssLoaded
                    SaveToDB = True
                ' ssEmptyNew also lands here, since ChangeObjStatus never moves an object out of
                ' that state.
                Case Else '不可能发生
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
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes by key without loading the row first; with no argument it uses this object's key and
    ''' refuses a negative one.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        '删除当前内容或指定的记录
        Dim strSQL As String
        On Error GoTo L1

        If lKey < 0 Then
            '如果没有指定Key删除当前内容
            lKey = lSalaryFeeID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then

            strSQL = "Delete From MySalaryFee Where SalaryFeeID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status changes only when the deleted key is this object's own; deleting
                ' another row by key leaves this object as it was.
                If lKey = lSalaryFeeID Then lObjStatus = SysConst.SysObjStatusConstants.ssEditing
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

        ' This runs only when the key deleted was this object's own: it is cleared and reset to
        ' ssEditing with key -1.
        If lKey = lSalaryFeeID Then Call ClearData()

        Exit Function

L1:     '出错，不改变原有内容和键码
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        Dim rs As Recordset
        Dim i As Integer
        On Error GoTo L0

        ' The key is placed in the SQL as a number through CStr.
        rs = G_objService.DB_ExecSelectSQL("Select * From MySalaryFee Where SalaryFeeID = " & CStr(lKey), False)
        With rs
            ' No matching row: the function returns False with no message, and the fields keep
            ' their previous values.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If

            LoadDataFromDB = True

            lSalaryID = G_objService.SB_MyVal(.Fields("SalaryID").Value)
            strSalaryPersonNo = G_objService.SB_MyTrim(.Fields("SalaryPersonNo").Value)
            cSalaryFeeTotal = G_objService.SB_MyVal(.Fields("SalaryFeeTotal").Value)
            strSalaryFeeNote = G_objService.SB_MyTrim(.Fields("SalaryFeeNote").Value)
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(.Fields("LatestPersonNo").Value)
            lCheckFlag = G_objService.SB_MyVal(.Fields("CheckFlag").Value)
            dtCheckDate = G_objService.DB_MyDate(.Fields("CheckDate").Value)
            strCheckPersonNo = G_objService.SB_MyTrim(.Fields("CheckPersonNo").Value)
            lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)
            dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
            strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)

            ' The array must exist before this loop; columns Fee1Amount to Fee15Amount fill
            ' elements 0 to 14.
            Call CheckArray()
            For i = 1 To lArrayCount
                ArrayItem(i - 1).cFeeAmount = G_objService.SB_MyVal(.Fields("Fee" & CStr(i) & "Amount").Value)
            Next i
            .Close()
        End With
        Exit Function

L0:     '所有见不到的运行时错误
        ' The recordset is closed only if it was opened, since the error may have come before or
        ' after the query.
        If Not rs Is Nothing Then
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        End If
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the UPDATE from the current fields and is called only by SaveToDB, after
    ''' CheckSalaryTotal.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim i As Integer
        GetUpdateSQL = "Update MySalaryFee Set "
        GetUpdateSQL = GetUpdateSQL & "SalaryID=" & CStr(lSalaryID) & ","
        GetUpdateSQL = GetUpdateSQL & "SalaryPersonNo='" & G_objService.SB_FormatSQLString(strSalaryPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "SalaryFeeTotal=" & CStr(cSalaryFeeTotal) & ","
        GetUpdateSQL = GetUpdateSQL & "SalaryFeeNote='" & G_objService.SB_FormatSQLString(strSalaryFeeNote) & "',"
        ' LatestDate and LatestPersonNo come from the clock and LG_GetParaStr(101), so every save
        ' stamps them again.
        GetUpdateSQL = GetUpdateSQL & "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        GetUpdateSQL = GetUpdateSQL & "CheckFlag=" & CStr(lCheckFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "OverFlag=" & CStr(lOverFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' This clause ends without a comma because each fee clause below brings its own leading
        ' comma.
        GetUpdateSQL = GetUpdateSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'"
        Call CheckArray()
        For i = 1 To lArrayCount
            GetUpdateSQL = GetUpdateSQL & ",Fee" & CStr(i) & "Amount=" & CStr(ArrayItem(i - 1).cFeeAmount)
        Next i

        ' The current key selects the row, so an object in ssUpdating must still hold the key it
        ' was loaded with.
        GetUpdateSQL = GetUpdateSQL & " Where SalaryFeeID=" & CStr(lSalaryFeeID)
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the INSERT without the SalaryFeeID column; the key is taken from DB_GetInsertID in
    ''' SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into MySalaryFee ("
        Dim s1 As String, s2 As String
        Dim i As Integer
        Call CheckArray()
        ' Each fee adds a leading comma, e.g. s1 becomes ",Fee1Amount,Fee2Amount" and s2
        ' ",100,50"; both are attached after OverPersonNo in the column and value lists.
        For i = 1 To lArrayCount
            s1 = s1 & ",Fee" & CStr(i) & "Amount"
            s2 = s2 & "," & CStr(ArrayItem(i - 1).cFeeAmount)
        Next i
        GetInsertSQL = GetInsertSQL & "SalaryID,"
        GetInsertSQL = GetInsertSQL & "SalaryPersonNo,"
        GetInsertSQL = GetInsertSQL & "SalaryFeeTotal,"
        GetInsertSQL = GetInsertSQL & "SalaryFeeNote,"
        GetInsertSQL = GetInsertSQL & "LatestDate,"
        GetInsertSQL = GetInsertSQL & "LatestPersonNo,"
        GetInsertSQL = GetInsertSQL & "CheckFlag,"
        GetInsertSQL = GetInsertSQL & "CheckDate,"
        GetInsertSQL = GetInsertSQL & "CheckPersonNo,"
        GetInsertSQL = GetInsertSQL & "OverFlag,"
        GetInsertSQL = GetInsertSQL & "OverDate,"
        GetInsertSQL = GetInsertSQL & "OverPersonNo" & s1
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & CStr(lSalaryID) & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalaryPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & CStr(cSalaryFeeTotal) & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalaryFeeNote) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        GetInsertSQL = GetInsertSQL & CStr(lCheckFlag) & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & CStr(lOverFlag) & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'" & s2
        GetInsertSQL = GetInsertSQL & ")"

    End Function

    ''' <summary>
    ''' Public, so callers can reset the object to a blank new record; the date strings are
    ''' converted to Date implicitly under Option Strict Off.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除对象中的内容、键码和状态
        lObjStatus = SysConst.SysObjStatusConstants.ssEditing
        lSalaryFeeID = -1
        lSalaryID = -1
        strSalaryPersonNo = ""
        cSalaryFeeTotal = 0
        strSalaryFeeNote = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        ' Fee slots are zeroed only if the array exists; before a service is set, CheckArray
        ' leaves lArrayCount at 0 and this loop does nothing.
        Call CheckArray()
        Dim i As Integer
        For i = 1 To lArrayCount
            ArrayItem(i - 1).cFeeAmount = 0
        Next i
    End Sub

    Private Sub SetDefaultNew()
        'LoadDefault
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only ssLoaded moves, to ssUpdating, so a record that was never saved stays ssEditing and is
    ''' still inserted.
    ''' </summary>
    Private Sub ChangeObjStatus() '检查修改前的状态，如果是已保存的，改为ssUpdating
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ssEditing '已经修改正在添加
            Case SysConst.SysObjStatusConstants.ssUpdating '已经修改正在更新
            Case SysConst.SysObjStatusConstants.ssLoaded '已经读到对象,改为修改
                lObjStatus = SysConst.SysObjStatusConstants.ssUpdating
            Case SysConst.SysObjStatusConstants.ssEmptyNew '空对象
        End Select
    End Sub

    ''' <summary>
    ''' The body runs once: after lArrayCount becomes 15, later calls return at once, so this ReDim
    ''' never wipes values already set.
    ''' </summary>
    Private Sub CheckArray()
        '如果服务对象已连接，设置数组的上界
        If lArrayCount <= 0 And Not G_objService Is Nothing Then
            lArrayCount = 15
            ' An upper bound of 15 gives elements 0 to 15; the loops use only 0 to 14.
            ReDim ArrayItem(lArrayCount)
            Dim i As Integer
            For i = 1 To lArrayCount
                ArrayItem(i - 1).cFeeAmount = 0
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Writes the field directly without ChangeObjStatus, since it runs inside SaveToDB just before
    ''' the status becomes ssLoaded.
    ''' </summary>
    Private Sub CheckSalaryTotal()
        Dim i As Integer
        '计算规费汇总
        cSalaryFeeTotal = 0
        For i = 1 To lArrayCount
            cSalaryFeeTotal = cSalaryFeeTotal + ArrayItem(i - 1).cFeeAmount
        Next i
    End Sub

#End Region   '类方法

End Class
