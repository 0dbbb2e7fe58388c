''' <summary>
''' Holds one row of table FinTsVoucherMain, a voucher-generation rule header keyed by
''' VoucherMainID, and turns a FinVoucher into FinVoucherFee lines using that rule's
''' FinTsVoucherItem rows. The row values live in private fields that LoadDataFromDB, GetInsertSQL,
''' GetUpdateSQL and ClearData each list in full. A status field drives persistence: ClearData sets
''' New, a successful LoadFromDB or SaveToDB sets Load, a real property change moves Load to Modify
''' through ChangeObjStatus, and SaveToDB chooses INSERT, UPDATE or nothing from that status. Every
''' database call goes through the shared G_objService, so SetService must succeed with a connected
''' service before any load, save, delete or generation. MakeToVoucher loads the voucher, finds the
''' first header matching its fin type, credit/debit type and department, and loads its items; for
''' fin type 0 it has SubMakeVoucherSSSF write the fee lines, with SubMatchTsItem choosing the item
''' for each amount.
''' </summary>
Public Class FinTsVoucherMain
    Inherits CalvoBex.SysBaseCargo
    '状态变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error handlers append ErrorToString after a newline instead of replacing the text, and no
    ''' shown method resets this field, so messages from earlier failed calls stay in front of later
    ''' ones.
    ''' </summary>
    Private strErrorMsg As String
    '
    Private lVoucherMainID As Integer
    ''' <summary>
    ''' These fields map one-to-one onto the table's non-key columns; a new column must be added to
    ''' LoadDataFromDB, GetInsertSQL, GetUpdateSQL and ClearData together, or loads, saves and
    ''' clears fall out of step.
    ''' </summary>
    Private lVoucherMainType As Integer
    Private lVoucherFinType As Integer
    Private lVCdtDbtType As Integer
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private strDepartmentNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01; both SQL builders write it as text in yyyy-MM-dd HH:mm:ss
    ''' form.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    ''' <summary>
    ''' Through SetDefaultNew and ClearData, a fresh object has ID -1 and status New, so filling its
    ''' properties and calling SaveToDB inserts a new row.
    ''' </summary>
    Public Sub New()
        '默认新建一个对象,可以直赋值,然后保存成新的对象
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service is not connected, the function returns False and leaves G_objService as it
    ''' was, so a later call can still use an earlier connected service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        '系统必须先设置Service,并打开了数据库
        If objSvc.DB_IsConnect() Then
            SetService = True
            G_objService = objSvc
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter skips ChangeObjStatus and can force any status; forcing Modify on an object makes
    ''' SaveToDB issue an UPDATE against whatever VoucherMainID currently holds.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '对象状态,当对象状态为Modify时,属性值变化后对象状态设为Midify
        '只有保存到数据库后,对象状态才会是Load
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
    ''' Holds every message appended since the object was created, one per line.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Setting the key never changes the status: on a New object the value is overwritten by the ID
    ''' the insert returns, while on a loaded or modified object it redirects the UPDATE's Where
    ''' clause to a different row.
    ''' </summary>
    Public Property VoucherMainID() As Integer
        Get
            VoucherMainID = lVoucherMainID
        End Get
        Set(ByVal Value As Integer)
            '主键不会引起状态的变化
            lVoucherMainID = Value
        End Set
    End Property
    Public Property VoucherMainType() As Integer
        Get
            VoucherMainType = lVoucherMainType
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change calls ChangeObjStatus, so assigning the value a loaded object
            ' already holds keeps status Load and SaveToDB then writes nothing.
            If lVoucherMainType <> Value Then
                lVoucherMainType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoucherFinType() As Integer
        Get
            VoucherFinType = lVoucherFinType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFinType <> Value Then
                lVoucherFinType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VCdtDbtType() As Integer
        Get
            VCdtDbtType = lVCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lVCdtDbtType <> Value Then
                lVCdtDbtType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to a field
            ' holding "" is not a change and leaves the status alone.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' A changed date or time marks the object modified, even when only the time part
            ' differs.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A key of -1 means reload this object's own ID; if that ID is also negative the function
    ''' returns its default False without touching fields, status or message. On success the object
    ''' holds the row and status Load; on a missing row, no connection or a runtime error, the L1
    ''' handler clears it back to a New object with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '如果是空对象
        On Error GoTo L1
        If lKey < 0 Then lKey = lVoucherMainID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        '设置对象状态，对象状态包括读入(Load),新建(New),更改(Modify)
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both when no row matches and when reading a column
            ' fails, and both cases take the same clearing path.
            If LoadDataFromDB(lKey) Then
                lVoucherMainID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
          '数据库未连接
            strErrorMsg = "[FinTsVoucherMain::LoadFromDB]没有数据库联结!"
            GoTo L1
        End If
        ' Status Load is set only here, after the row was read, so a partly read object never
        ' counts as loaded.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad
        Exit Function
L1:
        ' Any values the caller set before the failed load, including the ID, are lost here.
        Call ClearData()
        strErrorMsg = strErrorMsg & vbNewLine & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Leaves the object as an unsaved copy of a stored row: the values come from row lKey, the ID
    ''' becomes -1 and the status New, so SaveToDB inserts a duplicate. For example, CopyFromDB(42)
    ''' followed by SaveToDB writes row 42's values into a new row and takes its generated ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '数据对象中的所有数据都将失去,包括ID
        If lKey < 0 Then lKey = lVoucherMainID
        ' With no usable key the object is left exactly as it was.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lVoucherMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad Then
            '装入自己,只是ID置为-1 
            lVoucherMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNew
            ' When the key is this object's own loaded ID, nothing is read and the ID becomes -1 as
            ' after a reload. SaveToDB inserts a new row because the status is New, and takes the new
            ' ID.
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Reached only after LoadFromDB has filled the fields from row lKey; when that load
            ' fails, LoadFromDB has already cleared the object, so the False branch still ends
            ' with a New object at ID -1.
            lVoucherMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNew
            CopyFromDB = True
        Else
            '装入错误,作为新建对象
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Status New inserts, Modify updates by VoucherMainID, Load writes nothing and returns True,
    ''' and any other status fails. On every failure the status is left unchanged, so the same call
    ''' can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNew
                    '新的对象
                    strSQL = GetInsertSQL()
                    ' The ID is taken straight from the insert result; a value of 0 or less counts
                    ' as failure and stays in the field while the status remains New.
                    lVoucherMainID = G_objService.DB_GetInsertID(strSQL)
                    If lVoucherMainID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "[FinTsVoucherMain::SaveToDB]新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatModify
                    '已经修改过的旧对象
                    strSQL = GetUpdateSQL()
                    ' After a successful update the status returns to Load, so a second SaveToDB
                    ' without further edits issues no SQL.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "[FinTsVoucherMain::SaveToDB]更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad
                    '装入时没有修改的,应不需要保存的旧对象
                    SaveToDB = True
                Case Else
                    strErrorMsg = "[FinTsVoucherMain::SaveToDB]当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            '数据库未连接
            strErrorMsg = "[FinTsVoucherMain::SaveToDB]没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & vbNewLine & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row with the given key, or this object's own ID when none is passed. Only when
    ''' the deleted key equals this object's ID is the object cleared; deleting 9 from an object
    ''' loaded as 7 leaves it intact, while deleting 7 leaves it New with ID -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lVoucherMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "[FinTsVoucherMain::Delete]请输入编号!"
            Exit Function
        Else
            Delete = False
        End If
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so it is concatenated into the SQL unquoted.
            strSQL = "Delete From FinTsVoucherMain Where VoucherMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                Delete = True
            Else
                strErrorMsg = "[FinTsVoucherMain::Delete]删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            '数据库未连接
            strErrorMsg = "[FinTsVoucherMain::Delete]没有数据库联结!"
            GoTo L1
        End If
        '如果是删除自己本身，删除后则清空自己
        If lKey = lVoucherMainID Then Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & vbNewLine & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row straight into the fields without going through the property setters, so the
    ''' status is not touched here and LoadFromDB sets it afterwards. SB_MyVal, SB_MyTrim and
    ''' DB_MyDate convert each recordset value before it is stored.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset, strSQL As String
        strSQL = "Select * From FinTsVoucherMain Where VoucherMainID = " & CStr(lKey)
        rsData = G_objService.DB_ExecSelectSQL(strSQL)
        ' An empty recordset starts at EOF, which means no row has this key.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            ' The result is set to True before the columns are copied; if a column read then
            ' raises an error, the L0 handler turns it back to False, with some fields already
            ' overwritten.
            LoadDataFromDB = True
        End If
        lVoucherMainID = G_objService.SB_MyVal(rsData("VoucherMainID").Value)
        lVoucherMainType = G_objService.SB_MyVal(rsData("VoucherMainType").Value)
        lVoucherFinType = G_objService.SB_MyVal(rsData("VoucherFinType").Value)
        lVCdtDbtType = G_objService.SB_MyVal(rsData("VCdtDbtType").Value)
        lAirSeaType = G_objService.SB_MyVal(rsData("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsData("ImExType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData("MakingPersonNo").Value)
        rsData.Close()
        Exit Function
L0:
        '其它的是非预知的错误
        strErrorMsg = strErrorMsg & vbNewLine & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Writes all nine non-key columns whatever changed. For example, VoucherMainType 1 and
    ''' DepartmentNo D01 on ID 7 give an SQL string starting "VoucherMainType=1," that contains
    ''' "DepartmentNo='D01'," and ends " Where VoucherMainID=7".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update FinTsVoucherMain Set "
        strSQL = strSQL & "VoucherMainType=" & lVoucherMainType & ","
        strSQL = strSQL & "VoucherFinType=" & lVoucherFinType & ","
        strSQL = strSQL & "VCdtDbtType=" & lVCdtDbtType & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        ' Text values go through SB_FormatSQLString before being wrapped in single quotes, while
        ' the integer type codes are written without quotes.
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & " Where VoucherMainID=" & lVoucherMainID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' VoucherMainID is left out so the database assigns it and DB_GetInsertID can return it; the
    ''' column list and the value list must stay in the same order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into FinTsVoucherMain ("
        strSQL = strSQL & "VoucherMainType,"
        strSQL = strSQL & "VoucherFinType,"
        strSQL = strSQL & "VCdtDbtType,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lVoucherMainType & ","
        strSQL = strSQL & lVoucherFinType & ","
        strSQL = strSQL & lVCdtDbtType & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field and sets status New with ID -1, which CopyFromDB, LoadFromDB's failure
    ''' path and Delete all rely on to mark the object as not stored.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清空数据,初始化数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNew
        lVoucherMainID = -1
        lVoucherMainType = 0
        lVoucherFinType = 0
        lVCdtDbtType = 0
        lAirSeaType = 0
        lImExType = 0
        strDepartmentNo = ""
        strSectionNo = ""
        ' The string literal is converted implicitly to a Date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""

    End Sub
    ''' <summary>
    ''' Called from the constructor, so any default set here applies to every newly created object.
    ''' </summary>
    Private Sub SetDefaultNew()
        '默认新建一个对象,可以直赋值,然后保存成新的对象，默认值可以改这里
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Load moves to Modify. A New object stays New, so edits before its first save still end
    ''' in an INSERT, and Modify and Delete stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatDelete
        End Select
    End Sub
    ''' <summary>
    ''' lMainKey is the FinVoucher ID to turn into fee lines; this object's own fields are not used.
    ''' The function returns False with a message when the voucher cannot be loaded or no rule
    ''' header matches it; otherwise it returns True once the generation routine has been called,
    ''' whatever that routine returns.
    ''' </summary>
    Public Function MakeToVoucher(ByVal lMainKey As Integer) As Boolean
        Dim rsData As ADODB.Recordset, strSQL As String, oItems As System.Collections.ArrayList
        Dim oData As FinVoucher, oTsItem As FinTsVoucherItem
        oItems = New System.Collections.ArrayList
        oData = New FinVoucher
        Call oData.SetService(G_objService)
        If oData.LoadFromDB(lMainKey) Then
            ' The rule header is chosen by the voucher's VoucherFinType, VCdtDbtType and
            ' DepartmentNo, and the first returned row is used when several match.
            strSQL = "Select VoucherMainID From FinTsVoucherMain Where VoucherFinType=" & oData.VoucherFinType & " And VCdtDbtType=" & _
                     oData.VCdtDbtType & " And DepartmentNo='" & G_objService.SB_FormatSQLString(oData.DepartmentNo) & "'"
            rsData = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsData.EOF Then
                '加载详细银行交易凭证预类型信息
                strSQL = "Select VoucherItemID From FinTsVoucherItem Where VoucherMainID=" & rsData("VoucherMainID").Value
                rsData = G_objService.DB_ExecSelectSQL(strSQL)
                Do While Not rsData.EOF
                    oTsItem = New FinTsVoucherItem
                    Call oTsItem.SetService(G_objService)
                    ' Items that fail to load are skipped, so positions in oItems do not follow
                    ' the recordset's row order.
                    If oTsItem.LoadFromDB(rsData("VoucherItemID").Value) Then
                        oItems.Add(oTsItem)
                    End If
                    rsData.MoveNext()
                Loop
                ' A fin type of 0 selects SubMakeVoucherSSSF and any other value selects
                ' SubMakeVoucherYSYF.
                If oData.VoucherFinType = 0 Then
                    '生成收付凭证
                    Call SubMakeVoucherSSSF(oData, oItems)
                Else
                    '生成预收预付凭证
                    Call SubMakeVoucherYSYF(lMainKey, oItems)
                End If
            Else
                '数据错误
                strErrorMsg = "未找到匹配的凭证生成规则，请检查!"
                MakeToVoucher = False
                ' Jumping to L0 skips the True assignment, so the function returns the False set
                ' just before.
                GoTo L0
            End If
        Else
            strErrorMsg = "装载凭证信息错误!"
            MakeToVoucher = False
            GoTo L0
        End If
        MakeToVoucher = True
L0:
    End Function
    ''' <summary>
    ''' Writes FinVoucherFee rows for one voucher. If VInitFeeAmount is positive, a home-currency
    ''' line uses the item with calculation type 0. Each write-off log row tied to the voucher is
    ''' then matched to a type 10 item, saved at once, and to a type 11 item, summed per item and
    ''' saved once after the loop. Last, a type 12 item gets a line for any difference between the
    ''' voucher's credit and payment amounts.
    ''' </summary>
    Private Function SubMakeVoucherSSSF(ByVal oVoucher As FinVoucher, ByVal oTsItems As System.Collections.ArrayList) As Boolean
        Dim rsSvcServer As ADODB.Recordset, strSQL As String, oFeeItem As FinVoucherFee, oArrFeeItems As ArrayList, lIdx As Integer, oTsItem As FinTsVoucherItem
        Dim oScriptCtrl As Fennoza.SysScript.SysScript
        ' One script object is created here and reused for every item whose fee type comes from a
        ' script.
        oScriptCtrl = New Fennoza.SysScript.SysScript(True)

        oArrFeeItems = New ArrayList

        '生成本位币信息
        oFeeItem = New FinVoucherFee
        Call oFeeItem.SetService(G_objService)
        Dim oSvcSvr As SvcAccount
        oSvcSvr = New SvcAccount
        Call oSvcSvr.SetService(G_objService)
        If oVoucher.VInitFeeAmount > 0 Then
            '生成本位币收支
            lIdx = SubMatchTsItem(oTsItems, 0, -1, -1, oVoucher.VInitCurrType, oVoucher.VCdtDbtType, -1)
            If lIdx >= 0 Then
                oTsItem = oTsItems(lIdx)
                Call oFeeItem.ClearData()
                oFeeItem.VoucherID = oVoucher.VoucherID
                oFeeItem.MakingDate = Now()
                oFeeItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFeeItem.LatestDate = Now()
                oFeeItem.LatestPersonNo = G_objService.LG_GetParaStr(101)
                oFeeItem.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oVoucher.VoucherBankNo, oVoucher.VCdtDbtType)
                oFeeItem.FeeAmount = VoucherFormatMoney(oVoucher.VInitFeeAmount)
                oFeeItem.CurrencyType = oVoucher.VInitCurrType
                oFeeItem.CreditDebitType = oVoucher.VCdtDbtType
                oFeeItem.VouExchRate = oVoucher.USDExchangRate
                oFeeItem.VouFeeCurrType = 0
                ' The voucher-currency amount is FeeAmount times the voucher's USD exchange rate;
                ' for example 100 at rate 6.5 gives 650. The debit or credit field then gets that
                ' amount scaled by ItemDisRate, so a rate of 0.5 puts 325 on the side chosen by
                ' the item's ItemCdtDbtType.
                oFeeItem.VouFeeAmount = VoucherFormatMoney(oFeeItem.FeeAmount * oFeeItem.VouExchRate)
                If oTsItem.ItemCdtDbtType = 0 Then
                    oFeeItem.VouDebitFee = VoucherFormatMoney(oFeeItem.FeeAmount * oFeeItem.VouExchRate * oTsItem.ItemDisRate)
                Else
                    oFeeItem.VouCreditFee = VoucherFormatMoney(oFeeItem.FeeAmount * oFeeItem.VouExchRate * oTsItem.ItemDisRate)
                End If
                ' A fixed fee-type code on the item wins; the script runs only when the code is
                ' empty, and when both are empty FinFeeTypeNo keeps the value it had after
                ' ClearData.
                If oTsItem.ItemFeeTypeNo.Length > 0 Then
                    oFeeItem.FinFeeTypeNo = oTsItem.ItemFeeTypeNo
                ElseIf oTsItem.ItemFeeTypeScript.Length > 0 Then
                    ' At this point oSvcSvr has not been loaded from any account, so the script
                    ' receives the SvcAccount as freshly created.
                    oFeeItem.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScriptCtrl, oTsItem.ItemFeeTypeScript, oSvcSvr, oVoucher)
                End If
                oFeeItem.FeeNote = ""
                Call oFeeItem.SaveToDB()
            End If
        End If

        If oVoucher.VBankFeeAmount > 0 Then
            '生成银行费用收支
            lIdx = SubMatchTsItem(oTsItems, 1, -1, -1, oVoucher.VBankFeeCurrType, oVoucher.VCdtDbtType, -1)
            If lIdx >= 0 Then
            End If
        End If

        If oVoucher.PrePayAmount > 0 Then
            '生成银行费用支出
            lIdx = SubMatchTsItem(oTsItems, 2, -1, -1, oVoucher.VInitCurrType, oVoucher.VCdtDbtType, -1)
            If lIdx >= 0 Then
            End If
        End If

        '生成服务的销帐
         strSQL = "Select SvcAccount.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SysAccOverLog.AccOverLogID,SvcAccount.AccountID,SvcAccount.AccountObjectNo,SvcAccount.AccountCode,SvcAccount.TaxRate,AccountObject.SubtractName,"
         strSQL = strSQL & "SvcAccount.InvoiceType,SysAccOverLog.ExchAmount,SysAccOverLog.FinAmount,SysAccOverLog.OverExchRate,SysAccOverLog.InitExchRate,SysAccOverLog.PayAmount,SysAccOverLog.OverFee,SvcAccount.CurrencyType,SvcAccount.CreditDebitType,SvcAccount.AccExchRate,SysAccOverLog.OverFee,SysAccOverLog.OverInvoCode,SysAccOverLog.PayCurrencyType,"
         strSQL = strSQL & "SvcAccount.TotalFeeAmount,SvcAccount.AccountType,AccountObject.ObjectNameC,SysAccOverLog.MakingDate,SysAccOverLog.OverPayType,SysAccOverLog.OverNote"
         ' The *= operator is the legacy SQL Server left outer join, so write-off rows whose
         ' account has no MTObject entry are still returned.
         strSQL = strSQL & " From SysAccOverLog,SvcAccount,MTObject As AccountObject,SvcOrderBill Where  SvcAccount.AccountObjectNo *= AccountObject.ObjectNo And SysAccOverLog.AccountID=SvcAccount.AccountID"
         strSQL = strSQL & " and  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID"
         strSQL = strSQL & " And (SysAccOverLog.VoucherID=" & oVoucher.VoucherID & ")"
        rsSvcServer = G_objService.DB_ExecSelectSQL(strSQL)
        If rsSvcServer.EOF = False Then
            Do While Not rsSvcServer.EOF
                ' Each write-off row is matched with its own account type, invoice type, currency,
                ' credit/debit direction and tax rate against items of calculation type 10.
                lIdx = SubMatchTsItem(oTsItems, 10, G_objService.SB_MyVal(rsSvcServer("AccountType").Value), G_objService.SB_MyVal(rsSvcServer("InvoiceType").Value), G_objService.SB_MyVal(rsSvcServer("CurrencyType").Value), G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value), CSng(G_objService.SB_MyVal(rsSvcServer("TaxRate").Value)))
                If lIdx >= 0 Then
                    '生成金额部分
                    oTsItem = oTsItems(lIdx)
                    oFeeItem = New FinVoucherFee
                    Call oFeeItem.SetService(G_objService)
                    oFeeItem.VoucherID = oVoucher.VoucherID
                    oFeeItem.OrderBillID = G_objService.SB_MyTrim(rsSvcServer("OrderBillID").Value)
                    oFeeItem.AccOverLogID = G_objService.SB_MyVal(rsSvcServer("AccOverLogID").Value)
                    oFeeItem.MakingDate = Now()
                    oFeeItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oFeeItem.LatestDate = Now()
                    oFeeItem.LatestPersonNo = G_objService.LG_GetParaStr(101)
                    oFeeItem.FeeObjectNo = G_objService.SB_MyTrim(rsSvcServer("AccountObjectNo").Value)
                    oFeeItem.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oFeeItem.FeeObjectNo, G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value))
                    oFeeItem.FeeOjbectName = G_objService.SB_MyTrim(rsSvcServer("SubtractName").Value)
                    oFeeItem.RefCode = G_objService.SB_MyTrim(rsSvcServer("OrderBillCode").Value)
                    oFeeItem.FentryCode = G_objService.SB_MyTrim(rsSvcServer("DRCode").Value)
                    oFeeItem.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsSvcServer("OverFee").Value))
                    oFeeItem.CurrencyType = G_objService.SB_MyVal(rsSvcServer("CurrencyType").Value)
                    ' The exchange rate is looked up for the row's currency with an extra filter
                    ' that keeps only rates dated on or before the voucher date.
                    oFeeItem.VouExchRate = G_objService.SV_GetDefTsExchRate(oFeeItem.CurrencyType, 0, " And ExchDate<='" & Format(oVoucher.VoucherDate, "yyyy-MM-dd") & "'")
                    oFeeItem.VouFeeCurrType = G_objService.SB_MyVal(rsSvcServer("PayCurrencyType").Value)
                    oFeeItem.VouFeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsSvcServer("PayAmount").Value))
                    oFeeItem.CreditDebitType = G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value)
                        '取法规允许的费用类型代码
                    If oTsItem.ItemFeeTypeNo.Length > 0 Then
                            oFeeItem.FinFeeTypeNo = oTsItem.ItemFeeTypeNo
                        ElseIf oTsItem.ItemFeeTypeScript.Length > 0 Then
                            ' The account of this write-off row is loaded only when a script is
                            ' needed, so the script can read that row's account through oSvcSvr.
                            Call oSvcSvr.LoadFromDB(G_objService.SB_MyVal(rsSvcServer("AccountID").Value))
                        oFeeItem.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScriptCtrl, oTsItem.ItemFeeTypeScript, oSvcSvr, oVoucher)
                        End If
                    ' The note is the fee object's maintained name followed by a space and the
                    ' order bill code.
                    oFeeItem.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.FinFeeObjectCode, oFeeItem.FeeObjectNo) & " " & oFeeItem.RefCode
                    oFeeItem.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.FinFeeTypeCode, oFeeItem.FinFeeTypeNo)
                    Call oFeeItem.SaveToDB()
                End If

                '生成机票
                lIdx = SubMatchTsItem(oTsItems, 11, G_objService.SB_MyVal(rsSvcServer("AccountType").Value), G_objService.SB_MyVal(rsSvcServer("InvoiceType").Value), G_objService.SB_MyVal(rsSvcServer("CurrencyType").Value), G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value), CSng(G_objService.SB_MyVal(rsSvcServer("TaxRate").Value)))
                If lIdx >= 0 Then
                    '需要生成机票
                    oTsItem = oTsItems(lIdx)
                    oFeeItem = New FinVoucherFee
                    Call oFeeItem.SetService(G_objService)
                    oFeeItem.VoucherID = oVoucher.VoucherID
                    oFeeItem.OrderBillID = G_objService.SB_MyTrim(rsSvcServer("OrderBillID").Value)
                    oFeeItem.AccOverLogID = G_objService.SB_MyVal(rsSvcServer("AccOverLogID").Value)
                    oFeeItem.MakingDate = Now()
                    oFeeItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oFeeItem.LatestDate = Now()
                    oFeeItem.LatestPersonNo = G_objService.LG_GetParaStr(101)
                    oFeeItem.FeeObjectNo = G_objService.SB_MyTrim(rsSvcServer("AccountObjectNo").Value)
                    oFeeItem.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oFeeItem.FeeObjectNo, G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value))
                    oFeeItem.FeeOjbectName = G_objService.SB_MyTrim(rsSvcServer("SubtractName").Value)
                    oFeeItem.RefCode = G_objService.SB_MyTrim(rsSvcServer("OrderBillCode").Value)
                    oFeeItem.FentryCode = G_objService.SB_MyTrim(rsSvcServer("DRCode").Value)
                    oFeeItem.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsSvcServer("OverFee").Value))
                    oFeeItem.CurrencyType = G_objService.SB_MyVal(rsSvcServer("CurrencyType").Value)
                    oFeeItem.VouExchRate = G_objService.SV_GetDefTsExchRate(oFeeItem.CurrencyType, 0, " And ExchDate<='" & Format(oVoucher.VoucherDate, "yyyy-MM-dd") & "'")
                    oFeeItem.VouFeeCurrType = G_objService.SB_MyVal(rsSvcServer("PayCurrencyType").Value)
                    oFeeItem.VouFeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsSvcServer("PayAmount").Value))
                    oFeeItem.CreditDebitType = G_objService.SB_MyVal(rsSvcServer("CreditDebitType").Value)
                        '取法规允许的费用类型代码
                        If oTsItem.ItemFeeTypeNo.Length > 0 Then
                            oFeeItem.FinFeeTypeNo = oTsItem.ItemFeeTypeNo
                        ElseIf oTsItem.ItemFeeTypeScript.Length > 0 Then
                            Call oSvcSvr.LoadFromDB(G_objService.SB_MyVal(rsSvcServer("AccountID").Value))
                            oFeeItem.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScriptCtrl, oTsItem.ItemFeeTypeScript, oSvcSvr, oVoucher)
                        End If
                    oFeeItem.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.FinFeeObjectCode, oFeeItem.FeeObjectNo) & " " & oFeeItem.RefCode
                    oFeeItem.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.FinFeeTypeCode, oFeeItem.FinFeeTypeNo)
                    oArrFeeItems.Add(oFeeItem)
                    ' Amounts add onto the item's running total. For example, rows with OverFee 30
                    ' and 20 on the same item give TotalFeeAmount 50 and TotalCount 2, and ArrIdx
                    ' ends on the fee built from the second row.
                    oTsItem.TotalFeeAmount = oTsItem.TotalFeeAmount + VoucherFormatMoney(G_objService.SB_MyVal(rsSvcServer("OverFee").Value))
                    oTsItem.TotalCount = oTsItem.TotalCount + 1
                    oTsItem.ArrIdx = oArrFeeItems.Count - 1
                End If

                rsSvcServer.MoveNext()
            Loop
            '保存机票收支
            For lIdx = 0 To oTsItems.Count - 1
                oTsItem = oTsItems(lIdx)
                ' Only type 11 items that collected a positive total produce a saved line.
                If oTsItem.ItemCacuType = 11 And oTsItem.TotalFeeAmount > 0 Then
                    If oTsItem.TotalCount > 1 Then
                    End If
                    ' The saved fee is the one ArrIdx points to, the last row matched to this
                    ' item, with FeeAmount replaced by the summed total; fees built from earlier
                    ' rows for the same item are not saved.
                    oFeeItem = oArrFeeItems(oTsItem.ArrIdx)
                    oFeeItem.FeeAmount = oTsItem.TotalFeeAmount
                    Call oFeeItem.SaveToDB()
                End If
            Next lIdx

            '生成折扣部分
            lIdx = SubMatchTsItem(oTsItems, 12, -1, -1, 0, -1, -1)
            ' The discount item is matched on calculation type 12 and currency 0 alone, every
            ' other criterion passed as -1.
            If lIdx >= 0 Then
                oTsItem = oTsItems(lIdx)
                ' The voucher is read again so the payment amounts used below are the stored
                ' values rather than those held since MakeToVoucher loaded it.
                If oVoucher.LoadFromDB(oVoucher.VoucherID) Then
                    ' With VPayMakeCreditAmount 1000 and VPayMakeAmount 990 the difference is 10;
                    ' a debit-side item records 10, while a credit-side item records 990 minus
                    ' 1000, which is -10.
                    If (oVoucher.VPayMakeCreditAmount - oVoucher.VPayMakeAmount) <> 0 Then
                        Call oFeeItem.ClearData()
                        oFeeItem.VoucherID = oVoucher.VoucherID
                        oFeeItem.MakingDate = Now()
                        oFeeItem.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        oFeeItem.LatestDate = Now()
                        oFeeItem.LatestPersonNo = G_objService.LG_GetParaStr(101)
                        If oTsItem.ItemCdtDbtType = 0 Then
                            oFeeItem.VouDebitFee = VoucherFormatMoney(oVoucher.VPayMakeCreditAmount - oVoucher.VPayMakeAmount)
                        Else
                            oFeeItem.VouCreditFee = VoucherFormatMoney(oVoucher.VPayMakeAmount - oVoucher.VPayMakeCreditAmount)
                        End If
                        If oTsItem.ItemFeeTypeNo.Length > 0 Then
                            oFeeItem.FinFeeTypeNo = oTsItem.ItemFeeTypeNo
                        ElseIf oTsItem.ItemFeeTypeScript.Length > 0 Then
                            oFeeItem.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScriptCtrl, oTsItem.ItemFeeTypeScript, oSvcSvr, oVoucher)
                        End If
                        Call oFeeItem.SaveToDB()
                    End If
                End If
            End If
        Else
            ' Reached when the voucher has no write-off rows; any home-currency line written above
            ' has already been saved.
            strErrorMsg = "未找到此凭证下的销账记录，请检查!"
            SubMakeVoucherSSSF = False
        End If
    End Function
    Private Function SubMakeVoucherYSYF(ByVal lVoucherID As Integer, ByVal oTsItems As System.Collections.ArrayList) As Boolean

    End Function

    '匹配事务项目
    Private Function SubMatchTsItem(ByVal oTsItems As System.Collections.ArrayList, ByVal lMatchType As Integer, ByVal lAccountType As Integer, _
                                    ByVal lInvoiceType As Integer, ByVal lCurrencyType As Integer, ByVal lCrediDebitType As Integer, ByVal sTaxRate As Single) As Integer
        ' Returns the index of the first item whose ItemCacuType equals lMatchType and whose tax
        ' rate, account type, prepay flag, currency and credit/debit type agree with the
        ' arguments, or -1 when none does. A -1 on either side of a criterion skips that test: an
        ' item with currency -1 matches any currency, and a call passing currency -1 matches any
        ' item. Because the first match wins, item order decides between overlapping rules.
        Dim lIdx As Integer, oTsItem As FinTsVoucherItem, bMatch As Boolean
        For lIdx = 0 To oTsItems.Count - 1
            oTsItem = oTsItems(lIdx)
            '匹配类型的匹配
            If oTsItem.ItemCacuType = lMatchType Then
                '匹配税率
                bMatch = True
                ' Tax rates are Single values compared for exact equality, so an item's 0.06
                ' matches only a row whose rate converts to the same Single.
                If (oTsItem.ItemTaxRate <> -1) And (sTaxRate <> -1) Then
                    If oTsItem.ItemTaxRate <> sTaxRate Then bMatch = False
                End If
                '匹配帐类
                If (oTsItem.ItemAccType <> -1) And (lAccountType <> -1) Then
                    If oTsItem.ItemAccType <> lAccountType Then bMatch = False
                End If
                '匹配发票类型
                If (oTsItem.ItemPrepayFlag <> -1) And (lInvoiceType <> -1) Then
                    ' The row's invoice type is compared against the item's ItemPrepayFlag.
                    If oTsItem.ItemPrepayFlag <> lInvoiceType Then bMatch = False
                End If
                '匹配币种
                If (oTsItem.ItemCurrency <> -1) And (lCurrencyType <> -1) Then
                    If oTsItem.ItemCurrency <> lCurrencyType Then bMatch = False
                End If
                '匹配借贷方向
                If (oTsItem.ItemCdtDbtType <> -1) And (lCrediDebitType <> -1) Then
                    If oTsItem.ItemCdtDbtType <> lCrediDebitType Then bMatch = False
                End If
                If bMatch = True Then
                    SubMatchTsItem = lIdx
                    Exit Function
                End If
            End If
        Next lIdx
        SubMatchTsItem = -1
    End Function
    ''' <summary>
    ''' Runs a fee-type script with the account and the voucher as inputs and returns the trimmed
    ''' first result. A script that reports failure gives "", and an exception is written through
    ''' Sys_WriteDebug and also gives "", so callers never see an error from here.
    ''' </summary>
    Private Function SubGetScriptFinFeeTypeNo(ByVal oScript As Fennoza.SysScript.SysScript, ByVal strScript As String, ByVal oAccount As SvcAccount, ByVal oVoucher As FinVoucher) As String
        '获取法规允许的类别
        oScript.SourceCode = strScript
        ' VB bounds are inclusive, so these untyped arrays hold 11 input slots and 4 result slots;
        ' only input slots 0 and 1 are filled.
        Dim oVariables(10), oResults(3)
        oVariables(0) = oAccount
        oVariables(1) = oVoucher
        Try
            ' The service object is passed to the script along with both arrays, and results come
            ' back in oResults.
            If oScript.Running(G_objService, oVariables, oResults) Then
                SubGetScriptFinFeeTypeNo = G_objService.SB_MyTrim(oResults(0))
            Else
                SubGetScriptFinFeeTypeNo = ""
            End If
        Catch excp As Exception
            G_objService.Sys_WriteDebug("SubGetScriptFinFeeTypeNo", excp.Message)
            SubGetScriptFinFeeTypeNo = ""
        End Try

    End Function

    ''' <summary>
    ''' Returns strNote as passed in; the account and voucher arguments do not change the result.
    ''' </summary>
    Private Function SubCvtFinItemNote(ByVal strNote As String, ByVal oAccount As SvcAccount, ByVal oVoucher As FinVoucher) As String
        '获取转化后的摘要
        Dim strTemp As String
        strTemp = strNote

        SubCvtFinItemNote = strTemp
    End Function
End Class
