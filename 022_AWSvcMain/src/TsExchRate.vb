''' <summary>
''' Holds one TsExchRate row, keyed by the integer ExchRateID, and keeps it in step with the
''' database through G_objService using a status field. Loads mark the object synchronized, and
''' setters that change a value mark a loaded object out of date. SaveToDB then inserts, updates or
''' does nothing. The ID is -1 while there is no row, and an insert takes the ID the database
''' returns. Before an insert, SaveToDB fills the department and base currency text from service
''' parameters. Failures return False and append text to ErrorMessage.
''' </summary>
Public Class TsExchRate
    Inherits CalvoBex.SysBaseCargo

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 marks an object with no stored row. ClearData and CopyFromDB set it, and
    ''' SaveToDB replaces it with the inserted ID.
    ''' </summary>
    Private lExchRateID As Integer
    Private dtExchDate As Date
    Private strMakingPersonNo As String
    Private lCurrInit As Integer
    Private lCurrTo As Integer
    Private cExchRate As Decimal
    Private strExchNote As String
    Private strDepartmentNo As String
    Private strBaseCurrText As String


    Public Sub New()
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '*****************************************************************************************
    '*名称：ObjStatus
    '*描述：对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '*****************************************************************************************
    '*名称：ErrorMessage
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    Public Property ExchRateID() As Integer
        Get
            Return lExchRateID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one neither compares nor calls ChangeObjStatus, so
            ' changing only the ID leaves the save action as it was. GetUpdateSQL still uses the
            ' ID in its Where clause.
            lExchRateID = Value
        End Set
    End Property


    Public Property ExchDate() As Date
        Get
            Return dtExchDate
        End Get
        Set(ByVal Value As Date)
            ' Only a different date marks a loaded object out of date, the same as the other
            ' setters.
            If dtExchDate <> Value Then
                dtExchDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CurrInit() As Integer
        Get
            Return lCurrInit
        End Get
        Set(ByVal Value As Integer)
            If lCurrInit <> Value Then
                lCurrInit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CurrTo() As Integer
        Get
            Return lCurrTo
        End Get
        Set(ByVal Value As Integer)
            If lCurrTo <> Value Then
                lCurrTo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ExchRate() As Decimal
        Get
            Return cExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cExchRate <> Value Then
                cExchRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ExchNote() As String
        Get
            Return strExchNote
        End Get
        Set(ByVal Value As String)
            If strExchNote <> Value Then
                strExchNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property BaseCurrText() As String
        Get
            Return strBaseCurrText
        End Get
        Set(ByVal Value As String)
            If strBaseCurrText <> Value Then
                strBaseCurrText = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        '要读取的关键字为空,则读取当前数据
        On Error GoTo ErrHand

        ' A negative argument, including the default -1, falls back to the current ID. If that is
        ' also negative, as on a cleared or copied object, the method returns False without
        ' touching data. ID 0 is accepted as a key.
        If lKey < 0 Then lKey = lExchRateID
        If lKey < 0 Then Return False

        LoadFromDB = False

        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' The ID is assigned only after the row is read successfully.
        If LoadDataFromDB(lKey) Then
            lExchRateID = lKey

            LoadFromDB = True
        Else
            GoTo ErrHand
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK   '完全同步

        Return LoadFromDB
' Clears all fields, setting the ID back to -1, before appending the error text.
ErrHand:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lExchRateID
        If lKey < 0 Then Return False
        ' On this path the ID becomes -1 as below. SaveToDB sets the new insert ID, and
        ' GetInsertSQL never writes it.
        If lKey = lExchRateID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK Then
            lExchRateID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
            Return True
        End If

        ' After a fresh load the ID is reset, so SaveToDB inserts a new row with an ID assigned by
        ' the database.
        If LoadFromDB(lKey) Then
            lExchRateID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrHand
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ                  '新建立的对象
                ' An empty department is filled from service parameter 100 only on insert. Updates
                ' keep whatever value is set.
                If strDepartmentNo.Length = 0 Then
                    strDepartmentNo = G_objService.LG_GetParaStr(100)
                End If
                ' Parameter 101 maps values 0 to 4 to a currency code; for example, 2 gives HKD.
                ' Any other value leaves the current BaseCurrText unchanged. These assignments
                ' bypass the setters and happen before the SQL is built, so the inserted row
                ' carries them.
                Select Case G_objService.LG_GetParaInt(101)
                    Case 0
                        strBaseCurrText = "RMB"
                    Case 1
                        strBaseCurrText = "USD"
                    Case 2
                        strBaseCurrText = "HKD"
                    Case 3
                        strBaseCurrText = "EUR"
                    Case 4
                        strBaseCurrText = "JPY"
                End Select

                strSQL = GetInsertSQL()

                ' Runs the insert and takes the new ID from the service. For example, a return of
                ' 57 stores 57 and marks the object synchronized. A result of 0 or less is treated
                ' as a failed insert, and that value stays in the ID.
                lExchRateID = G_objService.DB_GetInsertID(strSQL, False)

                If lExchRateID > 0 Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK    '完全同步
                    Return True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo ErrHand
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ                        '旧的对象
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK    '完全同步
                    Return True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo ErrHand
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK        '完全同步
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrHand
        End Select

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrHand

        If lKey < 0 Then lKey = lExchRateID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is concatenated directly without quoting.
            strSQL = "Delete From TsExchRate Where ExchRateID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete, ClearData below resets the ID to -1 and every field
                ' to its default.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHand
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ClearData()

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset

        On Error GoTo ErrHand

        ' Selects by numeric ID. An empty result closes the recordset and returns False with no
        ' message.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From TsExchRate Where ExchRateID = " & lKey, False)
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        ' Each column passes through a service conversion before it is stored: DB_MyDate for the
        ' date, SB_MyVal then CInt or CDec for numbers, and SB_MyTrim for text.
        dtExchDate = G_objService.DB_MyDate(rsTemp.Fields("ExchDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        lCurrInit = CInt(G_objService.SB_MyVal(rsTemp.Fields("CurrInit").Value))
        lCurrTo = CInt(G_objService.SB_MyVal(rsTemp.Fields("CurrTo").Value))
        cExchRate = CDec(G_objService.SB_MyVal(rsTemp.Fields("ExchRate").Value))
        strExchNote = G_objService.SB_MyTrim(rsTemp.Fields("ExchNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        strBaseCurrText = G_objService.SB_MyTrim(rsTemp.Fields("BaseCurrText").Value)
        rsTemp.Close()

        Exit Function
ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Return False

    End Function

    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update TsExchRate Set "
        ' The date is written as quoted text in year-month-day form with 24-hour time. Integer and
        ' decimal fields are concatenated unquoted, and the ID in the Where clause selects the
        ' row.
        strSQL = strSQL & "ExchDate='" & Format(dtExchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CurrInit=" & lCurrInit & ","
        strSQL = strSQL & "CurrTo=" & lCurrTo & ","
        strSQL = strSQL & "ExchRate=" & cExchRate & ","
        strSQL = strSQL & "ExchNote='" & G_objService.SB_FormatSQLString(strExchNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "BaseCurrText='" & G_objService.SB_FormatSQLString(strBaseCurrText) & "'"
        strSQL = strSQL & " Where ExchRateID=" & lExchRateID

        Return strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' ExchRateID is left out of the column list because its value comes back from
        ' DB_GetInsertID. Columns and values must stay in the same order.
        strSQL = "Insert Into TsExchRate ("
        strSQL = strSQL & "ExchDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CurrInit,"
        strSQL = strSQL & "CurrTo,"
        strSQL = strSQL & "ExchRate,"
        strSQL = strSQL & "ExchNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "BaseCurrText"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & Format(dtExchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lCurrInit & ","
        strSQL = strSQL & lCurrTo & ","
        strSQL = strSQL & cExchRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExchNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBaseCurrText) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the state to NEW_OBJ, the ID to -1, the date to a fixed value, the numbers to 0 and
    ''' the text to empty, so SaveToDB on a cleared object inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ        '新的对象

        lExchRateID = -1
        dtExchDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCurrInit = 0
        lCurrTo = 0
        cExchRate = 0
        strExchNote = ""
        strDepartmentNo = ""
        strBaseCurrText = ""

    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub


    Private Sub ChangeObjStatus()
        ' Only SYNCHRO_OK moves, changing to OUT_OF_DATE_OBJ on the first changed value. The other
        ' states already decide the save action, or stay invalid for SaveToDB.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_OBJ                  '新建立的对象
                '不需处理
            Case CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ                        '旧的对象
                '不需处理
            Case CalvoBex.SysConst.SysObjStatusConstants.SYNCHRO_OK        '完全同步
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OUT_OF_DATE_OBJ
            Case CalvoBex.SysConst.SysObjStatusConstants.NOT_LOADED_OBJ
                '不需处理
        End Select
    End Sub

End Class
