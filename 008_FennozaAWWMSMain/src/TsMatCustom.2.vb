' Holds one row of the TsMatCustom table in private fields, tracks whether the in-memory copy is
' new, loaded or edited, and moves it to and from the database through G_objService. SetService
' should supply a connected service before LoadFromDB, CopyFromDB, SaveToDB or Delete run, since
' each of those calls G_objService directly. A property setter that really changes a value calls
' ChangeObjStatus, which moves ObjLoaded to ObjToBeSaved. SaveToDB then issues an INSERT for
' ObjAdded, an UPDATE for ObjToBeSaved and nothing for ObjLoaded. Failures are caught by On Error
' handlers, append text to strErrorMsg (read through ErrorMessage) and return False instead of
' raising.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Imports CalvoBex.FuncSys
Imports CalvoBex.SysBaseCargo
Public Class TsMatCustom
    Inherits CalvoBex.SysBaseCargo

    '用于管理对象数据状态的变量
    Private lObjStatus As SysObjStatusConstants

    '用于管理对象错误状态的变量
    Private strErrorMsg As String

    'Add Auto For DB Table TsMatCustom Start-----
    Private lTsMatCustomID As Integer '编号
    Private lTsMatCustomerID As Integer '客户编号
    Private strCusMaterialNo As String '客户物料编码
    Private strCusCustomerNo As String '客户
    Private strCustomNo As String '备案号
    Private dtCustomDate As Date '备案日期
    Private strCustomCode As String '海关订单
    Private strCustomPackage As String '包装
    Private strCustomName As String '物料简码
    Private strCustomRule As String '规格
    Private strCustomMaterail As String '材质
    Private strNote As String '备注
    ''' <summary>
    ''' ClearData resets this to 1, so a fresh object is written as valid unless the caller changes
    ''' it.
    ''' </summary>
    Private lValidFlag As Integer '有效否
    Private dtMakingDate As Date '制作时间
    Private strMakingPersonNo As String '制作人
    ''' <summary>
    ''' Neither GetUpdateSQL nor GetInsertSQL writes this field; both write Now() instead, so it
    ''' only holds a stored value after a load.
    ''' </summary>
    Private dtLatestDate As Date '修改时间
    Private strLatestPersonNo As String '修改人
    'Add Auto For DB Table TsMatCustom End-----

    '对象初始化-------------------------------------------------------------------------
    Public Sub New()

        'Add Auto For DB Table TsMatCustom Start-----
        'Write Default Proc For DB Table TsMatCustom
        Call SetDefaultNew()
        'Add Auto For DB Table TsMatCustom End-----

    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection; on False, G_objService keeps
    ''' whatever it held before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '对象存取--------------------------------------------------------------------------

    '对象数据状态的存取
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Setting ObjStatus never goes through ChangeObjStatus, so a caller can force a state
            ' directly, for example ObjToBeSaved to make SaveToDB issue an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '对象错误状态信息的读取
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    'Add Auto For DB Table TsMatCustom Start-----
    Public Property TsMatCustomID() As Integer
        Get
            TsMatCustomID = lTsMatCustomID
        End Get
        Set(ByVal Value As Integer)
            ' The setter does not mark the object changed; the ID is the default key for
            ' LoadFromDB, CopyFromDB and Delete and the WHERE key in GetUpdateSQL.
            lTsMatCustomID = Value
        End Set
    End Property
    Public Property TsMatCustomerID() As Integer
        Get
            ' Unlike the ID, changing the customer ID marks a loaded object ToBeSaved, so it is
            ' written by SaveToDB.
            TsMatCustomerID = lTsMatCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lTsMatCustomerID <> Value Then
                lTsMatCustomerID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CusMaterialNo() As String
        Get
            CusMaterialNo = strCusMaterialNo
        End Get
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and "" as equal, so assigning Nothing to a field that
            ' holds "" does not mark the object changed.
            If strCusMaterialNo <> Value Then
                strCusMaterialNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CusCustomerNo() As String
        Get
            CusCustomerNo = strCusCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCusCustomerNo <> Value Then
                strCusCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomNo() As String
        Get
            CustomNo = strCustomNo
        End Get
        Set(ByVal Value As String)
            If strCustomNo <> Value Then
                strCustomNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomDate() As Date
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by value, so setting the same date again leaves the status
            ' untouched.
            If dtCustomDate <> Value Then
                dtCustomDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomPackage() As String
        Get
            CustomPackage = strCustomPackage
        End Get
        Set(ByVal Value As String)
            If strCustomPackage <> Value Then
                strCustomPackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomName() As String
        Get
            CustomName = strCustomName
        End Get
        Set(ByVal Value As String)
            If strCustomName <> Value Then
                strCustomName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomRule() As String
        Get
            CustomRule = strCustomRule
        End Get
        Set(ByVal Value As String)
            If strCustomRule <> Value Then
                strCustomRule = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomMaterail() As String
        Get
            CustomMaterail = strCustomMaterail
        End Get
        Set(ByVal Value As String)
            If strCustomMaterail <> Value Then
                strCustomMaterail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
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
    'Add Auto For DB Table TsMatCustom End-----

    '对象方法--------------------------------------------------------------------------

    '读取数据库信息到对象中
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error in the body, including one raised inside LoadDataFromDB's own handler
        ' path, ends at L1, which wipes the fields.
        On Error GoTo L1

        ' A missing or negative argument falls back to the current ID; after ClearData that is -1.
        If lKey < 0 Then
            lKey = lTsMatCustomID
        End If
        If lKey < 0 Then
            ' Exits with the default False and without touching the fields or strErrorMsg; a new
            ' object with ID -1 calling LoadFromDB() ends here.
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB already copied the ID from the row, so this only keeps the field
                ' equal to the requested key.
                lTsMatCustomID = lKey
                LoadFromDB = True
            Else
                ' No matching row also lands in L1, so the old contents are discarded even though
                ' no exception occurred.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ObjLoaded is set only after a successful read, so later setter changes turn it into
        ' ObjToBeSaved.
        lObjStatus = SysObjStatusConstants.ObjLoaded

        Exit Function
L1:
        ' ClearData also resets the status to ObjAdded, leaving an empty new object rather than
        ' the previously loaded data; strErrorMsg is never cleared at entry, so earlier text stays
        ' in front.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    '拷贝乙个数据库信息到对象中(和LoadFromDB功能相同)
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns a stored row into an unsaved duplicate: the fields are kept, the ID becomes -1 and
        ' the status ObjAdded, so the next SaveToDB inserts a new row.
        If lKey < 0 Then
            lKey = lTsMatCustomID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lTsMatCustomID And lObjStatus = SysObjStatusConstants.ObjLoaded Then
            lTsMatCustomID = -1
            lObjStatus = SysObjStatusConstants.ObjAdded
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then '若不符,重新读取数据
            lTsMatCustomID = -1
            lObjStatus = SysObjStatusConstants.ObjAdded
            CopyFromDB = True
        Else
            ' A failed LoadFromDB has already cleared the fields.
            CopyFromDB = False
        End If
    End Function

    '对象数据存储到库中
    Public Function SaveToDB() As Boolean

        On Error GoTo L2

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' The stored status decides which SQL is built; it is the only input that selects the
            ' statement.
            Select Case lObjStatus

                Case SysObjStatusConstants.ObjAdded
                    strSQL = GetInsertSQL()
                    ' The service runs the INSERT and returns the new key; a result of 0 or less
                    ' is treated as a failed insert.
                    lTsMatCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsMatCustomID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjLoaded
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.ObjToBeSaved
                    ' The UPDATE targets lTsMatCustomID, so it depends on the object having been
                    ' loaded or saved with a real ID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjLoaded
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing was edited since the load, so no SQL is sent and the call still
                ' succeeds.
                Case SysObjStatusConstants.ObjLoaded
                    SaveToDB = True
                    Exit Function

                Case Else
                    ' ObjDeleted or any other status value reaches this branch and the save is
                    ' refused.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:
        ' Unlike LoadFromDB, a failed save keeps the fields and the status, so the caller can
        ' correct the cause and call again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    '删除数据库中的一个信息
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' Same key fallback as LoadFromDB; a new object with ID -1 gets the "enter a number"
        ' message and no SQL runs.
        If lKey < 0 Then
            lKey = lTsMatCustomID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The key is an Integer concatenated into the statement, so no quoting is needed.
            strSQL = "Delete From TsMatCustom Where TsMatCustomID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After Delete the status is ObjAdded, so a later SaveToDB would insert the
                ' current fields as a new row.
                lObjStatus = SysObjStatusConstants.ObjAdded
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

        ' Only after a successful delete are the fields and ID wiped; on failure the object keeps
        ' its data.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    '从数据库载入单位信息到基类中
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim objRecordset As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From TsMatCustom" _
        & " Where TsMatCustomID = " & lKey

        ' The query selects by primary key, so at most the first row is read.
        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' EOF means no row has that key; the function returns False without adding a message.
        If objRecordset.EOF Then
            LoadDataFromDB = False
            objRecordset.Close()
            Exit Function
        End If

        'Add Auto For DB Table TsMatCustom Start-----
        LoadDataFromDB = True

        ' Each column passes through the service helper that matches the field's type, SB_MyVal
        ' for integers, SB_MyTrim for strings and DB_MyDate for dates.
        lTsMatCustomID = G_objService.SB_MyVal(objRecordset.Fields("TsMatCustomID").Value)
        lTsMatCustomerID = G_objService.SB_MyVal(objRecordset.Fields("TsMatCustomerID").Value)
        strCusMaterialNo = G_objService.SB_MyTrim(objRecordset.Fields("CusMaterialNo").Value)
        strCusCustomerNo = G_objService.SB_MyTrim(objRecordset.Fields("CusCustomerNo").Value)
        strCustomNo = G_objService.SB_MyTrim(objRecordset.Fields("CustomNo").Value)
        dtCustomDate = G_objService.DB_MyDate(objRecordset.Fields("CustomDate").Value)
        strCustomCode = G_objService.SB_MyTrim(objRecordset.Fields("CustomCode").Value)
        strCustomPackage = G_objService.SB_MyTrim(objRecordset.Fields("CustomPackage").Value)
        strCustomName = G_objService.SB_MyTrim(objRecordset.Fields("CustomName").Value)
        strCustomRule = G_objService.SB_MyTrim(objRecordset.Fields("CustomRule").Value)
        strCustomMaterail = G_objService.SB_MyTrim(objRecordset.Fields("CustomMaterail").Value)
        strNote = G_objService.SB_MyTrim(objRecordset.Fields("Note").Value)
        lValidFlag = G_objService.SB_MyVal(objRecordset.Fields("ValidFlag").Value)
        dtMakingDate = G_objService.DB_MyDate(objRecordset.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRecordset.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objRecordset.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRecordset.Fields("LatestPersonNo").Value)
        'Add Auto For DB Table TsMatCustom End-----

        objRecordset.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset may be Nothing if the error struck before assignment, or already closed,
        ' so it is closed only when open.
        If Not objRecordset Is Nothing AndAlso objRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then
            objRecordset.Close()
        End If

    End Function

    '在对象里面获取更新数据库所使用的sql语句
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Every column except the key is written, not only the fields that changed.
        strSQL = "Update TsMatCustom Set "

        'Add Auto For DB Table TsMatCustom Start-----
        strSQL = strSQL & "TsMatCustomerID=" & lTsMatCustomerID & ","
        ' Text values pass through SB_FormatSQLString and are placed in single quotes; numeric
        ' fields are concatenated bare.
        strSQL = strSQL & "CusMaterialNo='" & G_objService.SB_FormatSQLString(strCusMaterialNo) & "',"
        strSQL = strSQL & "CusCustomerNo='" & G_objService.SB_FormatSQLString(strCusCustomerNo) & "',"
        strSQL = strSQL & "CustomNo='" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        ' Dates are sent as text in this fixed pattern, e.g. the ClearData default becomes
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "CustomDate='" & Format$(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomCode='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & "CustomPackage='" & G_objService.SB_FormatSQLString(strCustomPackage) & "',"
        strSQL = strSQL & "CustomName='" & G_objService.SB_FormatSQLString(strCustomName) & "',"
        strSQL = strSQL & "CustomRule='" & G_objService.SB_FormatSQLString(strCustomRule) & "',"
        strSQL = strSQL & "CustomMaterail='" & G_objService.SB_FormatSQLString(strCustomMaterail) & "',"
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "MakingDate='" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Now() is written instead of dtLatestDate, and the field is not updated after a save, so
        ' it differs from the stored value until the next load.
        strSQL = strSQL & "LatestDate='" & Format$(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"
        'Add Auto For DB Table TsMatCustom End-----

        strSQL = strSQL & " Where TsMatCustomID=" & lTsMatCustomID


        GetUpdateSQL = strSQL

    End Function

    '在对象里面获取插入数据库所使用的sql语句
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        ' TsMatCustomID is left out because the database assigns it and DB_GetInsertID returns it;
        ' the sixteen names here must stay in the same order as the sixteen values below.
        strSQL = "Insert Into TsMatCustom ("

        'Add Auto For DB Table TsMatCustom Start-----
        strSQL = strSQL & "TsMatCustomerID,"
        strSQL = strSQL & "CusMaterialNo,"
        strSQL = strSQL & "CusCustomerNo,"
        strSQL = strSQL & "CustomNo,"
        strSQL = strSQL & "CustomDate,"
        strSQL = strSQL & "CustomCode,"
        strSQL = strSQL & "CustomPackage,"
        strSQL = strSQL & "CustomName,"
        strSQL = strSQL & "CustomRule,"
        strSQL = strSQL & "CustomMaterail,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo"
        'Add Auto For DB Table TsMatCustom End-----

        strSQL = strSQL & ") Values("

        'Add Auto For DB Table TsMatCustom Start-----
        strSQL = strSQL & lTsMatCustomerID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        ' Formatted with the same pattern as GetUpdateSQL so inserted and updated rows store dates
        ' alike.
        strSQL = strSQL & "'" & Format$(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomRule) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomMaterail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate takes the current time here too, ignoring dtLatestDate.
        strSQL = strSQL & "'" & Format$(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"
        'Add Auto For DB Table TsMatCustom End-----

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    '清除数据在基类中
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting to ObjAdded makes a cleared object save as a new INSERT.
        lObjStatus = SysObjStatusConstants.ObjAdded

        ' -1 is the "no record" marker that LoadFromDB, CopyFromDB and Delete test with lKey < 0.
        lTsMatCustomID = -1
        lTsMatCustomerID = -1
        strCusMaterialNo = ""
        strCusCustomerNo = ""
        strCustomNo = ""
        ' Option Strict Off lets the string literal convert to a Date; this default is what the
        ' SQL builders write if no date is set.
        dtCustomDate = "1900-01-01"
        strCustomCode = ""
        strCustomPackage = ""
        strCustomName = ""
        strCustomRule = ""
        strCustomMaterail = ""
        strNote = ""
        lValidFlag = 1
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""

    End Sub

    '设置对象的默认值
    Private Sub SetDefaultNew()

        ' The constructor relies on this to start every object empty with status ObjAdded.
        Call ClearData()

    End Sub

    '更新对象内部状态信息
    Private Sub ChangeObjStatus()

        ' Only ObjLoaded changes: ObjAdded stays so a new object still inserts, ObjToBeSaved is
        ' already pending, and ObjDeleted stays so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjAdded
                '新增状态下不变
            Case SysObjStatusConstants.ObjToBeSaved
                '待保存状态下不变
            Case SysObjStatusConstants.ObjLoaded
                lObjStatus = SysObjStatusConstants.ObjToBeSaved
            Case SysObjStatusConstants.ObjDeleted
                '删除状态下不变
        End Select

    End Sub

End Class
