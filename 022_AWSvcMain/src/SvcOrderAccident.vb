' Keeps one row of the SvcOrderAccident table in memory as private fields and moves it to and from
' the database through the server held in G_objService. Construction and ClearData put the object
' in the Copy state with AccidentID -1. LoadFromDB fills the fields from a row and marks the
' object Locate, and any setter that really changes a value turns Locate into Change. SaveToDB
' then picks its action from that state: an INSERT for Copy, an UPDATE for Change, and nothing for
' Locate. CopyFromDB and Delete reuse these states so that the next save inserts a fresh row. The
' database methods report failure by returning False, usually with text appended to ErrorMessage,
' instead of raising.
Option Strict On
Option Explicit On

Imports ADODB

''' <summary>
''' Every database call here goes through G_objService, so a connected server has to be in place
''' before LoadFromDB, SaveToDB or Delete is used. The CopyFromDB shortcut is the one path that
''' touches no database.
''' </summary>
Public Class SvcOrderAccident
    Inherits CalvoBex.SysBaseCargo

    '对象的当前状态,对象状态请参见SysConst模块中的定义
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '出错信息
    Private strErrorMsg As String

    '事故单格式. Ver:001 09/22/2007

    '送运事故Sheet(SvcOrderAccident)
    '[AccidentID]
    '[OrderBillID]
    '[TruckBillID]
    '[ConBillID]
    '[TrkCarBillID]
    '[ExPressID]
    '[AcdInnerType]
    '[AcdCompLevel]
    '[AcdCompType]
    '[AcdCompObjNo]
    '[AcdCompSen]
    '[AcdCompPerson]
    '[AcdBadFlag]
    '[AcdBadLevel]
    '[AcdBadType]
    '[AcdBadValue]
    '[AcdBadFeePre]
    '[AcdBadFeeFact]
    '[AcdBadNote]
    '[AcdType]
    '[AcdSatiLevel]
    '[AcdReson]
    '[AcdAdvise]
    '[AcdPoint]
    '[AcdNote]
    '[MakingPerson]
    '[MakingDate]
    '[AcdOpPoint]
    '[AcdFromCompObj]

    Private lAccidentID As Integer
    ''' <summary>
    ''' Each field from here down mirrors the same-named column. LoadDataFromDB, GetUpdateSQL,
    ''' GetInsertSQL and ClearData each list these fields by hand, so a new column has to be added
    ''' in all four places.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lTruckBillID As Integer
    Private lConBillID As Integer
    Private lTrkCarBillID As Integer
    Private lExPressID As Integer
    Private lAcdInnerType As Integer
    Private lAcdCompLevel As Integer
    Private strAcdCompType As String
    Private strAcdCompObjNo As String
    Private strAcdCompSen As String
    Private strAcdCompPerson As String
    Private lAcdBadFlag As Integer
    Private lAcdBadLevel As Integer
    Private strAcdBadType As String
    Private cAcdBadValue As Decimal
    Private cAcdBadFeePre As Decimal
    Private cAcdBadFeeFact As Decimal
    Private strAcdBadNote As String
    Private lAcdType As Integer
    Private lAcdSatiLevel As Integer
    Private strAcdReson As String
    Private strAcdAdvise As String
    Private cAcdPoint As Decimal
    Private strAcdNote As String
    Private strMakingPerson As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and that value is what gets written when a new record is
    ''' saved without setting MakingDate.
    ''' </summary>
    Private dtMakingDate As Date
    Private cAcdOpPoint As Decimal
    Private lAcdFromCompObj As Integer

    ''' <summary>
    ''' Goes through SetDefaultNew to ClearData, so a fresh object is in the Copy state with
    ''' AccidentID -1. Calling SaveToDB straight away inserts a row of default values.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    '设置本对象所依附的服务器,如果设置失败则返回False
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server is accepted. On False the previous G_objService is kept
        ' unchanged.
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
            ' Writes the state directly, without the transitions that ChangeObjStatus applies. A
            ' caller can, for example, force Change on a located object to make SaveToDB issue an
            ' UPDATE.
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
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key on a
    ''' located object leaves it Locate, so SaveToDB writes nothing; on a Change object, the next
    ''' UPDATE targets the new key. This is also the default key for LoadFromDB, CopyFromDB and
    ''' Delete when they get no argument.
    ''' </summary>
    Public Property AccidentID() As Integer
        Get
            Return lAccidentID
        End Get
        Set(ByVal Value As Integer)
            lAccidentID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' The inequality test keeps a same-value assignment from marking the object changed.
            ' Every data setter below follows the same pattern.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            Return lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCarBillID() As Integer
        Get
            Return lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExPressID() As Integer
        Get
            Return lExPressID
        End Get
        Set(ByVal Value As Integer)
            If lExPressID <> Value Then
                lExPressID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdInnerType() As Integer
        Get
            Return lAcdInnerType
        End Get
        Set(ByVal Value As Integer)
            If lAcdInnerType <> Value Then
                lAcdInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCompLevel() As Integer
        Get
            Return lAcdCompLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdCompLevel <> Value Then
                lAcdCompLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCompType() As String
        Get
            Return strAcdCompType
        End Get
        Set(ByVal Value As String)
            If strAcdCompType <> Value Then
                strAcdCompType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCompObjNo() As String
        Get
            Return strAcdCompObjNo
        End Get
        Set(ByVal Value As String)
            If strAcdCompObjNo <> Value Then
                strAcdCompObjNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCompSen() As String
        Get
            Return strAcdCompSen
        End Get
        Set(ByVal Value As String)
            If strAcdCompSen <> Value Then
                strAcdCompSen = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdCompPerson() As String
        Get
            Return strAcdCompPerson
        End Get
        Set(ByVal Value As String)
            If strAcdCompPerson <> Value Then
                strAcdCompPerson = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadFlag() As Integer
        Get
            Return lAcdBadFlag
        End Get
        Set(ByVal Value As Integer)
            If lAcdBadFlag <> Value Then
                lAcdBadFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadLevel() As Integer
        Get
            Return lAcdBadLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdBadLevel <> Value Then
                lAcdBadLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadType() As String
        Get
            Return strAcdBadType
        End Get
        Set(ByVal Value As String)
            If strAcdBadType <> Value Then
                strAcdBadType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadValue() As Decimal
        Get
            Return cAcdBadValue
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality compares values, so assigning 1.00 over 1.0 counts as no change and
            ' leaves the status alone.
            If cAcdBadValue <> Value Then
                cAcdBadValue = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadFeePre() As Decimal
        Get
            Return cAcdBadFeePre
        End Get
        Set(ByVal Value As Decimal)
            If cAcdBadFeePre <> Value Then
                cAcdBadFeePre = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadFeeFact() As Decimal
        Get
            Return cAcdBadFeeFact
        End Get
        Set(ByVal Value As Decimal)
            If cAcdBadFeeFact <> Value Then
                cAcdBadFeeFact = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdBadNote() As String
        Get
            Return strAcdBadNote
        End Get
        Set(ByVal Value As String)
            If strAcdBadNote <> Value Then
                strAcdBadNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdType() As Integer
        Get
            Return lAcdType
        End Get
        Set(ByVal Value As Integer)
            If lAcdType <> Value Then
                lAcdType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdSatiLevel() As Integer
        Get
            Return lAcdSatiLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdSatiLevel <> Value Then
                lAcdSatiLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdReson() As String
        Get
            Return strAcdReson
        End Get
        Set(ByVal Value As String)
            If strAcdReson <> Value Then
                strAcdReson = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdAdvise() As String
        Get
            Return strAcdAdvise
        End Get
        Set(ByVal Value As String)
            If strAcdAdvise <> Value Then
                strAcdAdvise = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdPoint() As Decimal
        Get
            Return cAcdPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPoint <> Value Then
                cAcdPoint = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdNote() As String
        Get
            Return strAcdNote
        End Get
        Set(ByVal Value As String)
            If strAcdNote <> Value Then
                strAcdNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPerson() As String
        Get
            Return strMakingPerson
        End Get
        Set(ByVal Value As String)
            If strMakingPerson <> Value Then
                strMakingPerson = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' The full Date is compared, including the time part. Setting the same day with a
            ' different time therefore marks a located object as changed.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdOpPoint() As Decimal
        Get
            Return cAcdOpPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdOpPoint <> Value Then
                cAcdOpPoint = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AcdFromCompObj() As Integer
        Get
            Return lAcdFromCompObj
        End Get
        Set(ByVal Value As Integer)
            If lAcdFromCompObj <> Value Then
                lAcdFromCompObj = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument, this reloads the row named by AccidentID. A key that is still negative,
    ''' such as the -1 left by ClearData, returns False without touching the fields or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lAccidentID
        End If
        If lKey < 0 Then Return False
        '说明:该函数只能从数据库中加载对象数据,并定位到对象上
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every column except the key, so AccidentID is set here only
            ' once the row was found.
            If LoadDataFromDB(lKey) Then
                lAccidentID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This is reached only on success. It marks the fields as matching the stored row, so
        ' later setter calls move the object to Change.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Locate
        Exit Function
L1:
        ' Any failure, including a missing row, wipes the fields with ClearData, so a partly
        ' filled object never survives and the object falls back to Copy with AccidentID -1.
        ' ErrorToString text is then appended to whatever ErrorMessage already holds.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Loads the source row and then drops its key, so the following SaveToDB inserts a duplicate
    ''' record. For example, CopyFromDB(15) followed by SaveToDB leaves row 15 untouched and gives
    ''' this object the new identity returned by the insert.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lAccidentID
        If lKey < 0 Then Return False
        ' This is a shortcut when the object is already located on the wanted key. It skips the
        ' reload and drops the source key as the normal path does; SaveToDB sets the new identity
        ' after the insert.
        If lKey = lAccidentID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Locate Then
            lAccidentID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
            Return True
        End If
        ' If this fails, LoadFromDB has already cleared the fields, so the object is left in Copy
        ' with default values.
        If LoadFromDB(lKey) Then
            lAccidentID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The action is chosen only by lObjStatus, which moves only through the setters, LoadFromDB,
    ''' CopyFromDB, Delete, ClearData or ObjStatus. A located object returns True without running
    ''' any SQL.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        '说明:保存对象
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Copy
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT, and its result becomes the key. Only a value
                    ' above zero is accepted. Otherwise the status stays Copy while the key keeps
                    ' the returned value, so calling SaveToDB again attempts another insert.
                    lAccidentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccidentID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Locate
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.Change
                    strSQL = GetUpdateSQL()
                    ' The UPDATE uses lAccidentID as its Where key. If it fails, the status stays
                    ' Change, so a later SaveToDB retries the same update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Locate
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.Locate
                    SaveToDB = True
                ' Destroy, and any state other than the three above, ends here with an error and
                ' returns False.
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
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by AccidentID when no key is given. A negative key sets the
    ''' prompt message and returns False before any database access.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        '说明:删除对象
        If lKey < 0 Then lKey = lAccidentID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The key is an Integer already checked to be non-negative, so only digits are
            ' appended to the statement.
            strSQL = "Delete From SvcOrderAccident Where AccidentID= " & lKey
            ' Success here is whatever DB_ExecUpdateSQL reports. Whether a matching row existed is
            ' not checked.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy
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
        ' ClearData runs after every successful delete, even when an explicit key differs from
        ' AccidentID, so this object's own data is always wiped. For example, an object holding
        ' row 8 that calls Delete(9) ends with AccidentID -1 and all defaults.
        Call ClearData()
        Exit Function
L1:
        ' A failed delete skips ClearData, so the fields and status stay as they were, apart from
        ' the message.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Copies one row into the fields without touching lObjStatus or lAccidentID; the caller owns
    ''' the key and the state change. An empty result set returns False and leaves the fields as
    ''' they were.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        '说明:加载数据
        LoadDataFromDB = False
        Dim rsTemp As Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderAccident Where AccidentID = " & lKey, False)
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If
        ' This is set to True before the field reads. If any read raises, the handler at L0 turns
        ' it back to False, but fields read before the error keep their new values, which is why
        ' LoadFromDB clears the object on False.
        LoadDataFromDB = True

        ' Numeric columns go through SB_MyVal and are converted to the field's type with CType.
        ' String columns go through SB_MyTrim and the date through DB_MyDate, so each column has
        ' to match the type of its field.
        lOrderBillID = CType(G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value), Integer)
        lTruckBillID = CType(G_objService.SB_MyVal(rsTemp.Fields("TruckBillID").Value), Integer)
        lConBillID = CType(G_objService.SB_MyVal(rsTemp.Fields("ConBillID").Value), Integer)
        lTrkCarBillID = CType(G_objService.SB_MyVal(rsTemp.Fields("TrkCarBillID").Value), Integer)
        lExPressID = CType(G_objService.SB_MyVal(rsTemp.Fields("ExPressID").Value), Integer)
        lAcdInnerType = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdInnerType").Value), Integer)
        lAcdCompLevel = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdCompLevel").Value), Integer)
        strAcdCompType = G_objService.SB_MyTrim(rsTemp.Fields("AcdCompType").Value)
        strAcdCompObjNo = G_objService.SB_MyTrim(rsTemp.Fields("AcdCompObjNo").Value)
        strAcdCompSen = G_objService.SB_MyTrim(rsTemp.Fields("AcdCompSen").Value)
        strAcdCompPerson = G_objService.SB_MyTrim(rsTemp.Fields("AcdCompPerson").Value)
        lAcdBadFlag = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdBadFlag").Value), Integer)
        lAcdBadLevel = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdBadLevel").Value), Integer)
        strAcdBadType = G_objService.SB_MyTrim(rsTemp.Fields("AcdBadType").Value)
        cAcdBadValue = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdBadValue").Value), Decimal)
        cAcdBadFeePre = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdBadFeePre").Value), Decimal)
        cAcdBadFeeFact = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdBadFeeFact").Value), Decimal)
        strAcdBadNote = G_objService.SB_MyTrim(rsTemp.Fields("AcdBadNote").Value)
        lAcdType = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdType").Value), Integer)
        lAcdSatiLevel = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdSatiLevel").Value), Integer)
        strAcdReson = G_objService.SB_MyTrim(rsTemp.Fields("AcdReson").Value)
        strAcdAdvise = G_objService.SB_MyTrim(rsTemp.Fields("AcdAdvise").Value)
        cAcdPoint = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdPoint").Value), Decimal)
        strAcdNote = G_objService.SB_MyTrim(rsTemp.Fields("AcdNote").Value)
        strMakingPerson = G_objService.SB_MyTrim(rsTemp.Fields("MakingPerson").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        cAcdOpPoint = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdOpPoint").Value), Decimal)
        lAcdFromCompObj = CType(G_objService.SB_MyVal(rsTemp.Fields("AcdFromCompObj").Value), Integer)
        rsTemp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTemp is still Nothing if DB_ExecSelectSQL itself raised, hence the check. The empty,
        ' success and error exits all close an open recordset.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Writes every column except AccidentID, which appears only in the Where clause. With
    ''' lAccidentID 15 and lOrderBillID 12, the text starts with Update SvcOrderAccident Set
    ''' OrderBillID=12, and ends with Where AccidentID=15.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderAccident Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        strSQL = strSQL & "ConBillID=" & lConBillID & ","
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strSQL = strSQL & "ExPressID=" & lExPressID & ","
        strSQL = strSQL & "AcdInnerType=" & lAcdInnerType & ","
        strSQL = strSQL & "AcdCompLevel=" & lAcdCompLevel & ","
        ' String columns are wrapped in single quotes after passing through SB_FormatSQLString,
        ' while numeric columns are appended bare. A new string column needs the same treatment in
        ' both this method and GetInsertSQL.
        strSQL = strSQL & "AcdCompType='" & G_objService.SB_FormatSQLString(strAcdCompType) & "',"
        strSQL = strSQL & "AcdCompObjNo='" & G_objService.SB_FormatSQLString(strAcdCompObjNo) & "',"
        strSQL = strSQL & "AcdCompSen='" & G_objService.SB_FormatSQLString(strAcdCompSen) & "',"
        strSQL = strSQL & "AcdCompPerson='" & G_objService.SB_FormatSQLString(strAcdCompPerson) & "',"
        strSQL = strSQL & "AcdBadFlag=" & lAcdBadFlag & ","
        strSQL = strSQL & "AcdBadLevel=" & lAcdBadLevel & ","
        strSQL = strSQL & "AcdBadType='" & G_objService.SB_FormatSQLString(strAcdBadType) & "',"
        strSQL = strSQL & "AcdBadValue=" & cAcdBadValue & ","
        strSQL = strSQL & "AcdBadFeePre=" & cAcdBadFeePre & ","
        strSQL = strSQL & "AcdBadFeeFact=" & cAcdBadFeeFact & ","
        strSQL = strSQL & "AcdBadNote='" & G_objService.SB_FormatSQLString(strAcdBadNote) & "',"
        strSQL = strSQL & "AcdType=" & lAcdType & ","
        strSQL = strSQL & "AcdSatiLevel=" & lAcdSatiLevel & ","
        strSQL = strSQL & "AcdReson='" & G_objService.SB_FormatSQLString(strAcdReson) & "',"
        strSQL = strSQL & "AcdAdvise='" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        strSQL = strSQL & "AcdPoint=" & cAcdPoint & ","
        strSQL = strSQL & "AcdNote='" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        strSQL = strSQL & "MakingPerson='" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
        ' MakingDate goes in as quoted text in a fixed year-month-day, 24-hour layout. For
        ' example, the ClearData default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AcdOpPoint=" & cAcdOpPoint & ","
        ' The last column carries no trailing comma, and the Where clause brings its own leading
        ' space. A column appended after this one has to add the comma here.
        strSQL = strSQL & "AcdFromCompObj=" & lAcdFromCompObj & ""
        strSQL = strSQL & " Where AccidentID=" & lAccidentID
        Return strSQL
    End Function

    ''' <summary>
    ''' AccidentID is left out, so the key comes from the database and SaveToDB reads it back
    ''' through DB_GetInsertID. The column list and the Values list must stay in the same order,
    ''' position for position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderAccident ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "ExPressID,"
        strSQL = strSQL & "AcdInnerType,"
        strSQL = strSQL & "AcdCompLevel,"
        strSQL = strSQL & "AcdCompType,"
        strSQL = strSQL & "AcdCompObjNo,"
        strSQL = strSQL & "AcdCompSen,"
        strSQL = strSQL & "AcdCompPerson,"
        strSQL = strSQL & "AcdBadFlag,"
        strSQL = strSQL & "AcdBadLevel,"
        strSQL = strSQL & "AcdBadType,"
        strSQL = strSQL & "AcdBadValue,"
        strSQL = strSQL & "AcdBadFeePre,"
        strSQL = strSQL & "AcdBadFeeFact,"
        strSQL = strSQL & "AcdBadNote,"
        strSQL = strSQL & "AcdType,"
        strSQL = strSQL & "AcdSatiLevel,"
        strSQL = strSQL & "AcdReson,"
        strSQL = strSQL & "AcdAdvise,"
        strSQL = strSQL & "AcdPoint,"
        strSQL = strSQL & "AcdNote,"
        strSQL = strSQL & "MakingPerson,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "AcdOpPoint,"
        strSQL = strSQL & "AcdFromCompObj"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lConBillID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & lExPressID & ","
        strSQL = strSQL & lAcdInnerType & ","
        strSQL = strSQL & lAcdCompLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompType) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompObjNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompSen) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompPerson) & "',"
        strSQL = strSQL & lAcdBadFlag & ","
        strSQL = strSQL & lAcdBadLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdBadType) & "',"
        strSQL = strSQL & cAcdBadValue & ","
        strSQL = strSQL & cAcdBadFeePre & ","
        strSQL = strSQL & cAcdBadFeeFact & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdBadNote) & "',"
        strSQL = strSQL & lAcdType & ","
        strSQL = strSQL & lAcdSatiLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdReson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        strSQL = strSQL & cAcdPoint & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
        ' The date uses the same quoted layout as in GetUpdateSQL, so both statements store
        ' MakingDate identically.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cAcdOpPoint & ","
        ' As in the column list, the last value has no comma, and the closing parenthesis follows
        ' on the next line.
        strSQL = strSQL & lAcdFromCompObj & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Writes the fields directly and bypasses the setters, so it never triggers ChangeObjStatus.
    ''' The result is the Copy state, with AccidentID and the five other ID fields at -1, other
    ''' numbers at 0, strings empty and MakingDate at 1900-01-01.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

        lAccidentID = -1
        ' Saving a new object without setting these IDs writes -1 into their columns.
        lOrderBillID = -1
        lTruckBillID = -1
        lConBillID = -1
        lTrkCarBillID = -1
        lExPressID = -1
        lAcdInnerType = 0
        lAcdCompLevel = 0
        strAcdCompType = ""
        strAcdCompObjNo = ""
        strAcdCompSen = ""
        strAcdCompPerson = ""
        lAcdBadFlag = 0
        lAcdBadLevel = 0
        strAcdBadType = ""
        cAcdBadValue = 0
        cAcdBadFeePre = 0
        cAcdBadFeeFact = 0
        strAcdBadNote = ""
        lAcdType = 0
        lAcdSatiLevel = 0
        strAcdReson = ""
        strAcdAdvise = ""
        cAcdPoint = 0
        strAcdNote = ""
        strMakingPerson = ""
        dtMakingDate = CDate("1900-01-01")
        cAcdOpPoint = 0
        lAcdFromCompObj = 0
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Locate moves, and it moves to Change. Copy stays Copy, so edits to an unsaved or copied
    ''' object still end in an INSERT. Change stays Change, and Destroy is left alone for SaveToDB
    ''' to reject.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Copy
            Case CalvoBex.SysConst.SysObjStatusConstants.Change
            Case CalvoBex.SysConst.SysObjStatusConstants.Locate
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Change
            Case CalvoBex.SysConst.SysObjStatusConstants.Destroy
        End Select

    End Sub
End Class
