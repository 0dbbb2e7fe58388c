''' <summary>
''' Represents one row of the WMSOutBox table as fields, and tracks whether the in-memory copy is
''' new, freshly read or edited, so that saving picks the right SQL. Property setters call
''' ChangeObjStatus only when a value actually changes, which moves a READ object to EDIT.
''' LoadFromDB and a successful SaveToDB leave the object READ. SaveToDB then issues an INSERT for
''' NEW, an UPDATE keyed by lOutBoxID for EDIT, and nothing for READ. Every database method goes
''' through G_objService, which SetService assigns. MakeBoxScan handles one scan: it creates the box
''' if needed, adds to its detail line and enforces the planned quantity.
''' </summary>
Public Class WMSOutBox
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state. ClearData and a successful Delete set NEW, a successful load or save sets
    ''' READ, and a changed property turns READ into EDIT. SaveToDB branches on this value.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Dim strErrorMsg As String
    ''' <summary>
    ''' Database key of the loaded row, or -1 when the object holds no saved row. LoadFromDB and
    ''' Delete use it when called without a key, and GetUpdateSQL uses it in its WHERE clause.
    ''' </summary>
    Dim lOutBoxID As Integer
    Dim lOutPreMainID As Integer
    Dim lOutMainID As Integer
    Dim strOutBoxBarCode As String
    ''' <summary>
    ''' Reset to 1900-01-01 by ClearData and written to SQL as text in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim cOutBoxPcsQty As Decimal
    Dim cOutBoxWTQty As Decimal
    Dim cOutBoxVolQty As Decimal
    Dim strOutBoxCargoNos As String
    Dim strOutBoxCargoNames As String
    Dim strOutBoxNote As String
    Dim lOutBoxOverFlag As Integer
    Dim dtOutBoxOverDate As Date
    Dim strOutBoxOverPersonNo As String
    Dim strOutBoxLocation As String
    Dim strOutBoxPalletBarCode As String


    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Keeps the service only if it reports a live connection; otherwise it returns False and
    ''' leaves the previous G_objService in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        Dim bolResult As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            bolResult = True
        Else
            bolResult = False
        End If
        SetService = bolResult
    End Function
#Region "属性"
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force a state, for example
            ' EDIT to make SaveToDB issue an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    Public Property OutBoxID() As Integer
        Get
            OutBoxID = lOutBoxID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data properties, changing the key does not call ChangeObjStatus, so a
            ' READ object whose key is reassigned still skips saving.
            lOutBoxID = Value
        End Set
    End Property
    Public Property OutPreMainID() As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' The inequality guard means that writing back an identical value leaves a READ object
            ' READ, so SaveToDB has nothing to send.
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxBarCode() As String
        Get
            OutBoxBarCode = strOutBoxBarCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing over an
            ' empty string does not mark the object edited.
            If strOutBoxBarCode <> Value Then
                strOutBoxBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property OutBoxPcsQty() As Decimal
        Get
            OutBoxPcsQty = cOutBoxPcsQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxPcsQty <> Value Then
                cOutBoxPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxWTQty() As Decimal
        Get
            OutBoxWTQty = cOutBoxWTQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxWTQty <> Value Then
                cOutBoxWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxVolQty() As Decimal
        Get
            OutBoxVolQty = cOutBoxVolQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutBoxVolQty <> Value Then
                cOutBoxVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxCargoNos() As String
        Get
            OutBoxCargoNos = strOutBoxCargoNos
        End Get
        Set(ByVal Value As String)
            If strOutBoxCargoNos <> Value Then
                strOutBoxCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxCargoNames() As String
        Get
            OutBoxCargoNames = strOutBoxCargoNames
        End Get
        Set(ByVal Value As String)
            If strOutBoxCargoNames <> Value Then
                strOutBoxCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxNote() As String
        Get
            OutBoxNote = strOutBoxNote
        End Get
        Set(ByVal Value As String)
            If strOutBoxNote <> Value Then
                strOutBoxNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxOverFlag() As Integer
        Get
            OutBoxOverFlag = lOutBoxOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOutBoxOverFlag <> Value Then
                lOutBoxOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxOverDate() As Date
        Get
            OutBoxOverDate = dtOutBoxOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOutBoxOverDate <> Value Then
                dtOutBoxOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxOverPersonNo() As String
        Get
            OutBoxOverPersonNo = strOutBoxOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOutBoxOverPersonNo <> Value Then
                strOutBoxOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxLocation() As String
        Get
            OutBoxLocation = strOutBoxLocation
        End Get
        Set(ByVal Value As String)
            If strOutBoxLocation <> Value Then
                strOutBoxLocation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutBoxPalletBarCode() As String
        Get
            OutBoxPalletBarCode = strOutBoxPalletBarCode
        End Get
        Set(ByVal Value As String)
            If strOutBoxPalletBarCode <> Value Then
                strOutBoxPalletBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Loads the row for lKey into the fields. A negative or omitted key falls back to the current
    ''' lOutBoxID; for example, LoadFromDB() on an object holding row 25 reloads 25. strErrorMsg is
    ''' appended to rather than reset, so text from earlier failures stays in front.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '函数功能：从数据库中取装箱数据
        '传入参数:lKey(装箱ID)
        '输出：逻辑型，如果成功,True;否则,False
        '2009-08-28,增加Clear data
        Dim bolResult As Boolean

        On Error GoTo l_Err
        If lKey < 0 Then
            lKey = lOutBoxID
        End If
        ' A fresh object has ID -1, so a call with no key returns here without touching the fields
        ' or the error text.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bolResult = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row matches, and that case joins the error
            ' path, which wipes the fields.
            If LoadDataFromDB(lKey) Then
                lOutBoxID = lKey
                bolResult = True
            Else
                GoTo l_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo l_Err
        End If

        ' READ is set only on success, so that later property changes flip the object to EDIT and
        ' SaveToDB updates this row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ
        LoadFromDB = bolResult
        Exit Function
l_Err:
        ' Any failure leaves a blank NEW object with ID -1 rather than partly loaded values.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record. Afterwards the fields hold that row's values,
    ''' but the ID is -1 and the state is NEW, so the next SaveToDB inserts a copy instead of
    ''' updating the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '传入参数:lKey(装箱ID)
        '输出：逻辑型，如果成功,True;否则,False
        Dim bolSuccess As Boolean

        bolSuccess = (lKey < 0)
        If bolSuccess Then lKey = lOutBoxID

        bolSuccess = (lKey < 0)
        If bolSuccess Then
            CopyFromDB = False
            Exit Function
        End If

        ' If that row is already loaded and unchanged, it switches to NEW without re-reading, and
        ' as on the reload path lOutBoxID is dropped to -1.
        bolSuccess = (lKey = lOutBoxID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ)

        If bolSuccess Then
            '已经就绪,无需下载.
            lOutBoxID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
            CopyFromDB = True
            Exit Function
        End If

        ' On failure LoadFromDB has already cleared the fields and appended its error text.
        bolSuccess = LoadFromDB(lKey)
        If bolSuccess Then
            '设置当前装箱ID无效
            lOutBoxID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Persists according to lObjStatus. NEW inserts and takes the generated key, EDIT updates the
    ''' row named by lOutBoxID, and READ returns True without any database work. Any other state,
    ''' such as LOCK, fails with an error message.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String
        On Error GoTo l_Err

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The returned value is stored even when it is not positive; in that case the
                    ' state stays NEW, so a later call attempts the insert again.
                    lOutBoxID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOutBoxID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo l_Err
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_EDIT
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo l_Err
                    End If

                ' An unchanged loaded row counts as saved.
                Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ
                    SaveToDB = True
                    ' 非锁定状态
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo l_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo l_Err
        End If
        Exit Function
l_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, falling back to the current ID. After a successful delete,
    ''' ClearData resets this object even when lKey named another row; for example, Delete(7) on an
    ''' object holding row 3 still blanks row 3's fields here.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bolResult As Boolean
        On Error GoTo l_Err

        If lKey < 0 Then
            lKey = lOutBoxID
        End If

        ' With neither a key argument nor a loaded ID, no SQL is sent.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bolResult = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From WMSOutBox Where OutBoxID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
                bolResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo l_Err
            End If
            bolResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo l_Err
        End If
        ' Runs only on the success path, so the object ends NEW with ID -1 and can be reused for
        ' an insert.
        ClearData()
        Delete = bolResult
        Exit Function
l_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

#Region " 私有函数和过程 "

    ''' <summary>
    ''' Reads the row with SELECT * and copies each column into its field: numbers through SB_MyVal,
    ''' text through SB_MyTrim and dates through DB_MyDate. Only the first row returned is used. It
    ''' does not set lObjStatus; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '函数功能:从数据库中取数放到表头
        '输入：装箱ID
        '输出：逻辑型，如果有数据，返回True；否则，返回False
        On Error GoTo l_Error
        Dim objRs As ADODB.Recordset


        objRs = G_objService.DB_ExecSelectSQL("Select * From WMSOutBox Where OutBoxID = " & lKey, False)

        ' No matching row is reported as False without adding error text, and the recordset is
        ' closed before leaving.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lOutBoxID = G_objService.SB_MyVal(objRs.Fields("OutBoxID").Value)
        lOutPreMainID = G_objService.SB_MyVal(objRs.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(objRs.Fields("OutMainID").Value)
        strOutBoxBarCode = G_objService.SB_MyTrim(objRs.Fields("OutBoxBarCode").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        cOutBoxPcsQty = G_objService.SB_MyVal(objRs.Fields("OutBoxPcsQty").Value)
        cOutBoxWTQty = G_objService.SB_MyVal(objRs.Fields("OutBoxWTQty").Value)
        cOutBoxVolQty = G_objService.SB_MyVal(objRs.Fields("OutBoxVolQty").Value)
        strOutBoxCargoNos = G_objService.SB_MyTrim(objRs.Fields("OutBoxCargoNos").Value)
        strOutBoxCargoNames = G_objService.SB_MyTrim(objRs.Fields("OutBoxCargoNames").Value)
        strOutBoxNote = G_objService.SB_MyTrim(objRs.Fields("OutBoxNote").Value)
        lOutBoxOverFlag = G_objService.SB_MyVal(objRs.Fields("OutBoxOverFlag").Value)
        dtOutBoxOverDate = G_objService.DB_MyDate(objRs.Fields("OutBoxOverDate").Value)
        strOutBoxOverPersonNo = G_objService.SB_MyTrim(objRs.Fields("OutBoxOverPersonNo").Value)
        strOutBoxLocation = G_objService.SB_MyTrim(objRs.Fields("OutBoxLocation").Value)
        strOutBoxPalletBarCode = G_objService.SB_MyTrim(objRs.Fields("OutBoxPalletBarCode").Value)
        objRs.Close()
        Exit Function
l_Error:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Closes the recordset only if it exists and is still open, since the error may have been
        ' raised before or after it was opened.
        If objRs IsNot Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes all sixteen data columns from the fields, keyed on lOutBoxID.
    ''' Text values pass through SB_FormatSQLString inside quotes, numbers are concatenated bare,
    ''' and dates are formatted to the second. It is Friend, so code in the same assembly can obtain
    ''' the statement without running it.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSOutBox Set "
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "OutBoxBarCode='" & G_objService.SB_FormatSQLString(strOutBoxBarCode) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutBoxPcsQty=" & cOutBoxPcsQty & ","
        strSQL = strSQL & "OutBoxWTQty=" & cOutBoxWTQty & ","
        strSQL = strSQL & "OutBoxVolQty=" & cOutBoxVolQty & ","
        strSQL = strSQL & "OutBoxCargoNos='" & G_objService.SB_FormatSQLString(strOutBoxCargoNos) & "',"
        strSQL = strSQL & "OutBoxCargoNames='" & G_objService.SB_FormatSQLString(strOutBoxCargoNames) & "',"
        strSQL = strSQL & "OutBoxNote='" & G_objService.SB_FormatSQLString(strOutBoxNote) & "',"
        strSQL = strSQL & "OutBoxOverFlag=" & lOutBoxOverFlag & ","
        strSQL = strSQL & "OutBoxOverDate='" & Format(dtOutBoxOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutBoxOverPersonNo='" & G_objService.SB_FormatSQLString(strOutBoxOverPersonNo) & "',"
        strSQL = strSQL & "OutBoxLocation='" & G_objService.SB_FormatSQLString(strOutBoxLocation) & "',"
        strSQL = strSQL & "OutBoxPalletBarCode='" & G_objService.SB_FormatSQLString(strOutBoxPalletBarCode) & "'"
        strSQL = strSQL & " Where OutBoxID=" & lOutBoxID
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT for the same sixteen columns. OutBoxID is left out because SaveToDB
    ''' receives the new key from DB_GetInsertID. The column list and the values list must stay in
    ''' the same order.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSOutBox ("
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutBoxBarCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutBoxPcsQty,"
        strSQL = strSQL & "OutBoxWTQty,"
        strSQL = strSQL & "OutBoxVolQty,"
        strSQL = strSQL & "OutBoxCargoNos,"
        strSQL = strSQL & "OutBoxCargoNames,"
        strSQL = strSQL & "OutBoxNote,"
        strSQL = strSQL & "OutBoxOverFlag,"
        strSQL = strSQL & "OutBoxOverDate,"
        strSQL = strSQL & "OutBoxOverPersonNo,"
        strSQL = strSQL & "OutBoxLocation,"
        strSQL = strSQL & "OutBoxPalletBarCode"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxBarCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & cOutBoxPcsQty & ","
        strSQL = strSQL & cOutBoxWTQty & ","
        strSQL = strSQL & cOutBoxVolQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxCargoNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxCargoNames) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxNote) & "',"
        strSQL = strSQL & lOutBoxOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOutBoxOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxLocation) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBoxPalletBarCode) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to its empty default: NEW state, IDs -1, quantities and flag 0, text ""
    ''' and dates 1900-01-01. LoadFromDB calls it on failure and Delete calls it on success.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
        lOutBoxID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        strOutBoxBarCode = ""
        ' The string literal is converted implicitly to a Date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        cOutBoxPcsQty = 0
        cOutBoxWTQty = 0
        cOutBoxVolQty = 0
        strOutBoxCargoNos = ""
        strOutBoxCargoNames = ""
        strOutBoxNote = ""
        lOutBoxOverFlag = 0
        dtOutBoxOverDate = "1900-01-01"
        strOutBoxOverPersonNo = ""
        strOutBoxLocation = ""
        strOutBoxPalletBarCode = ""
    End Sub

    ''' <summary>
    ''' Called from the constructor so that every new instance starts NEW with ID -1, ready for
    ''' SaveToDB to insert.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' ClearData 不能清除的数据
        ClearData()
    End Sub

    ''' <summary>
    ''' Only READ moves to EDIT. NEW stays NEW, so an unsaved object is still inserted, and EDIT
    ''' stays EDIT. LOCK is unchanged and SaveToDB rejects it in its Case Else.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_READ
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.SS_STATUS_LOCK
        End Select
    End Sub
#End Region


    '添加 20080707

    Public Function MakeBoxScan(ByVal strOutPreMainBarCode As String, ByVal strBoxBarCode As String, ByVal strMatBarCode As String, ByVal lQty As Decimal) As Boolean

        ' Records one scan of a material into a box for an outbound plan. It resolves the plan by
        ' barcode, then the plan item by material barcode, then the box and its existing detail
        ' line. It creates the box if it is absent and adds lQty to the detail after checking the
        ' plan total. It works through new WMSOutBox and WMSOutBoxDtl instances; this object's
        ' fields stay unchanged, and only strErrorMsg is replaced on failure.
        Dim CurrentOutBoxID As Integer
        Dim CurrentOutPreMainID As Integer = -1
        Dim CurrentOutPreItemID As Integer
        Dim strCargoNo As String = ""
        Dim strCargoCodeNo As String = ""
        Dim strCargoStyleNo As String = ""
        Dim strSql As String = ""
        Dim rsMat As ADODB.Recordset

        CurrentOutPreItemID = -1
        Dim oldQty As Integer = 0


        ' Only the first matching plan is used. If none matches, CurrentOutPreMainID stays -1 and
        ' the check below rejects the scan.
        strSql = "Select OutPreMainID,OutMainID From WMSOutPreMain Where OutPreBarCode='" & G_objService.SB_FormatSQLString(strOutPreMainBarCode) & "'"

        rsMat = G_objService.DB_ExecSelectSQL(strSql, False)

        If Not rsMat.EOF Then

            CurrentOutPreMainID = G_objService.SB_MyVal(rsMat.Fields("OutPreMainID").Value)

        End If

        If CurrentOutPreMainID < 1 Then
            strErrorMsg = "未找到对应出库计划!"
            Return False
        End If

        ' Joins material to plan items so that the scanned barcode must belong to an item of this
        ' plan. It also yields the cargo codes for a new detail and the planned quantity, oldQty,
        ' used as the packing limit.
        strSql = "Select OutPreItemID,MaterialNo,CargoCodeNo,CargoStyleNo,OutPreItemQty From MTMaterial,WMSOutPreItem Where MTMaterial.MaterialNo=WMSOutPreItem.OutPreItemCargoNo" & _
                 " And MaterialBarCode='" & G_objService.SB_FormatSQLString(strMatBarCode) & "' And (WMSOutPreItem.OutPreMainid=" & CurrentOutPreMainID & ")"

        rsMat = G_objService.DB_ExecSelectSQL(strSql, False)

        If Not rsMat.EOF Then

            strCargoNo = G_objService.SB_MyTrim(rsMat.Fields("MaterialNo").Value)
            strCargoCodeNo = G_objService.SB_MyTrim(rsMat.Fields("CargoCodeNo").Value)
            strCargoStyleNo = G_objService.SB_MyTrim(rsMat.Fields("CargoStyleNo").Value)
            CurrentOutPreItemID = G_objService.SB_MyVal(rsMat.Fields("OutPreItemID").Value)
            oldQty = G_objService.SB_MyVal(rsMat.Fields("OutPreItemQty").Value)
        Else

            strErrorMsg = "未找到对应商品!"
            Return False

        End If


        Dim rs As ADODB.Recordset
        Dim CurrentOutBoxDtlID As Integer

        CurrentOutBoxID = -1

        '读取箱子

        CurrentOutBoxDtlID = -1

        ' Finds the box by barcode alone, without regard to plan. If none exists, CurrentOutBoxID
        ' stays -1.
        strSql = "Select OutBoxID from WMSOutBox Where OutBoxBarCode='" & G_objService.SB_FormatSQLString(strBoxBarCode) & "'"
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rs.EOF Then

            CurrentOutBoxID = G_objService.SB_MyVal(rs.Fields("OutBoxID").Value)

        End If

        ' Detail lines are keyed by box and cargo number, so repeated scans of the same material
        ' into the same box add to one line. With a box ID of -1 this finds nothing, and a new
        ' line is created.
        strSql = "Select OutBoxDtlID from WMSOutBoxDtl Where OutBoxID=" & CurrentOutBoxID & " And OutCargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "'"

        rs = G_objService.DB_ExecSelectSQL(strSql, False)

        If Not rs.EOF Then

            CurrentOutBoxDtlID = G_objService.SB_MyVal(rs.Fields("OutBoxDtlID").Value)

        End If

        ' The new box gets only plan ID, barcode, making time and operator; other fields keep the
        ' ClearData defaults. A failed save returns False with the box's error.
        If CurrentOutBoxID < 1 Then

            Dim objOutBox As New WMSOutBox

            objOutBox.SetService(G_objService)
            objOutBox.OutPreMainID = CurrentOutPreMainID
            objOutBox.OutBoxBarCode = strBoxBarCode
            objOutBox.MakingDate = Now
            objOutBox.MakingPersonNo = G_objService.LG_GetParaStr(101) '自己

            If Not objOutBox.SaveToDB() Then
                strErrorMsg = objOutBox.ErrorMessage
                Return False
            End If

            CurrentOutBoxID = objOutBox.OutBoxID

        End If

        ' An existing line is loaded so that its current quantity and package count are added to.
        ' A new line gets the box, operator, time and the plan item it draws from.
        Dim objOutBoxDtl As New WMSOutBoxDtl

        objOutBoxDtl.SetService(G_objService)

        If CurrentOutBoxDtlID > 0 Then

            objOutBoxDtl.LoadFromDB(CurrentOutBoxDtlID)

        Else


            objOutBoxDtl.OutBoxID = CurrentOutBoxID
            objOutBoxDtl.MakingDate = Now
            objOutBoxDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)

            objOutBoxDtl.OutCargoBarCode = strMatBarCode
            objOutBoxDtl.OutCargoNo = strCargoNo
            objOutBoxDtl.OutCodeNo = strCargoCodeNo
            objOutBoxDtl.OutStyleNo = strCargoStyleNo
            objOutBoxDtl.OutPreItemID = CurrentOutPreItemID

        End If

        ' Each scan adds its quantity and one package. For example, a line at 12 pieces and 3
        ' packages, scanned with 6, becomes 18 pieces and 4 packages.
        objOutBoxDtl.OutCargoQty = objOutBoxDtl.OutCargoQty + lQty

        objOutBoxDtl.OutCargoPkgQty = objOutBoxDtl.OutCargoPkgQty + 1

        ' Checked after the increment but before any save, so a rejected quantity writes nothing
        ' for the detail. A box created above for this scan stays saved, however.
        If lQty <= 0 Then
            strErrorMsg = "请输入正确的数量！"
            Return False
        End If

        Dim OutCargoQtyCount As Integer

        ' Sums the quantity already packed for this plan item across all boxes; the current scan
        ' is not yet saved, so it is not in the sum. An aggregate without GROUP BY returns one
        ' row, so the check runs even when nothing is packed yet, with a sum of 0.
        strSql = "select  ISNULL( SUM(OutCargoQty),0) as OutCargoQtyCount from  " & _
        " WMSOutBoxDtl where  WMSOutBoxDtl.OutPreItemID='" & CurrentOutPreItemID & "'"

        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rs.EOF Then

            OutCargoQtyCount = G_objService.SB_MyVal(rs.Fields("OutCargoQtyCount").Value)

            ' For example, with 20 planned and 18 already packed, a scan of 3 gives 21 and is
            ' refused, while a scan of 2 reaches exactly 20 and is accepted.
            If OutCargoQtyCount + lQty > oldQty Then

                strErrorMsg = "打包数量不能大于出库数量！"
                Return False

            End If

        End If

        If objOutBoxDtl.SaveToDB Then

            ' After the detail is stored, the stored procedure AW_WMSOutPreItemOutQty runs for the
            ' plan item. Its result is not checked before True is returned.
            strSql = " exec dbo.AW_WMSOutPreItemOutQty '" & CurrentOutPreItemID & "'"
            G_objService.DB_ExecUpdateSQL(strSql, False)


            Return True
        Else
            Return False
        End If

    End Function

End Class
