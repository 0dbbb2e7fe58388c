''' <summary>
''' Maps one row of the SysMT table onto an in-memory object and tracks its edit state so that a
''' save becomes an insert, an update or nothing. LoadFromDB reads a row by MTIndex through
''' LoadDataFromDB and marks the object as loaded. Property setters move a loaded object to the
''' changed state through ChangeObjStatus. SaveToDB then chooses GetInsertSQL or GetUpdateSQL from
''' that state. CopyFromDB turns a loaded row into an unsaved copy that the next save inserts.
''' SetService must first supply a connected G_objService, because every database step goes through
''' it.
''' </summary>
Public Class SysMT
    Inherits CalvoBex.SysBaseCargo


    '数据成员
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error handlers append to this text, and successful calls do not clear it, so after a failure
    ''' it can still hold text from an earlier failure. Callers should read it only right after a
    ''' call returns False.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Holds the row key. ClearData sets it to 0, a copy sets it to -1, and a successful insert
    ''' sets it to the id the database returns. GetUpdateSQL and Delete use it as their target when
    ''' no key is passed.
    ''' </summary>
    Private lMTIndex As Integer
    Private lShowType As Integer
    Private strTableName As String
    Private strMainNo As String
    Private strSubNo As String
    Private strMainName As String
    Private strSubName As String
    Private lValidFlag As Integer
    Private strMTSQLLan0 As String
    Private strMTSQLLan1 As String
    Private strMTSQLLan2 As String
    Private strMTSQLLan3 As String
    Private lFormIdxList As Integer
    Private lFormIdxRec As Integer
    Private lCodeLength As Integer
    Private strFormRecASPX As String
    Private lFormIdxQry As Integer
    Private strOpenPara As String
    Private lShowFlag As Integer
    Private lOrderIdx As Integer
    Private strShowIMG As String
    Private lMonthTabID As Integer

    Public Sub New()
        Call Me.SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Returns False without replacing the current service when the given one is not connected, so
    ''' a failed call leaves any earlier working service in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. A caller can therefore force
            ' any state, for example OBJ_INIT to make the next SaveToDB insert.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so moving the key alone
    ''' never makes SaveToDB write. It does change which row a later update, load or delete without
    ''' a key targets.
    ''' </summary>
    Public Property MTIndex() As Integer
        Get
            Return lMTIndex
        End Get
        Set(ByVal Value As Integer)
            lMTIndex = Value
        End Set
    End Property

    Public Property ShowType() As Integer
        Get
            Return lShowType
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter below follows the same pattern: it compares first and calls
            ' ChangeObjStatus only on a real change. Assigning the same value to a loaded object
            ' keeps it OBJ_LOADDATA, and SaveToDB then skips the database.
            If lShowType <> Value Then
                lShowType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return strTableName
        End Get
        Set(ByVal Value As String)
            If strTableName <> Value Then
                strTableName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainNo() As String
        Get
            Return strMainNo
        End Get
        Set(ByVal Value As String)
            If strMainNo <> Value Then
                strMainNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubNo() As String
        Get
            Return strSubNo
        End Get
        Set(ByVal Value As String)
            If strSubNo <> Value Then
                strSubNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainName() As String
        Get
            Return strMainName
        End Get
        Set(ByVal Value As String)
            If strMainName <> Value Then
                strMainName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubName() As String
        Get
            Return strSubName
        End Get
        Set(ByVal Value As String)
            If strSubName <> Value Then
                strSubName = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSQLLan0() As String
        Get
            Return strMTSQLLan0
        End Get
        Set(ByVal Value As String)
            If strMTSQLLan0 <> Value Then
                strMTSQLLan0 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSQLLan1() As String
        Get
            Return strMTSQLLan1
        End Get
        Set(ByVal Value As String)
            If strMTSQLLan1 <> Value Then
                strMTSQLLan1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSQLLan2() As String
        Get
            Return strMTSQLLan2
        End Get
        Set(ByVal Value As String)
            If strMTSQLLan2 <> Value Then
                strMTSQLLan2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSQLLan3() As String
        Get
            Return strMTSQLLan3
        End Get
        Set(ByVal Value As String)
            If strMTSQLLan3 <> Value Then
                strMTSQLLan3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormIdxList() As Integer
        Get
            Return lFormIdxList
        End Get
        Set(ByVal Value As Integer)
            If lFormIdxList <> Value Then
                lFormIdxList = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormIdxRec() As Integer
        Get
            Return lFormIdxRec
        End Get
        Set(ByVal Value As Integer)
            If lFormIdxRec <> Value Then
                lFormIdxRec = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CodeLength() As Integer
        Get
            Return lCodeLength
        End Get
        Set(ByVal Value As Integer)
            If lCodeLength <> Value Then
                lCodeLength = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormRecASPX() As String
        Get
            Return strFormRecASPX
        End Get
        Set(ByVal Value As String)
            If strFormRecASPX <> Value Then
                strFormRecASPX = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormIdxQry() As Integer
        Get
            Return lFormIdxQry
        End Get
        Set(ByVal Value As Integer)
            If lFormIdxQry <> Value Then
                lFormIdxQry = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OpenPara() As String
        Get
            Return strOpenPara
        End Get
        Set(ByVal Value As String)
            If strOpenPara <> Value Then
                strOpenPara = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShowFlag() As Integer
        Get
            Return lShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lShowFlag <> Value Then
                lShowFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShowIMG() As String
        Get
            Return strShowIMG
        End Get
        Set(ByVal Value As String)
            If strShowIMG <> Value Then
                strShowIMG = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonthTabID() As Integer
        Get
            Return lMonthTabID
        End Get
        Set(ByVal Value As Integer)
            If lMonthTabID <> Value Then
                lMonthTabID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '装载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A missing or negative key falls back to the current MTIndex. A freshly cleared object
        ' has MTIndex 0, so calling this without an argument queries MTIndex 0.
        If lKey < 0 Then
            lKey = lMTIndex
        End If

        ' Returns before the error handler runs, so a negative key leaves both the fields and the
        ' error text untouched.
        If lKey < 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' A missing row (EOF) sends control to L1 just as a real error does. The object is
            ' then cleared rather than left holding the previous record.
            If Me.LoadDataFromDB(lKey) = False Then GoTo L1
            lMTIndex = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marks the object as freshly loaded, so the next setter change moves it to OBJ_CHANGED
        ' and SaveToDB issues an UPDATE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA
        Exit Function

L1:
        ' ClearData also resets the status to OBJ_INIT. After a failed load, a SaveToDB would
        ' therefore insert the blank defaults.
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lMTIndex
        End If

        ' Example: an object loaded with MTIndex 7 calls CopyFromDB(). The key becomes 7, matches
        ' the current key, and the status is OBJ_LOADDATA. The fields are reused without a query,
        ' the key becomes -1, and the status becomes OBJ_INIT. The next SaveToDB inserts a new row
        ' and stores the new id.
        If lKey < 0 Then
            Return False
        ElseIf lKey = lMTIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA Then
            lMTIndex = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
            Return True
        ElseIf Me.LoadFromDB(lKey) = True Then
            lMTIndex = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        If G_objService.DB_IsConnect Then

            Dim strTSQL As String = ""

            ' The status alone decides the SQL. OBJ_INIT inserts, OBJ_CHANGED updates, and
            ' OBJ_LOADDATA means nothing changed, so it succeeds without touching the database.
            ' Any other status, such as OBJ_DELETE, is reported as an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT '刚刚初始化
                    strTSQL = GetInsertSQL()
                    ' MTIndex is left out of the INSERT. The key comes back from DB_GetInsertID,
                    ' and only a positive id counts as success. A value of 0 or less is treated as
                    ' a failed insert, though it is still left in lMTIndex.
                    lMTIndex = G_objService.DB_GetInsertID(strTSQL, False)
                    If lMTIndex > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGED '修改
                    strTSQL = GetUpdateSQL()
                    ' The UPDATE targets the row named by the current lMTIndex. If the key was
                    ' changed through MTIndex after loading, the update goes to that other row.
                    If G_objService.DB_ExecUpdateSQL(strTSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function

L2:
        ' Reached for connection, status, insert and update failures and for runtime errors. The
        ' object's fields and status are left as they were, so the same save can be retried.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strTSQL As String

        If lKey < 0 Then
            lKey = lMTIndex
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            ' The key is an Integer, so concatenating it can only add digits and a sign to the
            ' statement.
            strTSQL = "Delete From SysMT Where MTIndex= " & lKey

            If G_objService.DB_ExecUpdateSQL(strTSQL, False) Then
                ' On success the object returns to OBJ_INIT, and ClearData below wipes the fields.
                ' Saving afterwards would insert a blank row rather than restore the deleted one.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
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

        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Returning Nothing from a Boolean function yields False. Unlike LoadFromDB, this path
        ' does not clear the fields.
        Return Nothing
    End Function

    '模块内使用函数

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsTemp As ADODB.Recordset

        ' At most the first matching row is read; MTIndex is used here as a unique key.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SysMT Where MTIndex = " & lKey, False)

        If rsTemp.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before being
        ' stored. Each Fields name must match a SysMT column exactly. An unknown name raises an
        ' error, which L0 turns into a False result with the error text appended.
        lMTIndex = G_objService.SB_MyVal(rsTemp.Fields("MTIndex").Value)
            lShowType = G_objService.SB_MyVal(rsTemp.Fields("ShowType").Value)
            strTableName = G_objService.SB_MyTrim(rsTemp.Fields("TableName").Value)
            strMainNo = G_objService.SB_MyTrim(rsTemp.Fields("MainNo").Value)
            strSubNo = G_objService.SB_MyTrim(rsTemp.Fields("SubNo").Value)
            strMainName = G_objService.SB_MyTrim(rsTemp.Fields("MainName").Value)
            strSubName = G_objService.SB_MyTrim(rsTemp.Fields("SubName").Value)
            lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
            strMTSQLLan0 = G_objService.SB_MyTrim(rsTemp.Fields("MTSQLLan0").Value)
            strMTSQLLan1 = G_objService.SB_MyTrim(rsTemp.Fields("MTSQLLan1").Value)
            strMTSQLLan2 = G_objService.SB_MyTrim(rsTemp.Fields("MTSQLLan2").Value)
            strMTSQLLan3 = G_objService.SB_MyTrim(rsTemp.Fields("MTSQLLan3").Value)
            lFormIdxList = G_objService.SB_MyVal(rsTemp.Fields("FormIdxList").Value)
            lFormIdxRec = G_objService.SB_MyVal(rsTemp.Fields("FormIdxRec").Value)
            lCodeLength = G_objService.SB_MyVal(rsTemp.Fields("CodeLength").Value)
            strFormRecASPX = G_objService.SB_MyTrim(rsTemp.Fields("FormRecASPX").Value)
            lFormIdxQry = G_objService.SB_MyVal(rsTemp.Fields("FormIdxQry").Value)
            strOpenPara = G_objService.SB_MyTrim(rsTemp.Fields("OpenPara").Value)
            lShowFlag = G_objService.SB_MyVal(rsTemp.Fields("ShowFlag").Value)
            lOrderIdx = G_objService.SB_MyVal(rsTemp.Fields("OrderIdx").Value)
            strShowIMG = G_objService.SB_MyTrim(rsTemp.Fields("ShowIMG").Value)
            lMonthTabID = G_objService.SB_MyVal(rsTemp.Fields("MonthTabID").Value)

        Exit Function

L0:
        ' An error partway through the field reads can leave some fields from the new row and the
        ' rest from the old state. LoadFromDB then clears everything through its own handler.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Writes all twenty-one data columns on every save, not only the changed ones. Text values are
    ''' passed through SB_FormatSQLString and wrapped in single quotes, while integers are
    ''' concatenated raw. For example, ShowType 2 and key 7 give "Update SysMT Set
    ''' ShowType=2,TableName='...',...,MonthTabID=-1 Where MTIndex=7" when MonthTabID still has its
    ''' default.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strTSQL As String

        strTSQL = "Update SysMT Set "
             strTSQL = strTSQL & "ShowType=" & lShowType & ","
                strTSQL = strTSQL & "TableName='" & G_objService.SB_FormatSQLString(strTableName) & "',"
                strTSQL = strTSQL & "MainNo='" & G_objService.SB_FormatSQLString(strMainNo) & "',"
                strTSQL = strTSQL & "SubNo='" & G_objService.SB_FormatSQLString(strSubNo) & "',"
                strTSQL = strTSQL & "MainName='" & G_objService.SB_FormatSQLString(strMainName) & "',"
                strTSQL = strTSQL & "SubName='" & G_objService.SB_FormatSQLString(strSubName) & "',"
                strTSQL = strTSQL & "ValidFlag=" & lValidFlag & ","
                strTSQL = strTSQL & "MTSQLLan0='" & G_objService.SB_FormatSQLString(strMTSQLLan0) & "',"
                strTSQL = strTSQL & "MTSQLLan1='" & G_objService.SB_FormatSQLString(strMTSQLLan1) & "',"
                strTSQL = strTSQL & "MTSQLLan2='" & G_objService.SB_FormatSQLString(strMTSQLLan2) & "',"
                strTSQL = strTSQL & "MTSQLLan3='" & G_objService.SB_FormatSQLString(strMTSQLLan3) & "',"
                strTSQL = strTSQL & "FormIdxList=" & lFormIdxList & ","
                strTSQL = strTSQL & "FormIdxRec=" & lFormIdxRec & ","
                strTSQL = strTSQL & "CodeLength=" & lCodeLength & ","
                strTSQL = strTSQL & "FormRecASPX='" & G_objService.SB_FormatSQLString(strFormRecASPX) & "',"
                strTSQL = strTSQL & "FormIdxQry=" & lFormIdxQry & ","
                strTSQL = strTSQL & "OpenPara='" & G_objService.SB_FormatSQLString(strOpenPara) & "',"
                strTSQL = strTSQL & "ShowFlag=" & lShowFlag & ","
                strTSQL = strTSQL & "OrderIdx=" & lOrderIdx & ","
                strTSQL = strTSQL & "ShowIMG='" & G_objService.SB_FormatSQLString(strShowIMG) & "',"
                ' The last assignment has no trailing comma because the Where clause follows
                ' directly. A column added after it must move the comma.
                strTSQL = strTSQL & "MonthTabID=" & lMonthTabID & ""
        strTSQL = strTSQL & " Where MTIndex=" & lMTIndex

        GetUpdateSQL = strTSQL

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order and have the same length of
    ''' twenty-one entries. Adding a field means adding it to both halves, to GetUpdateSQL, to
    ''' LoadDataFromDB and to ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strTSQL As String

        strTSQL = "Insert Into SysMT ("
        strTSQL = strTSQL & "ShowType,"
                strTSQL = strTSQL & "TableName,"
                strTSQL = strTSQL & "MainNo,"
                strTSQL = strTSQL & "SubNo,"
                strTSQL = strTSQL & "MainName,"
                strTSQL = strTSQL & "SubName,"
                strTSQL = strTSQL & "ValidFlag,"
                strTSQL = strTSQL & "MTSQLLan0,"
                strTSQL = strTSQL & "MTSQLLan1,"
                strTSQL = strTSQL & "MTSQLLan2,"
                strTSQL = strTSQL & "MTSQLLan3,"
                strTSQL = strTSQL & "FormIdxList,"
                strTSQL = strTSQL & "FormIdxRec,"
                strTSQL = strTSQL & "CodeLength,"
                strTSQL = strTSQL & "FormRecASPX,"
                strTSQL = strTSQL & "FormIdxQry,"
                strTSQL = strTSQL & "OpenPara,"
                strTSQL = strTSQL & "ShowFlag,"
                strTSQL = strTSQL & "OrderIdx,"
                strTSQL = strTSQL & "ShowIMG,"
                strTSQL = strTSQL & "MonthTabID"
        ' From here the values follow the column order above. Quoted entries are the string fields
        ' and unquoted ones the integers, the same split GetUpdateSQL uses.
        strTSQL = strTSQL & ") Values("
                strTSQL = strTSQL & lShowType & ","
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strTableName) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMainNo) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strSubNo) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMainName) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strSubName) & "',"
                strTSQL = strTSQL & lValidFlag & ","
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMTSQLLan0) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMTSQLLan1) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMTSQLLan2) & "',"
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strMTSQLLan3) & "',"
                strTSQL = strTSQL & lFormIdxList & ","
                strTSQL = strTSQL & lFormIdxRec & ","
                strTSQL = strTSQL & lCodeLength & ","
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strFormRecASPX) & "',"
                strTSQL = strTSQL & lFormIdxQry & ","
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strOpenPara) & "',"
                strTSQL = strTSQL & lShowFlag & ","
                strTSQL = strTSQL & lOrderIdx & ","
                strTSQL = strTSQL & "'" & G_objService.SB_FormatSQLString(strShowIMG) & "',"
                strTSQL = strTSQL & lMonthTabID & ""
        strTSQL = strTSQL & ")"

        GetInsertSQL = strTSQL

    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
        lMTIndex = 0
        lShowType = 0
        strTableName = ""
        strMainNo = ""
        strSubNo = ""
        strMainName = ""
        strSubName = ""
        lValidFlag = 0
        strMTSQLLan0 = ""
        strMTSQLLan1 = ""
        strMTSQLLan2 = ""
        strMTSQLLan3 = ""
        lFormIdxList = 0
        lFormIdxRec = 0
        lCodeLength = 0
        strFormRecASPX = ""
        lFormIdxQry = 0
        strOpenPara = ""
        lShowFlag = 0
        lOrderIdx = 0
        strShowIMG = ""
        ' MonthTabID defaults to -1, while every other integer field, including the key, defaults
        ' to 0. That default is what a blank insert writes for this column.
        lMonthTabID = -1

    End Sub

    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded object becomes OBJ_CHANGED. An OBJ_INIT object stays OBJ_INIT so its first
    ''' save is still an insert. OBJ_CHANGED and OBJ_DELETE are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT '刚刚初始化
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGED '修改
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADDATA
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETE
        End Select
    End Sub

End Class
