' Maps one row of the MTDepartment table onto private fields and keeps an edit status (New, Clean,
' Dirty, Searching) that decides what SaveToDB writes. Every database method reads G_objService,
' which SetService assigns only when the passed service reports a connection. LoadFromDB and
' CopyFromDB fill the fields through LoadDataFromDB and mark the object Clean or New. Property
' setters move a Clean object to Dirty through ChangeObjStatus. SaveToDB then inserts or updates
' with SQL text built in GetInsertSQL or GetUpdateSQL, and Delete removes the row and resets the
' object. Failures do not throw to the caller: methods return False and leave text in
' ErrorMessage.
Imports CalvoBex

Public Class MTDepartment
    Inherits SysBaseCargo

#Region " Class Member Declarations "

    ''' <summary>
    ''' Edit status that selects the SaveToDB branch. LoadFromDB and a successful save set it Clean,
    ''' ClearData sets it New, setters only turn Clean into Dirty, and the ObjStatus property can
    ''' set any value directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text read through ErrorMessage. Known failures assign a message, and the error-label
    ''' paths append ErrorToString(). Nothing in this class empties it after a success, so it is
    ''' meaningful only after a method has returned False.
    ''' </summary>
    Private strErrorMsg As String
    Private strDepartmentNo As String
    Private strDepartmentNameC As String
    Private strRemberCode As String
    Private strDepartmentNameE As String
    ''' <summary>
    ''' ValidFlag and DeleteFlag both start at 1 after ClearData. They are written to the table as
    ''' unquoted integers.
    ''' </summary>
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strLocatePortNo As String
    Private strCompanyNo As String
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strUSDBankName As String
    Private strUSDBankCode As String
    Private strRMBBankName As String
    Private strRMBBankCode As String
    Private strStandarCode As String
    Private lBaseCurrType As Integer
    Private strClassNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' Starts at 1900-01-01 after ClearData. SaveToDB replaces it with Now only on insert, and only
    ''' when MakingPersonNo is empty.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strCertText As String
    Private strDepWareHouseNo As String

#End Region

#Region "Class Constructor and Destructor"

    ''' <summary>
    ''' Starts every instance as a blank New record, so SaveToDB on a fresh object inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Keeps a reference to the service only when it reports a live connection. On False the
    ''' previous G_objService, if any, stays in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The setter writes the status directly, bypassing ChangeObjStatus, so a caller can force any
    ''' state, including Searching, which SaveToDB rejects.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            Me.lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' This setter does not call ChangeObjStatus. Assigning a new key to a Clean object therefore
    ''' leaves SaveToDB with nothing to write, and on a Dirty object the update's Where clause
    ''' targets the new key.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            Return Me.strDepartmentNo
        End Get
        Set(ByVal Value As String)
            Me.strDepartmentNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Like every setter below, it returns early when the value is unchanged. Reassigning the same
    ''' text to a Clean object keeps it Clean, and SaveToDB skips the database.
    ''' </summary>
    Public Property DepartmentNameC() As String
        Get
            Return Me.strDepartmentNameC
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNameC = Value Then Exit Property
            Me.strDepartmentNameC = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return Me.strRemberCode
        End Get
        Set(ByVal Value As String)
            If Me.strRemberCode = Value Then Exit Property
            Me.strRemberCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNameE() As String
        Get
            Return Me.strDepartmentNameE
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNameE = Value Then Exit Property
            Me.strDepartmentNameE = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag = Value Then Exit Property
            Me.lValidFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            Return Me.lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lDeleteFlag = Value Then Exit Property
            Me.lDeleteFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LocatePortNo() As String
        Get
            Return Me.strLocatePortNo
        End Get
        Set(ByVal Value As String)
            If Me.strLocatePortNo = Value Then Exit Property
            Me.strLocatePortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CompanyNo() As String
        Get
            Return Me.strCompanyNo
        End Get
        Set(ByVal Value As String)
            If Me.strCompanyNo = Value Then Exit Property
            Me.strCompanyNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Return Me.strNote
        End Get
        Set(ByVal Value As String)
            If Me.strNote = Value Then Exit Property
            Me.strNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return Me.lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If Me.lSubLevel = Value Then Exit Property
            Me.lSubLevel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return Me.strFatherNo
        End Get
        Set(ByVal Value As String)
            If Me.strFatherNo = Value Then Exit Property
            Me.strFatherNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property USDBankName() As String
        Get
            Return Me.strUSDBankName
        End Get
        Set(ByVal Value As String)
            If Me.strUSDBankName = Value Then Exit Property
            Me.strUSDBankName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property USDBankCode() As String
        Get
            Return Me.strUSDBankCode
        End Get
        Set(ByVal Value As String)
            If Me.strUSDBankCode = Value Then Exit Property
            Me.strUSDBankCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RMBBankName() As String
        Get
            Return Me.strRMBBankName
        End Get
        Set(ByVal Value As String)
            If Me.strRMBBankName = Value Then Exit Property
            Me.strRMBBankName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RMBBankCode() As String
        Get
            Return Me.strRMBBankCode
        End Get
        Set(ByVal Value As String)
            If Me.strRMBBankCode = Value Then Exit Property
            Me.strRMBBankCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return Me.strStandarCode
        End Get
        Set(ByVal Value As String)
            If Me.strStandarCode = Value Then Exit Property
            Me.strStandarCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BaseCurrType() As Integer
        Get
            Return Me.lBaseCurrType
        End Get
        Set(ByVal Value As Integer)
            If Me.lBaseCurrType = Value Then Exit Property
            Me.lBaseCurrType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return Me.strClassNo
        End Get
        Set(ByVal Value As String)
            If Me.strClassNo = Value Then Exit Property
            Me.strClassNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return Me.strSectionNo
        End Get
        Set(ByVal Value As String)
            If Me.strSectionNo = Value Then Exit Property
            Me.strSectionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Date values are compared as whole date-times, so a change of only seconds still marks a
    ''' Clean object Dirty.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate = Value Then Exit Property
            Me.dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Me.strMakingPersonNo = Value Then Exit Property
            Me.strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CertText() As String
        Get
            Return Me.strCertText
        End Get
        Set(ByVal Value As String)
            If Me.strCertText = Value Then Exit Property
            Me.strCertText = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DepWareHouseNo() As String
        Get
            Return Me.strDepWareHouseNo
        End Get
        Set(ByVal Value As String)
            If Me.strDepWareHouseNo = Value Then Exit Property
            Me.strDepWareHouseNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

#End Region

#Region "Public Methods, These are Db Related Function"

    ''' <summary>
    ''' An empty key falls back to the current DepartmentNo. If that is empty too, the function
    ''' exits returning False (the Boolean default) without touching fields or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        If strKey = "" Then strKey = Me.strDepartmentNo
        If strKey = "" Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            'Load From DB
            If LoadDataFromDB(strKey) = False Then GoTo L1
            ' LoadDataFromDB never reads the DepartmentNo column, so the key is stored exactly as
            ' the caller passed it.
            Me.strDepartmentNo = strKey
            LoadFromDB = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marks the object Clean so that later setter calls make it Dirty and SaveToDB issues an
        ' update rather than an insert.
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjClean
        Exit Function
L1:
        ' A failed load wipes the whole object, including the key and any unsaved edits, and
        ' leaves it New.
        Call ClearData()
        Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns an existing row into a template for a new record by setting status New, so the next
    ''' SaveToDB inserts. When the key matches the already loaded Clean record, it reuses the fields
    ''' without a database read. The key stays the same: copying "005" and then saving finds "005"
    ''' in CheckKeyExist and fails. Setting DepartmentNo to "" first makes SaveToDB allocate a fresh
    ''' key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then
            strKey = Me.strDepartmentNo
        End If

        If strKey = "" Then
            CopyFromDB = False
            Exit Function
        End If

        ' VB And evaluates both operands. The shortcut applies only to a Clean object; Dirty or
        ' New objects are always reloaded, and their edits are lost.
        If strKey = Me.strDepartmentNo And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjClean Then
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
            CopyFromDB = True
        Else
            CopyFromDB = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Chooses the database action from the status. New allocates a key if none is set, rejects an
    ''' existing key, fills defaults and inserts. Dirty updates every column by key. Clean returns
    ''' True without touching the database. Any other status, such as Searching, fails with a
    ''' message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bolRes As Boolean
        Dim strSql As String
        On Error GoTo L2

        If G_objService.DB_IsConnect = True Then

            Select Case Me.lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
                    If Me.strDepartmentNo.Length = 0 Then
                        ' With an empty key the service supplies the next index. The table and
                        ' column names come from MT_GetMaintainFieldName entries 0 and 1 for
                        ' maDepartment, and "001" is passed as the last argument.
                        Me.strDepartmentNo = G_objService.SB_GetNextIndex( _
                                            G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.maDepartment, 0), _
                                            G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.maDepartment, 1), _
                                            "", "001")
                    End If

                    ' Returns before building SQL, so the status stays New and the caller can
                    ' change the key and call SaveToDB again. This message gets no ErrorToString()
                    ' suffix because it does not pass through L2.
                    If Me.CheckKeyExist(Me.strDepartmentNo) Then
                        bolRes = False
                        Me.strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return bolRes
                    End If

                    ' Defaults come from service parameters 106 and 101. They are written to the
                    ' fields directly, so the status is not affected and the values stay on the
                    ' object after the insert.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    If strMakingPersonNo.Length = 0 Then
                        strMakingPersonNo = G_objService.LG_GetParaStr(101)
                        ' The timestamp is set only together with the default maker. A record
                        ' whose MakingPersonNo is already filled, for example one copied through
                        ' CopyFromDB, keeps its existing MakingDate.
                        dtMakingDate = Now
                    End If

                    strSql = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        ' After a successful insert the object is Clean, so further edits produce
                        ' an update of the same key.
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjClean
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjDirty
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjClean
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing has changed since the load or the last save, so success is reported
                ' without a round trip.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjClean

                    SaveToDB = True
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If


        Exit Function
L2:
        Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for the given key, or for the current DepartmentNo when none is given, and
    ''' then clears this object even if the deleted key differs from the one it holds. An empty key
    ''' fails with a message before any database call.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim bolRes As Boolean
        Dim strSql As String = ""

        On Error GoTo L1
        If strKey.Length = 0 Then strKey = Me.strDepartmentNo
        If strKey.Length = 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The key "001" is refused before any SQL is built.
        If strKey.ToLower = "001" Then
            Me.strErrorMsg = "总公司为系统账号不能删除!"
            Return False
        End If

        bolRes = False
        If G_objService.DB_IsConnect = True Then
            strSql = strSql & "Delete MTDepartment Where DepartmentNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' ClearData below also sets New, so the object ends as a blank record ready for
                ' insert.
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
                bolRes = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bolRes = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Call ClearData()
        Delete = bolRes
        Exit Function
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields. A missing row returns False with no message of its
    ''' own, so LoadFromDB's error text then gets only the ErrorToString() suffix. CInt throws when
    ''' a stored value exceeds the Integer range; that error reaches L0 and returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset

        ' Starts as True; the missing-row branch and the L0 handler are the only places that turn
        ' it False.
        LoadDataFromDB = True

        rs = G_objService.DB_ExecSelectSQL("Select * From MTDepartment Where DepartmentNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rs.EOF Then
            rs.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' Each text column passes through SB_MyTrim, numeric columns through SB_MyVal then CInt,
        ' and the date through DB_MyDate before being stored.
        strDepartmentNameC = G_objService.SB_MyTrim(rs.Fields("DepartmentNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        strDepartmentNameE = G_objService.SB_MyTrim(rs.Fields("DepartmentNameE").Value)
        lValidFlag = CInt(G_objService.SB_MyVal(rs.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value))
        strLocatePortNo = G_objService.SB_MyTrim(rs.Fields("LocatePortNo").Value)
        strCompanyNo = G_objService.SB_MyTrim(rs.Fields("CompanyNo").Value)
        strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
        lSubLevel = CInt(G_objService.SB_MyVal(rs.Fields("SubLevel").Value))
        strFatherNo = G_objService.SB_MyTrim(rs.Fields("FatherNo").Value)
        strUSDBankName = G_objService.SB_MyTrim(rs.Fields("USDBankName").Value)
        strUSDBankCode = G_objService.SB_MyTrim(rs.Fields("USDBankCode").Value)
        strRMBBankName = G_objService.SB_MyTrim(rs.Fields("RMBBankName").Value)
        strRMBBankCode = G_objService.SB_MyTrim(rs.Fields("RMBBankCode").Value)
        strStandarCode = G_objService.SB_MyTrim(rs.Fields("StandarCode").Value)
        lBaseCurrType = CInt(G_objService.SB_MyVal(rs.Fields("BaseCurrType").Value))
        strClassNo = G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rs.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        strCertText = G_objService.SB_MyTrim(rs.Fields("CertText").Value)
        strDepWareHouseNo = G_objService.SB_MyTrim(rs.Fields("DepWareHouseNo").Value)
        rs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' rs is Nothing when the select itself failed, and may already be closed, so it is closed
        ' only when open.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one Update that rewrites every column except DepartmentNo, keyed by the current
    ''' DepartmentNo. Text values pass through SB_FormatSQLString inside single quotes, integers are
    ''' concatenated bare (ValidFlag 1 gives "ValidFlag=1,"), and the date is formatted as
    ''' yyyy-MM-dd HH:mm:ss with a 24-hour clock.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        strSql = "Update MTDepartment Set "
        strSql = strSql & "DepartmentNameC='" & G_objService.SB_FormatSQLString(strDepartmentNameC) & "',"
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "DepartmentNameE='" & G_objService.SB_FormatSQLString(strDepartmentNameE) & "',"
        strSql = strSql & "ValidFlag=" & lValidFlag & ","
        strSql = strSql & "DeleteFlag=" & lDeleteFlag & ","
        strSql = strSql & "LocatePortNo='" & G_objService.SB_FormatSQLString(strLocatePortNo) & "',"
        strSql = strSql & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "SubLevel=" & lSubLevel & ","
        strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "USDBankName='" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSql = strSql & "USDBankCode='" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSql = strSql & "RMBBankName='" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSql = strSql & "RMBBankCode='" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "BaseCurrType=" & lBaseCurrType & ","
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "CertText='" & G_objService.SB_FormatSQLString(strCertText) & "',"
        ' The last assignment has no trailing comma, so a new column must be added before this
        ' line, with a comma.
        strSql = strSql & "DepWareHouseNo='" & G_objService.SB_FormatSQLString(strDepWareHouseNo) & "'"

        ' The key is not uppercased here, unlike in GetInsertSQL, so an update targets the key
        ' exactly as held by the object.
        strSql = strSql & " Where DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the Insert with the column names and values in two parallel lists whose order must
    ''' match position by position. ClassNo comes before BaseCurrType in both lists, unlike the
    ''' field order, so any new column must be added at the same position in both lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        strSql = "Insert Into MTDepartment ("
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "DepartmentNameC,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "DepartmentNameE,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "DeleteFlag,"
        strSql = strSql & "LocatePortNo,"
        strSql = strSql & "CompanyNo,"
        strSql = strSql & "Note,"
        strSql = strSql & "SubLevel,"
        strSql = strSql & "FatherNo,"
        strSql = strSql & "USDBankName,"
        strSql = strSql & "USDBankCode,"
        strSql = strSql & "RMBBankName,"
        strSql = strSql & "RMBBankCode,"
        strSql = strSql & "StandarCode,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "BaseCurrType,"
        strSql = strSql & "SectionNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "CertText,"
        strSql = strSql & "DepWareHouseNo"

        strSql = strSql & ") Values("
        ' The key is uppercased only in the inserted row. The object keeps the case it had, so a
        ' key "ab" is stored as "AB" while DepartmentNo still reads "ab".
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(UCase(strDepartmentNo)) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNameE) & "',"
        strSql = strSql & lValidFlag & ","
        strSql = strSql & lDeleteFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocatePortNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & lSubLevel & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' Bare integer, matching the BaseCurrType column name listed after ClassNo above.
        strSql = strSql & lBaseCurrType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCertText) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepWareHouseNo) & "'"
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Resets every field to its blank default and the status to New. It leaves the error text and
    ''' G_objService untouched. It is public so a caller can start a new record on the same
    ''' instance.
    ''' </summary>
    Public Sub ClearData()
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjNew

        Me.strDepartmentNo = ""
        Me.strDepartmentNameC = ""
        Me.strRemberCode = ""
        Me.strDepartmentNameE = ""
        Me.lValidFlag = 1
        Me.lDeleteFlag = 1
        Me.strLocatePortNo = ""
        Me.strCompanyNo = ""
        Me.strNote = ""
        Me.lSubLevel = 0
        Me.strFatherNo = ""
        Me.strUSDBankName = ""
        Me.strUSDBankCode = ""
        Me.strRMBBankName = ""
        Me.strRMBBankCode = ""
        Me.strStandarCode = ""
        Me.lBaseCurrType = 0
        Me.strClassNo = ""
        Me.strSectionNo = ""
        Me.dtMakingDate = CDate("1900-01-01")
        Me.strMakingPersonNo = ""
        Me.strCertText = ""
        Me.strDepWareHouseNo = ""
    End Sub
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Used by the constructor so a new instance has the same defaults as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' The only transition made here is Clean to Dirty. A New object stays New, so its edits go
    ''' into the insert, and a Searching object stays Searching.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjSearching
                'object can not be changed when status is searching
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjClean
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjDirty
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjDirty
                'don't make change when current object is dirty
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjNew
                'don't make change when current object is new
        End Select
    End Sub

    ''' <summary>
    ''' True when any row carries this key. It has no error handler of its own; since it is called
    ''' only from SaveToDB, a failure here lands in SaveToDB's L2 handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rs As ADODB.Recordset

        rs = G_objService.DB_ExecSelectSQL("Select DepartmentNo From MTDepartment Where DepartmentNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rs.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rs.Close()
    End Function

#End Region

End Class
