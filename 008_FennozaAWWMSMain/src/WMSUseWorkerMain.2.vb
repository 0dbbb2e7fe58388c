' Maps one row of the WMSUseWorkerMain table onto an in-memory object that can be loaded, copied,
' saved and deleted through the service object stored in G_objService. The lObjStatus field
' records whether the object is new, read from the database or modified. Property setters move a
' READ object to MODIFIED, and SaveToDB uses that status to choose between INSERT, UPDATE or no
' database call. The public database methods trap their own errors, put text in ErrorMessage and
' return False instead of raising.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex.SysConst


Public Class WMSUseWorkerMain
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Starts as NEW. SaveToDB branches on this value, ChangeObjStatus moves it from READ to
    ''' MODIFIED, and ClearData resets it to NEW.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.SYS_OBJ_NEW
    '     被调用对象的状态保存变量   object status backup variable called

    Private strErrorMsg As String = ""
    '     操作错误信息   operation error message

    Private lWorkerMainID As Integer

    'required member variables
    Private cWorkerMainCount As Decimal

    'required member variables
    Private lDistributeType As Integer

    'required member variables
    Private lJobUnitType As Integer

    'required member variables
    Private strWorkerGrpNo As String

    'required member variables
    Private lOperateType As Integer

    'required member variables
    Private strUseWorkerMainFlowNo As String

    'required member variables
    Private strMakingPersonNo As String

    'required member variables
    Private dtMakingDate As Date

    ''' <summary>
    ''' ClearData runs here, so a fresh object has id -1, NEW status and the same sentinel defaults
    ''' as a cleared one.
    ''' </summary>
    Public Sub New()
        '        Call the default initialization of the current objects
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. If it does not, any earlier
    ''' G_objService value stays in place and the method returns False.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        Get
            '             Read the object's status
            ObjStatus = lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            '             Set the object's status
            If lObjStatus <> value Then
                ' This setter assigns the status directly and does not go through ChangeObjStatus.
                ' A caller can therefore force MODIFIED to make SaveToDB issue an UPDATE.
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    Public Property WorkerMainID() As Integer
        Get
            WorkerMainID = lWorkerMainID
        End Get
        Set(value As Integer)
            ' Unlike the data properties, this setter does not call ChangeObjStatus. A READ object
            ' with a changed id stays READ, so SaveToDB does nothing, while a MODIFIED object will
            ' UPDATE the row with the new id.
            lWorkerMainID = value
        End Set
    End Property

    Public Property WorkerMainCount As Decimal
        Get
            '             Read Object property value
            WorkerMainCount = cWorkerMainCount
        End Get
        Set(value As Decimal)
            '             Set the Object property value
            If cWorkerMainCount <> value Then
                ' Status changes only when the value really differs. Assigning 3 to a READ object
                ' whose count is already 3 leaves it READ, so SaveToDB makes no database call.
                cWorkerMainCount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DistributeType As Integer
        Get
            '             Read Object property value
            DistributeType = lDistributeType
        End Get
        Set(value As Integer)
            '             Set the Object property value
            If lDistributeType <> value Then
                lDistributeType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property JobUnitType As Integer
        Get
            '             Read Object property value
            JobUnitType = lJobUnitType
        End Get
        Set(value As Integer)
            '             Set the Object property value
            If lJobUnitType <> value Then
                lJobUnitType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property WorkerGrpNo As String
        Get
            '             Read Object property value
            WorkerGrpNo = strWorkerGrpNo
        End Get
        Set(value As String)
            '             Set the Object property value
            If strWorkerGrpNo <> value Then
                ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over
                ' an empty value does not mark the object modified.
                strWorkerGrpNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OperateType As Integer
        Get
            '             Read Object property value
            OperateType = lOperateType
        End Get
        Set(value As Integer)
            '             Set the Object property value
            If lOperateType <> value Then
                lOperateType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UseWorkerMainFlowNo As String
        Get
            '             Read Object property value
            UseWorkerMainFlowNo = strUseWorkerMainFlowNo
        End Get
        Set(value As String)
            '             Set the Object property value
            If strUseWorkerMainFlowNo <> value Then
                strUseWorkerMainFlowNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo As String
        Get
            '             Read Object property value
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(value As String)
            '             Set the Object property value
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate As Date
        Get
            '             Read Object property value
            MakingDate = dtMakingDate
        End Get
        Set(value As Date)
            '             Set the Object property value
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by key into the fields and marks the object READ. On a failed read or a
    ''' missing row, ClearData resets the object.
    ''' </summary>
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        'Function：获取数据库中的信息

        On Error GoTo NOT_LOAD_DATA

        If lKey < 0 Then lKey = lWorkerMainID
        ' If the stored id is also negative, the method returns before anything changes and
        ' without setting an error message.
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' A missing row is treated like a database error and goes to the handler that clears
            ' the object.
            If LoadDataFromDB(lKey) = False Then GoTo NOT_LOAD_DATA

            lWorkerMainID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo NOT_LOAD_DATA
        End If

        ' READ is set only after a successful load, so later property edits become MODIFIED and
        ' SaveToDB turns them into an UPDATE.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_READ

        Exit Function

NOT_LOAD_DATA:
        ' Clearing here keeps a failed load from leaving the fields of an earlier row with a new
        ' key; the object becomes NEW with id -1.
        Call ClearData()   '保持实体一致

        strErrorMsg = strErrorMsg & VB.ErrorToString
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Fills the fields from a row and then detaches the object from that row, so the next SaveToDB
    ''' inserts a duplicate.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
        'Function：将数据库中的信息赋值到本类
        If lKey < 0 Then lKey = lWorkerMainID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lWorkerMainID And lObjStatus = SysObjStatusConstants.SYS_OBJ_READ Then
            lWorkerMainID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lWorkerMainID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Persists the object according to its status: NEW inserts, MODIFIED updates, READ returns
    ''' True without a database call.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo CANT_SAVE_OBJ

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_NEW
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. Any value of zero or
                    ' less is treated as a failed insert.
                    lWorkerMainID = G_objService.DB_GetInsertID(strSQL, False) '返回插入数据的id
                    If lWorkerMainID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo CANT_SAVE_OBJ
                    End If
                Case SysObjStatusConstants.SYS_OBJ_MODIFIED

                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo CANT_SAVE_OBJ
                    End If
                Case SysObjStatusConstants.SYS_OBJ_READ
                    SaveToDB = True
                ' Any other status, DELETED included, is refused as an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo CANT_SAVE_OBJ

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo CANT_SAVE_OBJ
        End If

        Exit Function

CANT_SAVE_OBJ:
        strErrorMsg = strErrorMsg & VB.ErrorToString
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with the object's own id if none is given, and then
    ''' blanks this object.
    ''' </summary>
    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        On Error GoTo CANT_DELETE

        If lKey < 0 Then lKey = lWorkerMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The key is an Integer, so it is concatenated without quotes.
            strSQL = "Delete From " & "WMSUseWorkerMain Where WorkerMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SYS_OBJ_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo CANT_DELETE
            End If

            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo CANT_DELETE

        End If

        ' This runs even when an explicit key named a different row. Deleting another record still
        ' clears this object's fields and makes it NEW.
        Call ClearData()    '保持实体一致
        Exit Function

CANT_DELETE:
        strErrorMsg = strErrorMsg & VB.ErrorToString
        Delete = False
    End Function

    ''' <summary>
    ''' Helper for LoadFromDB. It returns False when no row exists and otherwise copies each column
    ''' into its backing field.
    ''' </summary>
    Private Function LoadDataFromDB(lKey As Integer) As Boolean

        On Error GoTo DATA_LOAD_ERROR
        'Function：查询数据库中的信息
        Dim rdsTemp As Recordset
        rdsTemp = G_objService.DB_ExecSelectSQL("Select * From " & "WMSUseWorkerMain Where WorkerMainID = " & lKey, False)
        ' EOF right after the query means no row has this key.
        If rdsTemp.EOF Then
            LoadDataFromDB = False
            rdsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If


        ' Fields are assigned directly instead of through the properties, so loading never
        ' triggers ChangeObjStatus; LoadFromDB sets READ afterwards.
        lWorkerMainID = G_objService.SB_MyVal(rdsTemp.Fields("WorkerMainID").Value)
        cWorkerMainCount = G_objService.SB_MyVal(rdsTemp.Fields("WorkerMainCount").Value)
        lDistributeType = G_objService.SB_MyVal(rdsTemp.Fields("DistributeType").Value)
        lJobUnitType = G_objService.SB_MyVal(rdsTemp.Fields("JobUnitType").Value)
        strWorkerGrpNo = G_objService.SB_MyTrim(rdsTemp.Fields("WorkerGrpNo").Value)
        lOperateType = G_objService.SB_MyVal(rdsTemp.Fields("OperateType").Value)
        strUseWorkerMainFlowNo = G_objService.SB_MyTrim(rdsTemp.Fields("UseWorkerMainFlowNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdsTemp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rdsTemp.Fields("MakingDate").Value)
        rdsTemp.Close()


        Exit Function

DATA_LOAD_ERROR:
        strErrorMsg = strErrorMsg & VB.ErrorToString()
        ' The recordset is closed only if it exists and is still open, so the handler does not
        ' fail when the error came before or after the query.
        If Not rdsTemp Is Nothing AndAlso rdsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rdsTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every data column and targets the row by lWorkerMainID.
    ''' String values pass through SB_FormatSQLString before they are quoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String
        strSQL = "Update "
        strSQL = strSQL & "WMSUseWorkerMain"
        strSQL = strSQL & " Set "
        strSQL = strSQL & "WorkerMainCount=" & cWorkerMainCount & ","
        strSQL = strSQL & "DistributeType=" & lDistributeType & ","
        strSQL = strSQL & "JobUnitType=" & lJobUnitType & ","
        strSQL = strSQL & "WorkerGrpNo='" & G_objService.SB_FormatSQLString(strWorkerGrpNo) & "',"
        strSQL = strSQL & "OperateType=" & lOperateType & ","
        strSQL = strSQL & "UseWorkerMainFlowNo='" & G_objService.SB_FormatSQLString(strUseWorkerMainFlowNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written in a fixed yyyy-MM-dd HH:mm:ss text form, not in the machine's
        ' regional format.
        strSQL = strSQL & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where WorkerMainID=" & lWorkerMainID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT without a WorkerMainID column; SaveToDB gets the new key back from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String
        strSQL = "Insert Into " & "WMSUseWorkerMain ("
        strSQL = strSQL & "WorkerMainCount,"
        strSQL = strSQL & "DistributeType,"
        strSQL = strSQL & "JobUnitType,"
        strSQL = strSQL & "WorkerGrpNo,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "UseWorkerMainFlowNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & cWorkerMainCount & ","
        strSQL = strSQL & lDistributeType & ","
        strSQL = strSQL & lJobUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGrpNo) & "'" & ","
        strSQL = strSQL & lOperateType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUseWorkerMainFlowNo) & "'" & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'" & ","
        strSQL = strSQL & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its sentinel: id and type codes -1, count 0, empty strings and a
    ''' 1900-01-01 date. It also sets status to NEW, so the next save inserts.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SYS_OBJ_NEW
        lWorkerMainID = -1

        cWorkerMainCount = 0

        lDistributeType = -1

        lJobUnitType = -1

        strWorkerGrpNo = ""

        lOperateType = -1

        strUseWorkerMainFlowNo = ""

        strMakingPersonNo = ""

        dtMakingDate = CDate("1900-01-01")

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only READ becomes MODIFIED. A NEW object stays NEW through edits, so its first save is still
    ''' an INSERT, and MODIFIED and DELETED stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '         Change the object status
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_NEW
            Case SysObjStatusConstants.SYS_OBJ_MODIFIED
            Case SysObjStatusConstants.SYS_OBJ_READ
                lObjStatus = SysObjStatusConstants.SYS_OBJ_MODIFIED
            Case SysObjStatusConstants.SYS_OBJ_DELETED
        End Select
    End Sub

End Class
