' Keeps one row of the CRMProObject table in private fields and moves it to and from the database
' through the shared G_objService, which SetService assigns only when the service reports a live
' connection. Each data field has a property whose setter runs ChangeObjStatus when the value
' really changes, so lObjStatus records whether the row is New, freshly loaded (Load) or edited
' (Dirty). LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB. SaveToDB picks INSERT
' or UPDATE from that status, and Delete removes a row by number. Failures come back as False,
' with text appended to ErrorMessage.
Imports ADODB
Imports CalvoBex
Public Class CRMProObject
    Inherits SysBaseCargo

    '对象状态
    Dim lObjStatus As SysConst.SysObjStatusConstants      '对象状态 '保存该对象当时的数据状态
    '对象数据
    Dim strErrorMsg As String        '错误信息
    ''' <summary>
    ''' The row's key. Its property setter does not change the status, and an empty value means no
    ''' number has been assigned yet, so SaveToDB generates one when it inserts.
    ''' </summary>
    Dim strCRMProObjectNo As String  '对象编号
    Dim strCRMProObjectName As String
    ''' <summary>
    ''' The integer fields are written into SQL without quotes, while the string fields are quoted
    ''' and escaped.
    ''' </summary>
    Dim lDiscussStagFlag As Integer
    Dim strCRMBaseNo As String
    Dim lCRMProObjectType As Integer
    Dim lExpectation As Integer
    Dim strResponsiblePerNo As String
    Dim lValidFlag As Integer
    Dim strBillingInformation As String
    Dim strCRMProObjectNote As String
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' The date fields are never left unset: ClearData puts 1900-01-01 in each one, so a blank
    ''' record still writes a valid date literal.
    ''' </summary>
    Dim dtMakingdate As Date
    Dim strlastpersonNo As String
    Dim dtLastDate As Date
    Dim strRemberCode As String
    Dim lConfirmFlag As Integer
    Dim dtConfirmDate As Date
    Dim strConfirmPersonNo As String
    Dim strProtocolNote As String
    Dim strProfitPersonNo As String

    ''' <summary>
    ''' A new instance starts in New status with every field cleared, so its first SaveToDB runs an
    ''' INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '服务访问
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the service is not connected, G_objService keeps its previous value and the caller
        ' receives False.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Callers can force the status directly. For example, setting Dirty on a loaded object
            ' makes the next SaveToDB run an UPDATE even when no property changed.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            ' The methods append their messages to this text and never reset it, so callers should
            ' clear it before an operation if they want only that operation's message.
            strErrorMsg = Value
        End Set
    End Property
    Public Property CRMProObjectNo() As String
        Get
            Return strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters, this one never marks the object Dirty. Because
            ' GetUpdateSQL builds its WHERE clause from this number, changing it before saving an
            ' edited object makes the update target the row with the new number.
            strCRMProObjectNo = Value
        End Set
    End Property
    Public Property CRMProObjectName() As String
        Get
            Return strCRMProObjectName
        End Get
        Set(ByVal Value As String)
            ' The setters compare before they assign, so assigning an equal value leaves a loaded
            ' object in Load status. VB string comparison treats Nothing and "" as equal, so
            ' neither one counts as a change.
            If strCRMProObjectName <> Value Then
                strCRMProObjectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DiscussStagFlag() As Integer
        Get
            Return lDiscussStagFlag
        End Get
        Set(ByVal Value As Integer)
            If lDiscussStagFlag <> Value Then
                lDiscussStagFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMBaseNo() As String
        Get
            Return strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            If strCRMBaseNo <> Value Then
                strCRMBaseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMProObjectType() As Integer
        Get
            Return lCRMProObjectType
        End Get
        Set(ByVal Value As Integer)
            If lCRMProObjectType <> Value Then
                lCRMProObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Expectation() As Integer
        Get
            Return lExpectation
        End Get
        Set(ByVal Value As Integer)
            If lExpectation <> Value Then
                lExpectation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ResponsiblePerNo() As String
        Get
            Return strResponsiblePerNo
        End Get
        Set(ByVal Value As String)
            If strResponsiblePerNo <> Value Then
                strResponsiblePerNo = Value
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
    Public Property BillingInformation() As String
        Get
            Return strBillingInformation
        End Get
        Set(ByVal Value As String)
            If strBillingInformation <> Value Then
                strBillingInformation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMProObjectNote() As String
        Get
            Return strCRMProObjectNote
        End Get
        Set(ByVal Value As String)
            If strCRMProObjectNote <> Value Then
                strCRMProObjectNote = Value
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
    Public Property Makingdate() As Date
        Get
            Return dtMakingdate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by their full value, so a change only in the time part also makes the
            ' object Dirty.
            If dtMakingdate <> Value Then
                dtMakingdate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property lastpersonNo() As String
        Get
            Return strlastpersonNo
        End Get
        Set(ByVal Value As String)
            If strlastpersonNo <> Value Then
                strlastpersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LastDate() As Date
        Get
            Return dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate <> Value Then
                dtLastDate = Value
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
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProtocolNote() As String
        Get
            Return strProtocolNote
        End Get
        Set(ByVal Value As String)
            If strProtocolNote <> Value Then
                strProtocolNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProfitPersonNo() As String
        Get
            Return strProfitPersonNo
        End Get
        Set(ByVal Value As String)
            If strProfitPersonNo <> Value Then
                strProfitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '从数据库中读取数据，返回是否读到数据，strkey为空使用对象内部编号
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        ' An empty argument falls back to the object's current number. If both are empty, the
        ' method returns False and leaves the fields and ErrorMessage untouched.
        If strKey.Length <= 0 Then
            strKey = strCRMProObjectNo
        End If
        LoadFromDB = False
        If strKey.Length <= 0 Then Exit Function
        ' A missing row or a failed read both jump to L1. The object is then cleared, so a failed
        ' load leaves a blank New object rather than the data it held before.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(strKey) Then
                ' The stored number is replaced by the key that was looked up.
                strCRMProObjectNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Load status is set only after a successful read, so edits made afterwards switch the
        ' object to Dirty.
        lObjStatus = SysConst.SysObjStatusConstants.objStatus_Load
        Exit Function
L1:
        ' ClearData also resets the status to New.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function
    '设置为新数据，用已有数据初始化内部数据，单对象复制时使用
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Uses the same key fallback as LoadFromDB.
        If strKey.Length <= 0 Then strKey = strCRMProObjectNo
        If strKey.Length <= 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' The same key is already loaded, so the buffered fields are reused without a query, the
        ' number is cleared and the status changes to New.
        If strKey = strCRMProObjectNo And lObjStatus = SysConst.SysObjStatusConstants.objStatus_Load Then
            '已经在内部缓冲中
            strCRMProObjectNo = ""
            ' The fields keep their loaded values, and only the number and the status change.
            lObjStatus = SysConst.SysObjStatusConstants.objStatus_New
            CopyFromDB = True
            Exit Function
        End If
        ' For example, CopyFromDB("00003") on an empty object loads row 00003, blanks the number
        ' and sets New, so the next SaveToDB inserts a copy under a newly generated number.
        If LoadFromDB(strKey) Then
            strCRMProObjectNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.objStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '写回对象，如果主关键字为空，自动新增
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Dim strSql As String
            ' Load status means nothing changed, so only New and Dirty touch the database, and any
            ' other status is an error.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.objStatus_New '新数据
                    If strCRMProObjectNo.Length <= 0 Then
                        ' A number is generated only when none is set, so a number the caller
                        ' assigns before the first save is inserted as given.
                        strCRMProObjectNo = G_objService.SB_GetNextIndex("CRMProObject", "CRMProObjectNo", "", "00001")
                    End If
                    strSql = GetInsertSQL()
                    ' After the insert succeeds the object is in Load status, so calling SaveToDB
                    ' again without edits returns True without running any SQL.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.objStatus_Load
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.objStatus_Dirty '编辑状态
                    ' The UPDATE rewrites every non-key column of the row that matches the current
                    ' number.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.objStatus_Load
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.objStatus_Load '数据已装载(没有变化)
                    SaveToDB = True
                ' Every status other than New, Dirty or Load reports a status error.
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
        SaveToDB = False
        Exit Function
    End Function
    '从数据库中删除kwy标识的记录,如果strkey为空，删除本对象的记录
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        ' An empty argument falls back to this object's own number. If both are empty, the method
        ' returns False with a prompt in ErrorMessage.
        If strKey.Length <= 0 Then strKey = strCRMProObjectNo
        If strKey.Length <= 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSql As String
            ' The key passes through SB_FormatSQLString before it is placed inside the quotes, as
            ' it does in the other generated statements.
            strSql = "Delete From CRMProObject Where CRMProObjectNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' A deleted record can only be saved again as a new insert.
                lObjStatus = SysConst.SysObjStatusConstants.objStatus_New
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
        ' This object's fields are cleared even when strKey named a different row from the one it
        ' holds.
        ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '从数据库中读取数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Fills every field from the single row selected by strKey and returns False when no row
        ' matches or a read fails.
        Dim rs As Recordset
        Dim strSql As String
        On Error GoTo L0
        LoadDataFromDB = False
        '载值
        strSql = "Select * From CRMProObject Where CRMProObjectNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
        ' EOF on the returned recordset means no row has this number, and in that case no field is
        ' changed.
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        If rs.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If
        ' The result is set to True before the fields are read. If a read then fails, L0 turns it
        ' back to False with some fields already overwritten, and LoadFromDB then clears them all.
        LoadDataFromDB = True
        With rs
            strCRMProObjectNo = G_objService.SB_MyTrim(.Fields("CRMProObjectNo").Value)
            strCRMProObjectName = G_objService.SB_MyTrim(.Fields("CRMProObjectName").Value)
            ' CInt rounds half to even, so a stored 2.5 becomes 2 and 3.5 becomes 4. A value too
            ' large for Integer raises an error that is caught at L0.
            lDiscussStagFlag = CInt(G_objService.SB_MyVal(.Fields("DiscussStagFlag").Value))
            strCRMBaseNo = G_objService.SB_MyTrim(.Fields("CRMBaseNo").Value)
            lCRMProObjectType = CInt(G_objService.SB_MyVal(.Fields("CRMProObjectType").Value))
            lExpectation = CInt(G_objService.SB_MyVal(.Fields("Expectation").Value))
            strResponsiblePerNo = G_objService.SB_MyTrim(.Fields("ResponsiblePerNo").Value)
            lValidFlag = CInt(G_objService.SB_MyVal(.Fields("ValidFlag").Value))
            strBillingInformation = G_objService.SB_MyTrim(.Fields("BillingInformation").Value)
            strCRMProObjectNote = G_objService.SB_MyTrim(.Fields("CRMProObjectNote").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            ' Date columns go through DB_MyDate, text columns through SB_MyTrim and numeric
            ' columns through SB_MyVal before they are assigned.
            dtMakingdate = G_objService.DB_MyDate(.Fields("Makingdate").Value)
            strlastpersonNo = G_objService.SB_MyTrim(.Fields("lastpersonNo").Value)
            dtLastDate = G_objService.DB_MyDate(.Fields("LastDate").Value)
            strRemberCode = G_objService.SB_MyTrim(.Fields("RemberCode").Value)
            lConfirmFlag = CInt(G_objService.SB_MyVal(.Fields("ConfirmFlag").Value))
            dtConfirmDate = G_objService.DB_MyDate(.Fields("ConfirmDate").Value)
            strConfirmPersonNo = G_objService.SB_MyTrim(.Fields("ConfirmPersonNo").Value)
            strProtocolNote = G_objService.SB_MyTrim(.Fields("ProtocolNote").Value)
            strProfitPersonNo = G_objService.SB_MyTrim(.Fields("ProfitPersonNo").Value)
        End With
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function
    '产生一条更新时的语句
    Friend Function GetUpdateSQL() As String
        ' Builds an UPDATE of every non-key column from the current field values. The key goes
        ' only into the WHERE clause, so this statement never changes a row's number.
        GetUpdateSQL = "Update CRMProObject Set "
        GetUpdateSQL = GetUpdateSQL & "CRMProObjectName='" & G_objService.SB_FormatSQLString(strCRMProObjectName) & "',"
        GetUpdateSQL = GetUpdateSQL & "DiscussStagFlag=" & lDiscussStagFlag & ","
        GetUpdateSQL = GetUpdateSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMProObjectType=" & lCRMProObjectType & ","
        GetUpdateSQL = GetUpdateSQL & "Expectation=" & lExpectation & ","
        GetUpdateSQL = GetUpdateSQL & "ResponsiblePerNo='" & G_objService.SB_FormatSQLString(strResponsiblePerNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "BillingInformation='" & G_objService.SB_FormatSQLString(strBillingInformation) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMProObjectNote='" & G_objService.SB_FormatSQLString(strCRMProObjectNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as quoted text, for example 1900-01-01 becomes '1900-01-01 00:00:00'.
        ' The numeric form of the month and day does not depend on the current culture.
        GetUpdateSQL = GetUpdateSQL & "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "lastpersonNo='" & G_objService.SB_FormatSQLString(strlastpersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmFlag=" & lConfirmFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ProtocolNote='" & G_objService.SB_FormatSQLString(strProtocolNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ProfitPersonNo='" & G_objService.SB_FormatSQLString(strProfitPersonNo) & "'"
        ' The WHERE clause uses the number as it stands now, which is why the number's setter
        ' matters for updates.
        GetUpdateSQL = GetUpdateSQL & " Where CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "'"

    End Function
    '产生一条插入语句
    Friend Function GetInsertSQL() As String
        Dim strFields As String
        Dim strValues As String
        ' The statement is assembled as the prefix, then the column list, then the value list,
        ' then the closing parenthesis.
        GetInsertSQL = "Insert Into CRMProObject ("

        ' The columns must appear in the same order as the values in strValues. A new column has
        ' to be added to both lists, and to GetUpdateSQL, LoadDataFromDB, ClearData, the fields
        ' and the properties.
        strFields = "CRMProObjectNo"
        strFields += ","
        strFields += "CRMProObjectName"
        strFields += ","
        strFields += "DiscussStagFlag"
        strFields += ","
        strFields += "CRMBaseNo"
        strFields += ","
        strFields += "CRMProObjectType"
        strFields += ","
        strFields += "Expectation"
        strFields += ","
        strFields += "ResponsiblePerNo"
        strFields += ","
        strFields += "ValidFlag"
        strFields += ","
        strFields += "BillingInformation"
        strFields += ","
        strFields += "CRMProObjectNote"
        strFields += ","
        strFields += "MakingPersonNo"
        strFields += ","
        strFields += "Makingdate"
        strFields += ","
        strFields += "lastpersonNo"
        strFields += ","
        strFields += "LastDate"
        strFields += ","
        strFields += "RemberCode"
        strFields += ","
        strFields += "ConfirmFlag"
        strFields += ","
        strFields += "ConfirmDate"
        strFields += ","
        strFields += "ConfirmPersonNo"
        strFields += ","
        strFields += "ProtocolNote"
        strFields += ","
        strFields += "ProfitPersonNo"
        ' The column list ends by opening the value list, so the two strings join directly into
        ' one statement.
        strFields += ") Values("
        ' strValues starts as Nothing, and & treats Nothing as an empty string, so the first value
        ' needs no separate initialisation.
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCRMProObjectName) & "',"
        strValues = strValues & lDiscussStagFlag & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strValues = strValues & lCRMProObjectType & ","
        strValues = strValues & lExpectation & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strResponsiblePerNo) & "',"
        strValues = strValues & lValidFlag & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strBillingInformation) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNote) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strValues = strValues & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strlastpersonNo) & "',"
        strValues = strValues & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strValues = strValues & lConfirmFlag & ","
        strValues = strValues & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strProtocolNote) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strProfitPersonNo) & "'"

        GetInsertSQL = GetInsertSQL & strFields
        GetInsertSQL = GetInsertSQL & strValues
        GetInsertSQL = GetInsertSQL & ")"
    End Function
    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置为新数据
        lObjStatus = SysConst.SysObjStatusConstants.objStatus_New
        '清空原来记录
        strCRMProObjectNo = ""
        ' Every field is reset to empty, zero or 1900-01-01, and the status becomes New, so a
        ' cleared object is ready to insert.
        strCRMProObjectName = ""
        lDiscussStagFlag = 0
        strCRMBaseNo = ""
        lCRMProObjectType = 0
        lExpectation = 0
        strResponsiblePerNo = ""
        lValidFlag = 0
        strBillingInformation = ""
        strCRMProObjectNote = ""
        strMakingPersonNo = ""
        ' 1900-01-01 stands in for a missing date, and it is what gets saved if the date is never
        ' set.
        dtMakingdate = CDate("1900-01-01")
        strlastpersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strRemberCode = ""
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        strProtocolNote = ""
        strProfitPersonNo = ""
    End Sub
    ''' <summary>
    ''' Used by the constructor to start from the same blank state that ClearData produces.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    ''' <summary>
    ''' Only Load turns into Dirty. A New object stays New so that it is still inserted, and a Dirty
    ''' object stays Dirty.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '如果原来是new,不变
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.objStatus_Load
                lObjStatus = SysConst.SysObjStatusConstants.objStatus_Dirty '编辑状态
        End Select
    End Sub
End Class
