' Holds one row of the SysFormList table in memory and moves it to and from the database through
' G_objService, which SetService installs only when the service reports a live connection.
' lObjStatus drives persistence. LoadFromDB and a successful save leave it at OBJ_SHOW, and a
' property setter that changes a value moves OBJ_SHOW to OBJ_UPDATE through ChangeObjStatus.
' ClearData, Delete and CopyFromDB put it at OBJ_NEW. SaveToDB reads that status to choose between
' an INSERT from GetInsertSQL, an UPDATE from GetUpdateSQL, or no statement. LoadFromDB, SaveToDB
' and Delete trap runtime errors, return False and append text to ErrorMessage.
Imports Fennoza.CalvoBex.SysConst

Public Class SysFormList
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB. Only ChangeObjStatus, the ObjStatus setter and the load,
    ''' save, copy, delete and clear paths change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Accumulates messages: each failure path appends to it, and nothing in this class resets it,
    ''' ClearData included. It can therefore still hold text from earlier failures.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. A negative value means no key (CopyFromDB sets -1). ClearData sets
    ''' 0, which the negative-key checks still accept as a usable key.
    ''' </summary>
    Private lFormListIndex As Integer
    ''' <summary>
    ''' Each field from here down mirrors the SysFormList column of the same name. LoadDataFromDB,
    ''' GetUpdateSQL, GetInsertSQL and ClearData each list them all, so a new column has to be added
    ''' in all four places as well as given a property.
    ''' </summary>
    Private lFormType As Integer
    Private strDescription As String
    Private strFormName As String
    Private strAllTable As String
    Private strTableRelation As String
    Private strWhereString As String
    Private strOrderByString As String
    Private strGroupByString As String
    Private lPvValIndex As Integer
    Private lPvBitIndex As Integer
    Private lTempletIndex As Integer
    Private lPreviligeFlag As Integer
    Private lPvFormFlag As Integer
    Private strSPName As String
    Private lFormShowIdx As Integer
    Private lPrvStatusFlag As Integer
    Private strTotalCols As String
    Private lFormCaptionIdx As Integer
    Private lFrameIndex As Integer
    Private lDoNewUpdate As Integer
    Private strFormScript As String

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns objSvc to G_objService only when it reports a connection. On False the previous
    ''' G_objService stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then

            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Unlike the data setters, this assigns directly without ChangeObjStatus, so a caller
            ' can force any state. That includes OBJ_LOAD, which SaveToDB rejects.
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

    Public Property FormListIndex() As Integer
        Get
            Return lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not call ChangeObjStatus. Pointing an OBJ_SHOW object at
            ' another key and calling SaveToDB therefore runs no statement. Under OBJ_UPDATE, the
            ' row at the new key is rewritten.
            lFormListIndex = Value
        End Set
    End Property

    Public Property FormType() As Integer
        Get
            Return lFormType
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter below follows this pattern: only a real change calls
            ' ChangeObjStatus, so assigning the current value leaves an OBJ_SHOW object unchanged.
            ' For the String properties, VB's <> treats Nothing and "" as equal.
            If (lFormType <> Value) Then
                lFormType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal Value As String)
            If (strDescription <> Value) Then
                strDescription = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormName() As String
        Get
            Return strFormName
        End Get
        Set(ByVal Value As String)
            If (strFormName <> Value) Then
                strFormName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllTable() As String
        Get
            Return strAllTable
        End Get
        Set(ByVal Value As String)
            If (strAllTable <> Value) Then
                strAllTable = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TableRelation() As String
        Get
            Return strTableRelation
        End Get
        Set(ByVal Value As String)
            If (strTableRelation <> Value) Then
                strTableRelation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WhereString() As String
        Get
            Return strWhereString
        End Get
        Set(ByVal Value As String)
            If (strWhereString <> Value) Then
                strWhereString = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderByString() As String
        Get
            Return strOrderByString
        End Get
        Set(ByVal Value As String)
            If (strOrderByString <> Value) Then
                strOrderByString = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GroupByString() As String
        Get
            Return strGroupByString
        End Get
        Set(ByVal Value As String)
            If (strGroupByString <> Value) Then
                strGroupByString = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvValIndex() As Integer
        Get
            Return lPvValIndex
        End Get
        Set(ByVal Value As Integer)
            If (lPvValIndex <> Value) Then
                lPvValIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvBitIndex() As Integer
        Get
            Return lPvBitIndex
        End Get
        Set(ByVal Value As Integer)
            If (lPvBitIndex <> Value) Then
                lPvBitIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TempletIndex() As Integer
        Get
            Return lTempletIndex
        End Get
        Set(ByVal Value As Integer)
            If (lTempletIndex <> Value) Then
                lTempletIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreviligeFlag() As Integer
        Get
            Return lPreviligeFlag
        End Get
        Set(ByVal Value As Integer)
            If (lPreviligeFlag <> Value) Then
                lPreviligeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvFormFlag() As Integer
        Get
            Return lPvFormFlag
        End Get
        Set(ByVal Value As Integer)
            If (lPvFormFlag <> Value) Then
                lPvFormFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SPName() As String
        Get
            Return strSPName
        End Get
        Set(ByVal Value As String)
            If (strSPName <> Value) Then
                strSPName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormShowIdx() As Integer
        Get
            Return lFormShowIdx
        End Get
        Set(ByVal Value As Integer)
            If (lFormShowIdx <> Value) Then
                lFormShowIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvStatusFlag() As Integer
        Get
            Return lPrvStatusFlag
        End Get
        Set(ByVal Value As Integer)
            If (lPrvStatusFlag <> Value) Then
                lPrvStatusFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalCols() As String
        Get
            Return strTotalCols
        End Get
        Set(ByVal Value As String)
            If (strTotalCols <> Value) Then
                strTotalCols = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormCaptionIdx() As Integer
        Get
            Return lFormCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If (lFormCaptionIdx <> Value) Then
                lFormCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrameIndex() As Integer
        Get
            Return lFrameIndex
        End Get
        Set(ByVal Value As Integer)
            If (lFrameIndex <> Value) Then
                lFrameIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DoNewUpdate() As Integer
        Get
            Return lDoNewUpdate
        End Get
        Set(ByVal Value As Integer)
            If (lDoNewUpdate <> Value) Then
                lDoNewUpdate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FormScript() As String
        Get
            Return strFormScript
        End Get
        Set(ByVal Value As String)
            If (strFormScript <> Value) Then
                strFormScript = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' With no argument the current key is used. For example, after the constructor's ClearData
        ' the key is 0, so LoadFromDB() queries FormListIndex = 0. Only a negative key on both
        ' checks returns False before any database work, and that exit leaves the fields and
        ' ErrorMessage as they were.
        If (lKey < 0) Then lKey = lFormListIndex
        If (lKey < 0) Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' A missing row and a trapped error inside LoadDataFromDB both end at L1.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            lFormListIndex = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful load, so a freshly loaded object counts as unchanged.
        lObjStatus = SysObjStatusConstants.OBJ_SHOW

        Exit Function
L1:
        ' On any failure the partly filled fields are wiped, which also drops the key to 0 and the
        ' status to OBJ_NEW. A failed load thus leaves no mix of old and new values.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key fallback as LoadFromDB. A previous copy leaves the key at -1, so calling again
        ' without an argument returns False.
        If (lKey < 0) Then lKey = lFormListIndex
        If (lKey < 0) Then Return False

        ' When this same record is already shown, it becomes OBJ_NEW without a reload. The
        ' fields stay and, as on the reload path, the key is dropped.
        If (lKey = lFormListIndex) _
            And (lObjStatus = SysObjStatusConstants.OBJ_SHOW) Then
            lFormListIndex = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            Return True
        End If

        ' Loading another key leaves the object at OBJ_SHOW. It is then switched to OBJ_NEW so the
        ' next SaveToDB inserts a new row instead of updating the source row. If the load fails,
        ' LoadFromDB has already cleared the fields.
        If LoadFromDB(lKey) Then
            lFormListIndex = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            Return True
        End If

        Return False
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQLCmd As String
        If G_objService.DB_IsConnect Then
            ' The status decides the statement. For example, a loaded row whose Description was
            ' then changed is OBJ_UPDATE and gets an UPDATE keyed on lFormListIndex. An untouched
            ' OBJ_SHOW row needs no statement and counts as saved.
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_NEW
                    strSQLCmd = GetInsertSQL()
                    ' The returned id becomes the key before it is checked. After a failed insert
                    ' the key holds whatever DB_GetInsertID returned, and the status stays
                    ' OBJ_NEW.
                    lFormListIndex = G_objService.DB_GetInsertID(strSQLCmd, False)
                    If lFormListIndex > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJ_SHOW
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_UPDATE
                    strSQLCmd = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                        lObjStatus = SysObjStatusConstants.OBJ_SHOW
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_SHOW
                    SaveToDB = True
                ' OBJ_LOAD and any other status value are rejected here.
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
        ' Unlike LoadFromDB's handler, this keeps the fields and status, so the caller can retry
        ' the save with the same data.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQLCmd As String
        ' Same key fallback as LoadFromDB, except that a missing key sets a message before
        ' returning.
        If (lKey < 0) Then lKey = lFormListIndex

        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key goes in unquoted as a number. The current object is cleared below whichever
            ' key is deleted, even a key other than its own.
            strSQLCmd = "Delete From SysFormList Where FormListIndex= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                lObjStatus = SysObjStatusConstants.OBJ_NEW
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

        ' After a successful delete the fields are reset, leaving a blank OBJ_NEW object with key
        ' 0. The failure paths jump past this and keep the data.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '++++++++++++++++++++++++++++++++++Private Section
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0
        Dim MyRs As ADODB.Recordset
        Dim strSQLCmd As String

        ' Fetches the row for lKey. An empty result returns False without setting a message, so
        ' LoadFromDB's error text then comes only from ErrorToString.
        strSQLCmd = "Select * From SysFormList" _
                    & " Where FormListIndex = " & CStr(lKey)

        MyRs = G_objService.DB_ExecSelectSQL(strSQLCmd, False)
        If MyRs.EOF Then
            Return False
        End If

        ' The return value is set before the field reads. A conversion error partway through still
        ' lands in L0, which returns False and leaves the fields read so far in place until the
        ' caller's ClearData.
        LoadDataFromDB = True
        ' Numeric columns pass through SB_MyVal and then CInt, and string columns through
        ' SB_MyTrim. A value outside the Integer range makes CInt raise an error, which goes to
        ' L0.
        lFormListIndex = CInt(G_objService.SB_MyVal(MyRs.Fields("FormListIndex").Value))
        lFormType = CInt(G_objService.SB_MyVal(MyRs.Fields("FormType").Value))
        strDescription = G_objService.SB_MyTrim(MyRs.Fields("Description").Value)
        strFormName = G_objService.SB_MyTrim(MyRs.Fields("FormName").Value)
        strAllTable = G_objService.SB_MyTrim(MyRs.Fields("AllTable").Value)
        strTableRelation = G_objService.SB_MyTrim(MyRs.Fields("TableRelation").Value)
        strWhereString = G_objService.SB_MyTrim(MyRs.Fields("WhereString").Value)
        strOrderByString = G_objService.SB_MyTrim(MyRs.Fields("OrderByString").Value)
        strGroupByString = G_objService.SB_MyTrim(MyRs.Fields("GroupByString").Value)
        lPvValIndex = CInt(G_objService.SB_MyVal(MyRs.Fields("PvValIndex").Value))
        lPvBitIndex = CInt(G_objService.SB_MyVal(MyRs.Fields("PvBitIndex").Value))
        lTempletIndex = CInt(G_objService.SB_MyVal(MyRs.Fields("TempletIndex").Value))
        lPreviligeFlag = CInt(G_objService.SB_MyVal(MyRs.Fields("PreviligeFlag").Value))
        lPvFormFlag = CInt(G_objService.SB_MyVal(MyRs.Fields("PvFormFlag").Value))
        strSPName = G_objService.SB_MyTrim(MyRs.Fields("SPName").Value)
        lFormShowIdx = CInt(G_objService.SB_MyVal(MyRs.Fields("FormShowIdx").Value))
        lPrvStatusFlag = CInt(G_objService.SB_MyVal(MyRs.Fields("PrvStatusFlag").Value))
        strTotalCols = G_objService.SB_MyTrim(MyRs.Fields("TotalCols").Value)
        lFormCaptionIdx = CInt(G_objService.SB_MyVal(MyRs.Fields("FormCaptionIdx").Value))
        lFrameIndex = CInt(G_objService.SB_MyVal(MyRs.Fields("FrameIndex").Value))
        lDoNewUpdate = CInt(G_objService.SB_MyVal(MyRs.Fields("DoNewUpdate").Value))
        strFormScript = G_objService.SB_MyTrim(MyRs.Fields("FormScript").Value)

        ' The status is not set here. LoadFromDB sets OBJ_SHOW after this returns True.
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQLCmd As String
        ' Builds one assignment per column in a fixed order. Integer fields go in bare through
        ' CStr, so lFormType = 3 gives FormType=3. String fields pass through SB_FormatSQLString
        ' and are wrapped in single quotes. FormListIndex is never assigned; it appears only in
        ' the WHERE clause.
        strSQLCmd = "Update SysFormList Set "
        strSQLCmd = strSQLCmd & "FormType=" & CStr(lFormType) & ","
        strSQLCmd = strSQLCmd & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQLCmd = strSQLCmd & "FormName='" & G_objService.SB_FormatSQLString(strFormName) & "',"
        strSQLCmd = strSQLCmd & "AllTable='" & G_objService.SB_FormatSQLString(strAllTable) & "',"
        strSQLCmd = strSQLCmd & "TableRelation='" & G_objService.SB_FormatSQLString(strTableRelation) & "',"
        strSQLCmd = strSQLCmd & "WhereString='" & G_objService.SB_FormatSQLString(strWhereString) & "',"
        strSQLCmd = strSQLCmd & "OrderByString='" & G_objService.SB_FormatSQLString(strOrderByString) & "',"
        strSQLCmd = strSQLCmd & "GroupByString='" & G_objService.SB_FormatSQLString(strGroupByString) & "',"
        strSQLCmd = strSQLCmd & "PvValIndex=" & CStr(lPvValIndex) & ","
        strSQLCmd = strSQLCmd & "PvBitIndex=" & CStr(lPvBitIndex) & ","
        strSQLCmd = strSQLCmd & "TempletIndex=" & CStr(lTempletIndex) & ","
        strSQLCmd = strSQLCmd & "PreviligeFlag=" & CStr(lPreviligeFlag) & ","
        strSQLCmd = strSQLCmd & "PvFormFlag=" & CStr(lPvFormFlag) & ","
        strSQLCmd = strSQLCmd & "SPName='" & G_objService.SB_FormatSQLString(strSPName) & "',"
        strSQLCmd = strSQLCmd & "FormShowIdx=" & CStr(lFormShowIdx) & ","
        strSQLCmd = strSQLCmd & "PrvStatusFlag=" & CStr(lPrvStatusFlag) & ","
        strSQLCmd = strSQLCmd & "TotalCols='" & G_objService.SB_FormatSQLString(strTotalCols) & "',"
        strSQLCmd = strSQLCmd & "FormCaptionIdx=" & CStr(lFormCaptionIdx) & ","
        strSQLCmd = strSQLCmd & "FrameIndex=" & CStr(lFrameIndex) & ","
        strSQLCmd = strSQLCmd & "DoNewUpdate=" & CStr(lDoNewUpdate) & ","
        ' The last column has no trailing comma, so a column added after it must add the comma
        ' here.
        strSQLCmd = strSQLCmd & "FormScript='" & G_objService.SB_FormatSQLString(strFormScript) & "'"

        ' The key comes from the current object, so it must still point at the loaded row while
        ' the status is OBJ_UPDATE.
        strSQLCmd = strSQLCmd & " Where FormListIndex=" & CStr(lFormListIndex)
        GetUpdateSQL = strSQLCmd
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQLCmd As String
        ' The column list and the value list must stay in the same order, since values are matched
        ' by position. FormListIndex is left out; SaveToDB takes the new key from DB_GetInsertID
        ' instead.
        strSQLCmd = "Insert Into SysFormList ("
        strSQLCmd = strSQLCmd & "FormType,"
        strSQLCmd = strSQLCmd & "Description,"
        strSQLCmd = strSQLCmd & "FormName,"
        strSQLCmd = strSQLCmd & "AllTable,"
        strSQLCmd = strSQLCmd & "TableRelation,"
        strSQLCmd = strSQLCmd & "WhereString,"
        strSQLCmd = strSQLCmd & "OrderByString,"
        strSQLCmd = strSQLCmd & "GroupByString,"
        strSQLCmd = strSQLCmd & "PvValIndex,"
        strSQLCmd = strSQLCmd & "PvBitIndex,"
        strSQLCmd = strSQLCmd & "TempletIndex,"
        strSQLCmd = strSQLCmd & "PreviligeFlag,"
        strSQLCmd = strSQLCmd & "PvFormFlag,"
        strSQLCmd = strSQLCmd & "SPName,"
        strSQLCmd = strSQLCmd & "FormShowIdx,"
        strSQLCmd = strSQLCmd & "PrvStatusFlag,"
        strSQLCmd = strSQLCmd & "TotalCols,"
        strSQLCmd = strSQLCmd & "FormCaptionIdx,"
        strSQLCmd = strSQLCmd & "FrameIndex,"
        strSQLCmd = strSQLCmd & "DoNewUpdate,"
        strSQLCmd = strSQLCmd & "FormScript"
        ' Values follow the same rule as GetUpdateSQL: numbers bare, and strings formatted and
        ' quoted.
        strSQLCmd = strSQLCmd & ") Values("
        strSQLCmd = strSQLCmd & CStr(lFormType) & ","
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strFormName) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strAllTable) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strTableRelation) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strWhereString) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strOrderByString) & "',"
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strGroupByString) & "',"
        strSQLCmd = strSQLCmd & CStr(lPvValIndex) & ","
        strSQLCmd = strSQLCmd & CStr(lPvBitIndex) & ","
        strSQLCmd = strSQLCmd & CStr(lTempletIndex) & ","
        strSQLCmd = strSQLCmd & CStr(lPreviligeFlag) & ","
        strSQLCmd = strSQLCmd & CStr(lPvFormFlag) & ","
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strSPName) & "',"
        strSQLCmd = strSQLCmd & CStr(lFormShowIdx) & ","
        strSQLCmd = strSQLCmd & CStr(lPrvStatusFlag) & ","
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strTotalCols) & "',"
        strSQLCmd = strSQLCmd & CStr(lFormCaptionIdx) & ","
        strSQLCmd = strSQLCmd & CStr(lFrameIndex) & ","
        strSQLCmd = strSQLCmd & CStr(lDoNewUpdate) & ","
        strSQLCmd = strSQLCmd & "'" & G_objService.SB_FormatSQLString(strFormScript) & "'"
        strSQLCmd = strSQLCmd & ")"
        GetInsertSQL = strSQLCmd
    End Function

    ''' <summary>
    ''' Resets every column field to 0 or an empty string and the status to OBJ_NEW. The
    ''' constructor, the failed-load path and Delete all rely on it to blank the object.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJ_NEW
        ' The key is reset to 0 rather than -1, so it still passes the negative-key checks in
        ' LoadFromDB and Delete.
        lFormListIndex = 0
        lFormType = 0
        strDescription = ""
        strFormName = ""
        strAllTable = ""
        strTableRelation = ""
        strWhereString = ""
        strOrderByString = ""
        strGroupByString = ""
        lPvValIndex = 0
        lPvBitIndex = 0
        lTempletIndex = 0
        lPreviligeFlag = 0
        lPvFormFlag = 0
        strSPName = ""
        lFormShowIdx = 0
        lPrvStatusFlag = 0
        strTotalCols = ""
        lFormCaptionIdx = 0
        lFrameIndex = 0
        lDoNewUpdate = 0
        strFormScript = ""
    End Sub

    ''' <summary>
    ''' Called from the constructor, so a new object starts as a blank OBJ_NEW record that SaveToDB
    ''' would insert.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Marks the object as changed after a field edit. Only OBJ_SHOW moves, to OBJ_UPDATE. OBJ_NEW
    ''' stays new so the edit is still inserted, OBJ_UPDATE is already marked, and OBJ_LOAD or any
    ''' other status is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_NEW
            Case SysObjStatusConstants.OBJ_UPDATE
            Case SysObjStatusConstants.OBJ_SHOW
                lObjStatus = SysObjStatusConstants.OBJ_UPDATE
            Case SysObjStatusConstants.OBJ_LOAD
        End Select
    End Sub

End Class
