' Maps one row of the CRMContact table onto an object with one private field and one property per
' column, plus a status that drives how it is saved. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object normal. The property setters move a normal object to
' changed. SaveToDB then picks GetInsertSQL or GetUpdateSQL from that status. Every database
' method goes through G_objService, so SetService, or some other assignment of that field, must
' come first. Errors are gathered in ErrorMessage rather than thrown, and CopyFromDB, Delete and
' makeCRMContactNo cover copying, removal and key generation.
Imports CalvoBex.SysConst
Imports CalvoBex.SysServer

''' <summary>
''' Each persisted column has a matching field below, and GetInsertSQL, GetUpdateSQL, LoadDataFromDB
''' and ClearData each list all of them, so adding a column means touching all four.
''' </summary>
Public Class CRMContact
    Inherits CalvoBex.SysBaseCargo

#Region "定义变量"
    ''' <summary>
    ''' Holds lOSNew, lOSNormal, lOSChanged or lOSDeleted; SaveToDB reads it to choose between
    ''' insert, update, no-op or error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row; also the WHERE value for update, delete and load.
    ''' </summary>
    Private strCRMContactNo As String
    Private strContactsRemberCode As String
    Private lValidFlag As Int32
    Private strContactsNameC As String
    Private strContactsNameE As String
    Private strCRMBasesNo As String
    Private strTel As String
    Private strFax As String
    Private strMobile As String
    Private strEmail As String
    Private strQQ As String
    Private strDepartmentNo As String
    Private strPosition As String
    Private lMainContactType As Int32
    Private lSex As Int32
    Private dtBrithday As DateTime
    Private strHomePhone As String
    Private lBusinessType As Int32
    Private lPostalCode As Int32
    Private strFamilyAddress As String
    Private strSalesContactsNote As String
    Private lRoleType As Int32
    ''' <summary>
    ''' Kept apart from strCRMBasesNo; both are loaded, inserted and updated as separate columns.
    ''' </summary>
    Private strCRMBaseNo As String
    Private strCRMProObjectNo As String
#End Region

    ''' <summary>
    ''' Starts every instance cleared, with status lOSNew, so a fresh object saves as an insert.
    ''' </summary>
    Public Sub New()
        ' 数据处理
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; with no connection the field is
    ''' left as it was and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets callers force the status directly; unlike the data setters this does not go through
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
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

    ''' <summary>
    ''' The key setter does not call ChangeObjStatus, so changing the key alone leaves the status as
    ''' it was; a later update would target the row with the new key.
    ''' </summary>
    Public Property CRMContactNo() As String
        Get
            CRMContactNo = strCRMContactNo
        End Get
        Set(ByVal Value As String)
            strCRMContactNo = Value
        End Set
    End Property
    Public Property ContactsRemberCode() As String
        Get
            ContactsRemberCode = strContactsRemberCode
        End Get
        Set(ByVal Value As String)
            ' Assigning the same value returns early, so rewriting unchanged data does not turn a
            ' normal object into a changed one; every data setter below follows this pattern.
            If strContactsRemberCode = Value Then Exit Property
            strContactsRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ContactsNameC() As String
        Get
            ContactsNameC = strContactsNameC
        End Get
        Set(ByVal Value As String)
            If strContactsNameC = Value Then Exit Property
            strContactsNameC = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ContactsNameE() As String
        Get
            ContactsNameE = strContactsNameE
        End Get
        Set(ByVal Value As String)
            If strContactsNameE = Value Then Exit Property
            strContactsNameE = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CRMBasesNo() As String
        Get
            CRMBasesNo = strCRMBasesNo
        End Get
        Set(ByVal Value As String)
            If strCRMBasesNo = Value Then Exit Property
            strCRMBasesNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(ByVal Value As String)
            If strTel = Value Then Exit Property
            strTel = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Fax() As String
        Get
            Fax = strFax
        End Get
        Set(ByVal Value As String)
            If strFax = Value Then Exit Property
            strFax = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Mobile() As String
        Get
            Mobile = strMobile
        End Get
        Set(ByVal Value As String)
            If strMobile = Value Then Exit Property
            strMobile = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Email() As String
        Get
            Email = strEmail
        End Get
        Set(ByVal Value As String)
            If strEmail = Value Then Exit Property
            strEmail = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property QQ() As String
        Get
            QQ = strQQ
        End Get
        Set(ByVal Value As String)
            If strQQ = Value Then Exit Property
            strQQ = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Position() As String
        Get
            Position = strPosition
        End Get
        Set(ByVal Value As String)
            If strPosition = Value Then Exit Property
            strPosition = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MainContactType() As Int32
        Get
            MainContactType = lMainContactType
        End Get
        Set(ByVal Value As Int32)
            If lMainContactType = Value Then Exit Property
            lMainContactType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Sex() As Int32
        Get
            Sex = lSex
        End Get
        Set(ByVal Value As Int32)
            If lSex = Value Then Exit Property
            lSex = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' The date defaults to 1900-01-01 after ClearData, and that value is written out unless the
    ''' caller sets another one.
    ''' </summary>
    Public Property Brithday() As DateTime
        Get
            Brithday = dtBrithday
        End Get
        Set(ByVal Value As DateTime)
            If dtBrithday = Value Then Exit Property
            dtBrithday = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property HomePhone() As String
        Get
            HomePhone = strHomePhone
        End Get
        Set(ByVal Value As String)
            If strHomePhone = Value Then Exit Property
            strHomePhone = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property BusinessType() As Int32
        Get
            BusinessType = lBusinessType
        End Get
        Set(ByVal Value As Int32)
            If lBusinessType = Value Then Exit Property
            lBusinessType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PostalCode() As Int32
        Get
            PostalCode = lPostalCode
        End Get
        Set(ByVal Value As Int32)
            If lPostalCode = Value Then Exit Property
            lPostalCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FamilyAddress() As String
        Get
            FamilyAddress = strFamilyAddress
        End Get
        Set(ByVal Value As String)
            If strFamilyAddress = Value Then Exit Property
            strFamilyAddress = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SalesContactsNote() As String
        Get
            SalesContactsNote = strSalesContactsNote
        End Get
        Set(ByVal Value As String)
            If strSalesContactsNote = Value Then Exit Property
            strSalesContactsNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property RoleType() As Int32
        Get
            RoleType = lRoleType
        End Get
        Set(ByVal Value As Int32)
            If lRoleType = Value Then Exit Property
            lRoleType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            If strCRMBaseNo = Value Then Exit Property
            strCRMBaseNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CRMProObjectNo() As String
        Get
            CRMProObjectNo = strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            If strCRMProObjectNo = Value Then Exit Property
            strCRMProObjectNo = Value
            ChangeObjStatus()
        End Set
    End Property

    ' 处理数据库
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Every failure, whether raised or reached by GoTo, ends at L1, which clears the object
        ' and returns the default False.
        On Error GoTo L1

        ' An empty argument falls back to the current key, so a loaded object can be reloaded with
        ' no argument.
        If strKey.Length <= 0 Then
            strKey = strCRMContactNo
        End If
        ' With no key at all the function returns False without clearing data or setting a
        ' message.
        If Len(strKey) <= 0 Then Exit Function

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row matches, and the object is then cleared, so
            ' a miss never leaves stale fields behind.
            If LoadDataFromDB(strKey) Then
                strCRMContactNo = strKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Loaded data counts as unchanged; this also undoes the change of status that the Position
        ' setter may cause during loading.
        lObjStatus = SysObjStatusConstants.lOSNormal
        Return bResult
' Clearing here also resets the key and sets the status to new, so after a failed load the object
' behaves like a fresh one.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function
    ''' <summary>
    ''' Turns an existing row into a new unsaved object: its data is kept, its key is blanked and
    ''' its status is set to new, so SaveToDB inserts a copy under a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey.Length <= 0 Then strKey = strCRMContactNo
        If Len(strKey) <= 0 Then Exit Function
        ' When the object already holds that row unchanged, no database read is needed; a changed
        ' object is reloaded instead, which discards its edits.
        If strKey = strCRMContactNo And lObjStatus = SysObjStatusConstants.lOSNormal Then
            strCRMContactNo = ""
            lObjStatus = SysObjStatusConstants.lOSNew
            Return True
        Else
            ' A failed load has already cleared the object through LoadFromDB's error path.
            If LoadFromDB(strKey) Then
                strCRMContactNo = ""
                lObjStatus = SysObjStatusConstants.lOSNew
                Return True
            Else
                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' Writes the object according to its status and returns True when the database already
    ''' matches, whether after an insert, an update or because nothing changed.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bResult As Boolean

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Deleted, or any other status, falls to the error branch, so an object must be
            ' reloaded or cleared before it can be saved again.
            Select Case lObjStatus
                Case SysObjStatusConstants.lOSNew
                    ' A blank key is replaced by the next index from SB_GetNextIndex with seed
                    ' "00001"; a key already set, for example by makeCRMContactNo, is kept.
                    If strCRMContactNo.Length <= 0 Then strCRMContactNo = G_objService.SB_GetNextIndex("CRMContact", "CRMContactNo", "", "00001")
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.lOSNormal
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Only a loaded object that a setter has touched gets here; GetUpdateSQL writes
                ' every column, not only the ones that were changed.
                Case SysObjStatusConstants.lOSChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.lOSNormal
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged object counts as saved with no database call.
                Case SysObjStatusConstants.lOSNormal
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bResult
' The status stays as it was on failure, so a retry runs the same insert or update again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes the row whose key is given, or the current key when none is given, and clears the
    ''' object on success.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        Dim bResult As Boolean

        If strKey.Length <= 0 Then strKey = strCRMContactNo
        ' Unlike LoadFromDB, a missing key here sets a message before returning False.
        If Len(strKey) <= 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        bResult = False
        If G_objService.DB_IsConnect Then
            Dim strSql As String
            ' The key is passed through SB_FormatSQLString before being placed inside the quoted
            ' literal.
            strSql = "Delete From CRMContact Where CRMContactNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' This status is short-lived, because ClearData below sets it back to new along
                ' with the blank fields.
                lObjStatus = SysObjStatusConstants.lOSDeleted
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is empty and in the new state, so saving it again
        ' would insert a blank row under a generated key.
        ClearData()
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#Region "数据库内部操作"

    ''' <summary>
    ''' Reads one row by key into the fields; it returns False on no match or on error and leaves
    ''' ObjStatus for the caller to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rdData As ADODB.Recordset
        ' The key is formatted by the service and then wrapped in quotes, because CRMContactNo is
        ' compared as text.
        rdData = G_objService.DB_ExecSelectSQL("Select * From CRMContact Where " & "CRMContactNo" & " = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' EOF right away means no row has this key; the function returns False and no field is
        ' touched.
        If rdData.EOF Then
            bResult = False
            Exit Function
        Else
            bResult = True

            ' String columns pass through SB_MyTrim, numeric columns through SB_MyVal and the date
            ' through DB_MyDate, so each field gets a value of its own type from the column value.
            strCRMContactNo = G_objService.SB_MyTrim(rdData.Fields("CRMContactNo").Value)
            strContactsRemberCode = G_objService.SB_MyTrim(rdData.Fields("ContactsRemberCode").Value)
            lValidFlag = G_objService.SB_MyVal(rdData.Fields("ValidFlag").Value)
            strContactsNameC = G_objService.SB_MyTrim(rdData.Fields("ContactsNameC").Value)
            strContactsNameE = G_objService.SB_MyTrim(rdData.Fields("ContactsNameE").Value)
            strCRMBasesNo = G_objService.SB_MyTrim(rdData.Fields("CRMBasesNo").Value)
            strTel = G_objService.SB_MyTrim(rdData.Fields("Tel").Value)
            strFax = G_objService.SB_MyTrim(rdData.Fields("Fax").Value)
            strMobile = G_objService.SB_MyTrim(rdData.Fields("Mobile").Value)
            strEmail = G_objService.SB_MyTrim(rdData.Fields("Email").Value)
            strQQ = G_objService.SB_MyTrim(rdData.Fields("QQ").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rdData.Fields("DepartmentNo").Value)
            ' This goes through the Position property and not the field, so its setter may call
            ' ChangeObjStatus; LoadFromDB sets the status to normal afterwards.
            Position = G_objService.SB_MyTrim(rdData.Fields("Position").Value)
            lMainContactType = G_objService.SB_MyVal(rdData.Fields("MainContactType").Value)
            lSex = G_objService.SB_MyVal(rdData.Fields("Sex").Value)
            dtBrithday = G_objService.DB_MyDate(rdData.Fields("Brithday").Value)
            strHomePhone = G_objService.SB_MyTrim(rdData.Fields("HomePhone").Value)
            lBusinessType = G_objService.SB_MyVal(rdData.Fields("BusinessType").Value)
            lPostalCode = G_objService.SB_MyVal(rdData.Fields("PostalCode").Value)
            strFamilyAddress = G_objService.SB_MyTrim(rdData.Fields("FamilyAddress").Value)
            strSalesContactsNote = G_objService.SB_MyTrim(rdData.Fields("SalesContactsNote").Value)
            lRoleType = G_objService.SB_MyVal(rdData.Fields("RoleType").Value)
            strCRMBaseNo = G_objService.SB_MyTrim(rdData.Fields("CRMBaseNo").Value)
            strCRMProObjectNo = G_objService.SB_MyTrim(rdData.Fields("CRMProObjectNo").Value)
        End If
        Return bResult
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Builds one UPDATE that sets every non-key column from the current fields, keyed on
    ''' strCRMContactNo.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update CRMContact Set "

        strSql = strSql & "ContactsRemberCode" & "='" & G_objService.SB_FormatSQLString(strContactsRemberCode) & "',"
        ' Integer fields are added without quotes and string fields are quoted and passed through
        ' SB_FormatSQLString; the same rule holds in GetInsertSQL.
        strSql = strSql & "ValidFlag" & "=" & lValidFlag & ","
        strSql = strSql & "ContactsNameC" & "='" & G_objService.SB_FormatSQLString(strContactsNameC) & "',"
        strSql = strSql & "ContactsNameE" & "='" & G_objService.SB_FormatSQLString(strContactsNameE) & "',"
        strSql = strSql & "CRMBasesNo" & "='" & G_objService.SB_FormatSQLString(strCRMBasesNo) & "',"
        strSql = strSql & "Tel" & "='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSql = strSql & "Fax" & "='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSql = strSql & "Mobile" & "='" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSql = strSql & "Email" & "='" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSql = strSql & "QQ" & "='" & G_objService.SB_FormatSQLString(strQQ) & "',"
        strSql = strSql & "DepartmentNo" & "='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "Position" & "='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & "MainContactType" & "=" & lMainContactType & ","
        strSql = strSql & "Sex" & "=" & lSex & ","
        ' The date is written as text with a 24-hour time, for example 1900-01-01 00:00:00 for a
        ' cleared object.
        strSql = strSql & "Brithday" & "='" & Format(dtBrithday, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "HomePhone" & "='" & G_objService.SB_FormatSQLString(strHomePhone) & "',"
        strSql = strSql & "BusinessType" & "=" & lBusinessType & ","
        strSql = strSql & "PostalCode" & "=" & lPostalCode & ","
        strSql = strSql & "FamilyAddress" & "='" & G_objService.SB_FormatSQLString(strFamilyAddress) & "',"
        strSql = strSql & "SalesContactsNote" & "='" & G_objService.SB_FormatSQLString(strSalesContactsNote) & "',"
        strSql = strSql & "RoleType" & "=" & lRoleType & ","
        strSql = strSql & "CRMBaseNo" & "='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSql = strSql & "CRMProObjectNo" & "='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "'"

        ' The last SET item has no trailing comma, so any new column added above it must supply
        ' its own comma.
        strSql = strSql & " Where CRMContactNo='" & G_objService.SB_FormatSQLString(strCRMContactNo) & "'"
        Return strSql
    End Function

    ''' <summary>
    ''' Column names and values are added in the same order, and the two lists must stay aligned one
    ''' to one, or values land in the wrong columns.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into CRMContact ("
        strSql = strSql & "CRMContactNo" & ","
        strSql = strSql & "ContactsRemberCode" & ","
        strSql = strSql & "ValidFlag" & ","
        strSql = strSql & "ContactsNameC" & ","
        strSql = strSql & "ContactsNameE" & ","
        strSql = strSql & "CRMBasesNo" & ","
        strSql = strSql & "Tel" & ","
        strSql = strSql & "Fax" & ","
        strSql = strSql & "Mobile" & ","
        strSql = strSql & "Email" & ","
        strSql = strSql & "QQ" & ","
        strSql = strSql & "DepartmentNo" & ","
        strSql = strSql & "Position" & ","
        strSql = strSql & "MainContactType" & ","
        strSql = strSql & "Sex" & ","
        strSql = strSql & "Brithday" & ","
        strSql = strSql & "HomePhone" & ","
        strSql = strSql & "BusinessType" & ","
        strSql = strSql & "PostalCode" & ","
        strSql = strSql & "FamilyAddress" & ","
        strSql = strSql & "SalesContactsNote" & ","
        strSql = strSql & "RoleType" & ","
        strSql = strSql & "CRMBaseNo" & ","
        strSql = strSql & "CRMProObjectNo"
        ' Values follow the column list above, starting with the key, which SaveToDB must have
        ' filled in for a new object.
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCRMContactNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactsRemberCode) & "',"
        strSql = strSql & lValidFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactsNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactsNameE) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCRMBasesNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strQQ) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & lMainContactType & ","
        strSql = strSql & lSex & ","
        strSql = strSql & "'" & Format(dtBrithday, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHomePhone) & "',"
        strSql = strSql & lBusinessType & ","
        strSql = strSql & lPostalCode & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFamilyAddress) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSalesContactsNote) & "',"
        strSql = strSql & lRoleType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "'"
        strSql = strSql & ")"
        Return strSql
    End Function

#End Region

#Region "私有属性"
    ''' <summary>
    ''' Resets every field to empty, zero or 1900-01-01 and the status to new; LoadFromDB's error
    ''' path, Delete and the constructor all depend on this. The bCopy argument is not read.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.lOSNew
        strCRMContactNo = ""
        strContactsRemberCode = ""
        lValidFlag = 0
        strContactsNameC = ""
        strContactsNameE = ""
        strCRMBasesNo = ""
        strTel = ""
        strFax = ""
        strMobile = ""
        strEmail = ""
        strQQ = ""
        strDepartmentNo = ""
        strPosition = ""
        lMainContactType = 0
        lSex = 0
        ' The birth date reset uses a fixed date, because this DateTime field is written by both
        ' SQL builders.
        dtBrithday = CDate("1900-01-01")
        strHomePhone = ""
        lBusinessType = 0
        lPostalCode = 0
        strFamilyAddress = ""
        strSalesContactsNote = ""
        lRoleType = 0
        strCRMBaseNo = ""
        strCRMProObjectNo = ""

    End Sub

    ''' <summary>
    ''' Called only by the constructor, so a new object starts in exactly the state ClearData gives.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Called by every data setter after the value changes; only a normal object becomes changed.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' A new object stays new, so edits made before the first save still end in an insert;
            ' changed and deleted stay as they are.
            Case SysObjStatusConstants.lOSNew
            Case SysObjStatusConstants.lOSChanged
            ' This is the only place where setters move an object from normal to changed.
            Case SysObjStatusConstants.lOSNormal
                lObjStatus = SysObjStatusConstants.lOSChanged
            Case SysObjStatusConstants.lOSDeleted
        End Select

    End Sub


#End Region

    ''' <summary>
    ''' Builds a key from the string returned by LG_GetParaStr(100), then "LXR", then the current
    ''' year and month as yyMM, then a four-digit serial. It returns the key without storing it in
    ''' strCRMContactNo.
    ''' </summary>
    Public Function makeCRMContactNo() As String
        Dim intLen As Integer
        Dim strNewNo As String = ""
        Dim strNewIndex As String = ""
        Dim tblData As System.Data.DataTable = Nothing
        Dim strFirstNo As String

        ' Whatever string the service returns here is used as is as the start of the key,
        ' including an empty one.
        strFirstNo = G_objService.LG_GetParaStr(100)
        ' The yyMM format always adds four digits, so the stem length depends only on the length
        ' of that prefix string.
        strNewNo = strFirstNo & "LXR" & Format(Now(), "yyMM")
        intLen = Len(strNewNo)
        ' The filter keeps only keys that start with the stem and are exactly four characters
        ' longer. For example, a one-character prefix gives an eight-character stem, so only
        ' twelve-character keys count, and the seed "0001" is used when none exist.
        strNewIndex = G_objService.SB_GetNextIndex("CRMContact", "CRMContactNo", "substring(CRMContactNo,1," & intLen & ")='" & strNewNo & "'and len(CRMContactNo)=" & intLen + 4, "0001")
        ' An index longer than four characters is taken as the whole key; a four-character one
        ' such as "0007" is appended to the stem.
        If strNewIndex.Length > 4 Then
            strNewNo = strNewIndex
        Else
            strNewNo = strNewNo & strNewIndex
        End If
        makeCRMContactNo = strNewNo
    End Function
End Class
