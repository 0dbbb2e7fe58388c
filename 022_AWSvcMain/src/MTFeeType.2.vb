''' <summary>
''' Holds one row of the MTFeeType table in memory and tracks whether it is new, modified or
''' unchanged, so that SaveToDB knows whether to insert, update or do nothing. Every property setter
''' except FeeTypeNo calls ChangeObjStatus when its value really changes, which turns a Normal
''' object into a Modified one. LoadFromDB fills the fields through LoadDataFromDB and marks the
''' object Normal. ClearData resets every field to its default and marks it New; the constructor, a
''' failed load and a successful Delete all end there. All database work goes through G_objService,
''' which must hold a connected service (SetService stores one). Failures return False and leave
''' their text in ErrorMessage.
''' </summary>
Public Class MTFeeType
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modified updates, Normal writes nothing, and Deleted or any
    ''' other value is reported as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' No shown method clears this. Failures that pass through an error label append ErrorToString
    ''' to it, so it can still hold text from an earlier failure, while the direct messages replace
    ''' it.
    ''' </summary>
    Private strErrorMsg As String
    '-------------------------------------------------------------------

    Private strFeeTypeNo As String
    Private strFeeTypeNameC As String
    Private strRemberCode As String
    Private strFeeTypeNameE As String
    ''' <summary>
    ''' ClearData sets this to 1, so a fresh object is created valid.
    ''' </summary>
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strCdtUSDCode As String
    Private strCdtRMBCode As String
    Private strCdtHKDCode As String
    Private strDbtRMBCode As String
    Private strDbtUSDCode As String
    Private strDbtHKDCode As String
    Private strStandarCode As String
    ''' <summary>
    ''' ClearData sets this to 1, and CheckDataValid raises any value of zero or less back to 1
    ''' before each insert or update.
    ''' </summary>
    Private cTaxAmount As Decimal
    Private lDefCurrType As Integer
    Private lDefAccType As Integer
    Private lDefCdtDbt As Integer
    Private lDefUnitType As Integer
    Private strSectionNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, which is also the earliest date the MakingDate setter
    ''' accepts.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String
    Private lBizType As Integer
    Private lUseType As Integer

    ''' <summary>
    ''' 类的构造方法
    ''' </summary>
    ''' <remarks>初始化变量</remarks>
    Public Sub New()
        '--- 初始化变量
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a live connection; otherwise the previous
    ''' G_objService is kept and False tells the caller nothing changed.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 返回或设置对象的状态
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Setting ObjStatus directly bypasses ChangeObjStatus, so a caller can force the
            ' choice SaveToDB makes; for example, setting Normal makes the next save write
            ' nothing.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' 返回最后的错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one neither compares nor calls ChangeObjStatus, so changing
    ''' only the key leaves a Normal object Normal; an update built later targets whatever key is
    ''' held here at that time.
    ''' </summary>
    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            strFeeTypeNo = Value
        End Set
    End Property

    Public Property FeeTypeNameC() As String
        Get
            Return strFeeTypeNameC
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the object; assigning the value it already holds leaves a
            ' Normal object Normal, so SaveToDB issues no SQL.
            If strFeeTypeNameC <> Value Then
                strFeeTypeNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNameE() As String
        Get
            Return strFeeTypeNameE
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNameE <> Value Then
                strFeeTypeNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CdtUSDCode() As String
        Get
            Return strCdtUSDCode
        End Get
        Set(ByVal Value As String)
            If strCdtUSDCode <> Value Then
                strCdtUSDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CdtRMBCode() As String
        Get
            Return strCdtRMBCode
        End Get
        Set(ByVal Value As String)
            If strCdtRMBCode <> Value Then
                strCdtRMBCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CdtHKDCode() As String
        Get
            Return strCdtHKDCode
        End Get
        Set(ByVal Value As String)
            If strCdtHKDCode <> Value Then
                strCdtHKDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DbtRMBCode() As String
        Get
            Return strDbtRMBCode
        End Get
        Set(ByVal Value As String)
            If strDbtRMBCode <> Value Then
                strDbtRMBCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DbtUSDCode() As String
        Get
            Return strDbtUSDCode
        End Get
        Set(ByVal Value As String)
            If strDbtUSDCode <> Value Then
                strDbtUSDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DbtHKDCode() As String
        Get
            Return strDbtHKDCode
        End Get
        Set(ByVal Value As String)
            If strDbtHKDCode <> Value Then
                strDbtHKDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values of zero or less are accepted here but become 1 when the object is saved, because of
    ''' CheckDataValid.
    ''' </summary>
    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefCurrType() As Integer
        Get
            Return lDefCurrType
        End Get
        Set(ByVal Value As Integer)
            If lDefCurrType <> Value Then
                lDefCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefAccType() As Integer
        Get
            Return lDefAccType
        End Get
        Set(ByVal Value As Integer)
            If lDefAccType <> Value Then
                lDefAccType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefCdtDbt() As Integer
        Get
            Return lDefCdtDbt
        End Get
        Set(ByVal Value As Integer)
            If lDefCdtDbt <> Value Then
                lDefCdtDbt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefUnitType() As Integer
        Get
            Return lDefUnitType
        End Get
        Set(ByVal Value As Integer)
            If lDefUnitType <> Value Then
                lDefUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Dates before 1900 are ignored without any error: setting 1899-12-31 leaves both
                ' the field and the object status unchanged, and so does a Date left at its
                ' default of year 1.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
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

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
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

    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BizType() As Integer
        Get
            Return lBizType
        End Get
        Set(ByVal Value As Integer)
            If lBizType <> Value Then
                lBizType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseType() As Integer
        Get
            Return lUseType
        End Get
        Set(ByVal Value As Integer)
            If lUseType <> Value Then
                lUseType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 从数据库中加载数据
    ''' </summary>
    ''' <remarks>
    '''     把对象状态设为正常
    ''' </remarks>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error, including one raised inside G_objService, jumps to L1, which clears
        ' the object and returns False.
        On Error GoTo L1
        '--- 得到要加载的Key
        If strKey = "" Then
            strKey = strFeeTypeNo
        End If
        If strKey = "" Then
            Return False
        End If
        LoadFromDB = False
        '--- 加载，并在成功时，设置Key
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False when no row matches; the jump to L1 then clears the
            ' object, so it never keeps the previous record's fields after a failed load.
            If LoadDataFromDB(strKey) Then
                strFeeTypeNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '--- 把状态设为正常
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal
        Exit Function
L1:
        '--- 清除旧的数据
        ClearData()
        strErrorMsg += ErrorToString()
        Return False
    End Function

    '------------------------------------------------------------------------------------

    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '--- 得到要加载的Key
        If strKey = "" Then
            ' Same key fallback as LoadFromDB: an empty argument means the current FeeTypeNo, and
            ' two empty keys return False.
            strKey = strFeeTypeNo
        End If
        If strKey = "" Then
            Return False
        End If
        ' When the requested key is the record already loaded and unchanged, the in-memory fields
        ' are reused without reading the database again. A Modified object is reloaded instead,
        ' which discards its unsaved edits.
        If strKey = strFeeTypeNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal Then
            '--- 把状态设为新增
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
            Return True
        Else
            '--- 从数据库中加载
            If LoadFromDB(strKey) Then
                '--- 把状态设为新增
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                Return True
            Else
                ' LoadFromDB has already cleared the object and filled ErrorMessage on this path.
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' 把数据保存到数据库中
    ''' </summary>
    ''' <remarks>根据不同的对象状态，执行新增、更新</remarks>
    Public Function SaveToDB() As Boolean
        ' Runtime errors in any branch, including from CheckKeyExist, which has no handler of its
        ' own, land in L1 and make the method return False.
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                    ' An empty key is filled from SB_GetNextIndex before the existence check, so a
                    ' generated number is checked against the table as well; the generated key
                    ' stays in FeeTypeNo even if the insert fails.
                    If strFeeTypeNo.Length = 0 Then
                        strFeeTypeNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.sysMaintainTypeAndNumber, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.sysMaintainTypeAndNumber, 1), "", "001")
                    End If
                    ' This return skips L1, so ErrorMessage is replaced rather than appended, and
                    ' the status stays New.
                    If CheckKeyExist(strFeeTypeNo) Then
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False
                    End If
                    ' An empty ClassNo is filled from LG_GetParaStr before the insert; the update
                    ' path does not do this.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    ' CheckDataValid runs before the SQL is built, so the corrected tax amount is
                    ' both kept in the field and written to the row.
                    CheckDataValid()
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful write the object is Normal, so calling SaveToDB again
                        ' returns True without running any SQL until a setter changes a value.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusModified
                    ' The update rewrites every column from the current fields, not only the ones
                    ' that changed.
                    CheckDataValid()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal
                    ' Nothing has changed since the last load or save, so the save counts as
                    ' successful.
                    Return True
                Case Else
                    ' Reached for Deleted or any status value this method does not handle.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 删除数据库记录
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1
        ' An empty argument means the record currently held, with the same fallback used by
        ' LoadFromDB.
        If strKey.Length = 0 Then
            strKey = strFeeTypeNo
        End If
        ' This early exit replaces ErrorMessage rather than appending to it, and leaves the fields
        ' untouched.
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The key passes through SB_FormatSQLString before it is placed between quotes, as in
            ' every statement this class builds.
            strSQL += "Delete MTFeeType Where FeeTypeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status becomes New, and ClearData below resets it to New again while
                ' blanking the fields, so the object is ready for a fresh record.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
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
        '--- 删除成功,则清除旧的数据
        ClearData()
        Exit Function
L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row for strKey and copies each column into its field through the SB_MyTrim,
    ''' SB_MyVal and DB_MyDate helpers; only the first row of the result is used.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim objRec As ADODB.Recordset
        ' Select * is read by column name below, so changing the table's column order does not
        ' affect the mapping.
        objRec = G_objService.DB_ExecSelectSQL("Select * From MTFeeType Where FeeTypeNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' No matching row means False with no error text added; LoadFromDB then clears the object.
        If objRec.EOF Then
            objRec.Close()
            Return False
        End If
        ' The return value is set to True before the fields are filled, so the Exit Function at
        ' the end returns True, while an error partway through jumps to L0 and returns False.
        LoadDataFromDB = True
        ' The key is taken from the argument rather than from the row, so the field matches
        ' exactly what the caller asked for.
        strFeeTypeNo = strKey
        strFeeTypeNameC = G_objService.SB_MyTrim(objRec.Fields("FeeTypeNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(objRec.Fields("RemberCode").Value)
        strFeeTypeNameE = G_objService.SB_MyTrim(objRec.Fields("FeeTypeNameE").Value)
        lValidFlag = G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRec.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(objRec.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(objRec.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(objRec.Fields("FatherNo").Value)
        strCdtUSDCode = G_objService.SB_MyTrim(objRec.Fields("CdtUSDCode").Value)
        strCdtRMBCode = G_objService.SB_MyTrim(objRec.Fields("CdtRMBCode").Value)
        strCdtHKDCode = G_objService.SB_MyTrim(objRec.Fields("CdtHKDCode").Value)
        strDbtRMBCode = G_objService.SB_MyTrim(objRec.Fields("DbtRMBCode").Value)
        strDbtUSDCode = G_objService.SB_MyTrim(objRec.Fields("DbtUSDCode").Value)
        strDbtHKDCode = G_objService.SB_MyTrim(objRec.Fields("DbtHKDCode").Value)
        strStandarCode = G_objService.SB_MyTrim(objRec.Fields("StandarCode").Value)
        cTaxAmount = G_objService.SB_MyVal(objRec.Fields("TaxAmount").Value)
        lDefCurrType = G_objService.SB_MyVal(objRec.Fields("DefCurrType").Value)
        lDefAccType = G_objService.SB_MyVal(objRec.Fields("DefAccType").Value)
        lDefCdtDbt = G_objService.SB_MyVal(objRec.Fields("DefCdtDbt").Value)
        lDefUnitType = G_objService.SB_MyVal(objRec.Fields("DefUnitType").Value)
        strSectionNo = G_objService.SB_MyTrim(objRec.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        ' The date goes through DB_MyDate rather than the MakingDate setter, so the year check in
        ' the setter is not applied to loaded values.
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRec.Fields("ClassNo").Value)
        lBizType = G_objService.SB_MyVal(objRec.Fields("BizType").Value)
        ' Fields are assigned directly rather than through the properties, so loading never
        ' triggers ChangeObjStatus.
        lUseType = G_objService.SB_MyVal(objRec.Fields("UseType").Value)
        objRec.Close()
        Exit Function
L0:
        ' The recordset is closed only if it exists and is still open, because the error may have
        ' come from DB_ExecSelectSQL itself, leaving objRec as Nothing.
        If Not objRec Is Nothing AndAlso objRec.State = ADODB.ObjectStateEnum.adStateOpen Then objRec.Close()
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 获取要更新数据库的SQL
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' Builds one Update statement that rewrites every column except FeeTypeNo. String fields
        ' go through SB_FormatSQLString inside single quotes, and numbers are concatenated as bare
        ' literals.
        GetUpdateSQL = "Update MTFeeType Set "
        GetUpdateSQL += "FeeTypeNameC='" & G_objService.SB_FormatSQLString(strFeeTypeNameC) & "',"
        GetUpdateSQL += "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetUpdateSQL += "FeeTypeNameE='" & G_objService.SB_FormatSQLString(strFeeTypeNameE) & "',"
        GetUpdateSQL += "ValidFlag=" & lValidFlag & ","
        GetUpdateSQL += "DeleteFlag=" & lDeleteFlag & ","
        GetUpdateSQL += "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetUpdateSQL += "SubLevel=" & lSubLevel & ","
        GetUpdateSQL += "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        GetUpdateSQL += "CdtUSDCode='" & G_objService.SB_FormatSQLString(strCdtUSDCode) & "',"
        GetUpdateSQL += "CdtRMBCode='" & G_objService.SB_FormatSQLString(strCdtRMBCode) & "',"
        GetUpdateSQL += "CdtHKDCode='" & G_objService.SB_FormatSQLString(strCdtHKDCode) & "',"
        GetUpdateSQL += "DbtRMBCode='" & G_objService.SB_FormatSQLString(strDbtRMBCode) & "',"
        GetUpdateSQL += "DbtUSDCode='" & G_objService.SB_FormatSQLString(strDbtUSDCode) & "',"
        GetUpdateSQL += "DbtHKDCode='" & G_objService.SB_FormatSQLString(strDbtHKDCode) & "',"
        GetUpdateSQL += "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        GetUpdateSQL += "TaxAmount=" & cTaxAmount & ","
        GetUpdateSQL += "DefCurrType=" & lDefCurrType & ","
        GetUpdateSQL += "DefAccType=" & lDefAccType & ","
        GetUpdateSQL += "DefCdtDbt=" & lDefCdtDbt & ","
        GetUpdateSQL += "DefUnitType=" & lDefUnitType & ","
        GetUpdateSQL += "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        GetUpdateSQL += "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetUpdateSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL += "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' The date is written as text; the default from ClearData, for example, becomes
        ' '1900-01-01 00:00:00'.
        GetUpdateSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL += "BizType=" & lBizType & ","
        GetUpdateSQL += "UseType=" & lUseType & ""
        ' The row updated is the one whose key currently sits in strFeeTypeNo, not necessarily the
        ' key the object was loaded with.
        GetUpdateSQL += " Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
    End Function

    ''' <summary>
    ''' 获取要插入数据库的SQL
    ''' </summary>
    Private Function GetInsertSQL() As String
        ' The column list and the Values list must stay in the same order, position by position;
        ' ClassNo comes before MakingPersonNo in both lists here.
        GetInsertSQL = "Insert Into MTFeeType ("
        GetInsertSQL += "FeeTypeNo,"
        GetInsertSQL += "FeeTypeNameC,"
        GetInsertSQL += "RemberCode,"
        GetInsertSQL += "FeeTypeNameE,"
        GetInsertSQL += "ValidFlag,"
        GetInsertSQL += "DeleteFlag,"
        GetInsertSQL += "Note,"
        GetInsertSQL += "SubLevel,"
        GetInsertSQL += "FatherNo,"
        GetInsertSQL += "CdtUSDCode,"
        GetInsertSQL += "CdtRMBCode,"
        GetInsertSQL += "CdtHKDCode,"
        GetInsertSQL += "DbtRMBCode,"
        GetInsertSQL += "DbtUSDCode,"
        GetInsertSQL += "DbtHKDCode,"
        GetInsertSQL += "StandarCode,"
        GetInsertSQL += "TaxAmount,"
        GetInsertSQL += "DefCurrType,"
        GetInsertSQL += "DefAccType,"
        GetInsertSQL += "DefCdtDbt,"
        GetInsertSQL += "DefUnitType,"
        GetInsertSQL += "SectionNo,"
        GetInsertSQL += "DepartmentNo,"
        GetInsertSQL += "MakingDate,"
        GetInsertSQL += "ClassNo,"
        GetInsertSQL += "MakingPersonNo,"
        GetInsertSQL += "BizType,"
        GetInsertSQL += "UseType"
        GetInsertSQL += ") Values("
        ' The values start with the key, which SaveToDB has already filled and checked for
        ' duplicates before this SQL is built.
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strFeeTypeNameC) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strFeeTypeNameE) & "',"
        GetInsertSQL += "" & lValidFlag & ","
        GetInsertSQL += "" & lDeleteFlag & ","
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetInsertSQL += "" & lSubLevel & ","
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strCdtUSDCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strCdtRMBCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strCdtHKDCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strDbtRMBCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strDbtUSDCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strDbtHKDCode) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        GetInsertSQL += "" & cTaxAmount & ","
        GetInsertSQL += "" & lDefCurrType & ","
        GetInsertSQL += "" & lDefAccType & ","
        GetInsertSQL += "" & lDefCdtDbt & ","
        GetInsertSQL += "" & lDefUnitType & ","
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetInsertSQL += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        GetInsertSQL += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL += "" & lBizType & ","
        GetInsertSQL += "" & lUseType & ""
        GetInsertSQL += ")"
    End Function
    ''' <summary>
    ''' 清除所有数据
    ''' </summary>
    Public Sub ClearData()
        ' Resets the object to a blank new record: status New, so the next SaveToDB inserts, with
        ' ValidFlag and TaxAmount set to 1 and every other number set to 0.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
        strFeeTypeNo = ""
        strFeeTypeNameC = ""
        strRemberCode = ""
        strFeeTypeNameE = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strCdtUSDCode = ""
        strCdtRMBCode = ""
        strCdtHKDCode = ""
        strDbtRMBCode = ""
        strDbtUSDCode = ""
        strDbtHKDCode = ""
        strStandarCode = ""
        cTaxAmount = 1
        lDefCurrType = 0
        lDefAccType = 0
        lDefCdtDbt = 0
        lDefUnitType = 0
        strSectionNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        ' 1900-01-01 is the lowest date the MakingDate setter would accept, so the default stays
        ' within the range callers can set.
        dtMakingDate = CDate("1900-01-01")
        strClassNo = ""
        lBizType = 0
        lUseType = 0
    End Sub

    ''' <summary>
    ''' 新建对象时，设置对象的缺省值
    ''' </summary>
    ''' <remarks>
    '''     在创建类时, 也会调用该方法来缺省化类中的变量
    ''' </remarks>
    Private Sub SetDefaultNew()
        ' Defaults for a new object are exactly those of ClearData, so the constructor and
        ' ClearData always leave the object in the same state.
        ClearData()
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 根据类的状态来切换状态
    ''' </summary>
    ''' <remarks>
    '''     如果该值为零 ，则不会对对象改变状态产生任何作用
    ''' </remarks>
    Private Sub ChangeObjStatus()
        ' Only Normal moves to Modified. New stays New, so the pending insert simply includes the
        ' change; Modified stays Modified; and Deleted is left alone, which makes SaveToDB report
        ' a status error.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew '--- 新加入
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusModified    '--- 已改变
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNormal  '--- 普通的状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDeleted '--- 被删除
        End Select
    End Sub

    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 检查某一费用类别的关键字是否存在
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        ' Returns True if any row already has this key. There is no error handler here, so a
        ' database failure rises into the caller's On Error handling, which in SaveToDB is L1.
        Dim objRec As ADODB.Recordset
        objRec = G_objService.DB_ExecSelectSQL("Select FeeTypeNo From MTFeeType Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If objRec.EOF Then
            objRec.Close()
            Return False
        Else
            objRec.Close()
            Return True
        End If
    End Function
    '------------------------------------------------------------------------------------
    ''' <summary>
    ''' 检查数据的有效性
    ''' </summary>
    ''' <remarks>税额不大于零时设为1</remarks>
    Private Sub CheckDataValid()
        ' For example, 0 or -5 becomes 1, while 0.5 is kept as it is.
        If cTaxAmount <= 0 Then
            cTaxAmount = 1
        End If
    End Sub
    '------------------------------------------------------------------------------------

End Class
