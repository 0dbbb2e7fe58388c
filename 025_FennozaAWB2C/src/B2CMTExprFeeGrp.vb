' Holds one row of table B2CMTExprFeeGrp, keyed by ExprFeeGrpNo, in private fields, and moves it
' to and from the database through G_objService. A status value decides what SaveToDB does: newer
' rows are inserted, changed rows are updated and normal rows are left alone. LoadFromDB fills the
' fields through LoadDataFromDB and marks the row normal. After that, the property setters move it
' to changed through ChangeObjStatus. SetService must supply a connected service before any load,
' save or delete. Failures are appended to strErrorMsg, which callers read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class B2CMTExprFeeGrp
Inherits CalvoBex.SysBaseCargo

    '内部变量定义 (Private)
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Never reset by this class; each failure path concatenates onto it, so messages from earlier
    ''' failures stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String

    '属性变量(Propery)
    Private strExprFeeGrpNo As String
    Private strExprFeeGrpNameC As String
    Private strExprFeeGrpNameE As String
    Private lValidFlag As Integer
    Private strRemberCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lDeleteFlag As Integer
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strNote As String
    Private strStandarCode As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strSectionNo As String

    Public Sub New()

        Call SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise it returns False and
    ''' leaves any earlier service in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function


    ''' <summary>
    ''' Lets a caller force the status, for example setting stObjIsChanged to make SaveToDB issue an
    ''' UPDATE without touching any property.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
        ObjStatus = lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

        If lObjStatus <> Value Then
            lObjStatus = Value
        End If

    End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
    Get
        ErrorMessage = strErrorMsg
    End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' leaves the status as it was.
    ''' </summary>
    Public Property ExprFeeGrpNo() As String
    Get
        ExprFeeGrpNo = strExprFeeGrpNo
    End Get
    Set(ByVal Value As String)
        strExprFeeGrpNo = Value
    End Set
    End Property

    Public Property ExprFeeGrpNameC() As String
    Get
        ExprFeeGrpNameC = strExprFeeGrpNameC
    End Get
    Set(ByVal Value As String)
        ' Setters compare before assigning, so writing the same value again does not turn a normal
        ' object into a changed one.
        If strExprFeeGrpNameC <> Value Then
            strExprFeeGrpNameC = Value
            Call ChangeObjStatus()
        End If
    End Set
    End Property

    Public Property ExprFeeGrpNameE() As String
    Get
        ExprFeeGrpNameE = strExprFeeGrpNameE
    End Get
    Set(ByVal Value As String)
        If strExprFeeGrpNameE <> Value Then
            strExprFeeGrpNameE = Value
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

    Public Property RemberCode() As String
    Get
        RemberCode = strRemberCode
    End Get
    Set(ByVal Value As String)
        If strRemberCode <> Value Then
            strRemberCode = Value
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

    Public Property DeleteFlag() As Integer
    Get
        DeleteFlag = lDeleteFlag
    End Get
    Set(ByVal Value As Integer)
        If lDeleteFlag <> Value Then
            lDeleteFlag = Value
            Call ChangeObjStatus()
        End If
    End Set
    End Property

    Public Property SubLevel() As Integer
    Get
        SubLevel = lSubLevel
    End Get
    Set(ByVal Value As Integer)
        If lSubLevel <> Value Then
            lSubLevel = Value
            Call ChangeObjStatus()
        End If
    End Set
    End Property

    Public Property FatherNo() As String
    Get
        FatherNo = strFatherNo
    End Get
    Set(ByVal Value As String)
        If strFatherNo <> Value Then
            strFatherNo = Value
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

    Public Property StandarCode() As String
    Get
        StandarCode = strStandarCode
    End Get
    Set(ByVal Value As String)
        If strStandarCode <> Value Then
            strStandarCode = Value
            Call ChangeObjStatus()
        End If
    End Set
    End Property

    Public Property ClassNo() As String
    Get
        ClassNo = strClassNo
    End Get
    Set(ByVal Value As String)
        If strClassNo <> Value Then
            strClassNo = Value
            Call ChangeObjStatus()
        End If
    End Set
    End Property

    Public Property DepartmentNo() As String
    Get
        DepartmentNo = strDepartmentNo
    End Get
    Set(ByVal Value As String)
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

    ''' <summary>
    ''' An empty argument falls back to the current key. If both are empty, the function exits with
    ''' its default False and leaves the fields untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        On Error GoTo ErrHand

        If strKey = "" Then
            strKey = strExprFeeGrpNo
        End If

        If strKey = "" Then Exit Function

        ' Any failure after this point goes to ErrHand, which clears the object. A missing row
        ' therefore leaves an empty newer object, not the old data.
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails. In
            ' either case the jump to ErrHand wipes partly filled fields.
            If LoadDataFromDB(strKey) Then
                strExprFeeGrpNo = strKey
                LoadFromDB = True
            Else
                GoTo ErrHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        ' Marking the row normal here is what lets later setter calls flip it to changed and makes
        ' SaveToDB issue an UPDATE.
        lObjStatus = SysObjStatusConstants.stObjIsNormal

        Exit Function

ErrHand:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved one: the fields are kept or loaded, then the status
    ''' becomes newer so the next SaveToDB inserts.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        If strKey = "" Then strKey = strExprFeeGrpNo

        If strKey = "" Then
            CopyFromDB = False
        Else
            ' When the requested key is already loaded and unchanged, no query runs. The key is
            ' kept, so SaveToDB will reject the insert through CheckKeyExist unless ExprFeeGrpNo
            ' is changed or emptied first.
            If strKey = strExprFeeGrpNo And lObjStatus = SysObjStatusConstants.stObjIsNormal Then
                lObjStatus = SysObjStatusConstants.stObjIsNewer
                CopyFromDB = True
            Else
                ' If the load fails, LoadFromDB has already cleared the object, and the False
                ' result is passed back as is.
                CopyFromDB = LoadFromDB(strKey)
                If CopyFromDB Then
                    lObjStatus = SysObjStatusConstants.stObjIsNewer
                End If
            End If
        End If
        
    End Function

    ''' <summary>
    ''' Uses lObjStatus to choose INSERT, UPDATE or nothing. After any successful write it sets the
    ''' status to normal, so a second call without edits does nothing and returns True.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrHand

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus

                Case SysObjStatusConstants.stObjIsNewer


                    ' An empty key is replaced by the service's next index for this maintenance
                    ' type. The two field names come from MT_GetMaintainFieldName with indexes 0
                    ' and 1, and the last argument is the seed value "001".
                    If strExprFeeGrpNo.Length = 0 Then
                       strExprFeeGrpNo = G_objService.SB_GetNextIndex( _
                                        G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.iB2CMTExprFeeGrp, 0), _
                                        G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.iB2CMTExprFeeGrp, 1), _
                                        "", "001")
                    End If
                    
                    ' ClassNo is filled from system parameter 106 only when the caller left it
                    ' empty; a value the caller set is kept.
                    If strClassNo.Length = 0 Then
                         strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                                        
                    ' Checks for a duplicate key before building the INSERT. On a clash the
                    ' function returns before ErrHand, so the message gets no ErrorToString
                    ' suffix, and any generated key stays in the field.
                    If CheckKeyExist(strExprFeeGrpNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    
                    strSQL = GetInsertSQL()

                    ' The status changes only after the statement succeeds. On failure it stays
                    ' newer, so a retry inserts again instead of updating.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.stObjIsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHand
                    End If

                Case SysObjStatusConstants.stObjIsChanged

                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.stObjIsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHand
                    End If

                ' Nothing to write. Returns True without touching the database so callers can save
                ' unconditionally.
                Case SysObjStatusConstants.stObjIsNormal

                    SaveToDB = True

                ' Reached by stObjIsInvalid or any other status, which this class never sets
                ' itself but a caller can through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current key when none is given. On success it clears
    ''' this object, even when the deleted key was not the loaded one.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean

        Dim strSQL As String

        On Error GoTo ErrHand

        If strKey = "" Then
            strKey = strExprFeeGrpNo
        End If

        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key passes through SB_FormatSQLString before being put inside the quoted
            ' literal, as in every other statement this class builds.
            strSQL = "Delete From B2CMTExprFeeGrp Where ExprFeeGrpNo='" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Marks the object newer because its row is gone. ClearData below sets the same
                ' status and also empties the key.
                lObjStatus = SysObjStatusConstants.stObjIsNewer
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHand
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHand
        End If

        Call ClearData()

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

    ''' <summary>
    ''' Reads a single row into the fields without changing lObjStatus; LoadFromDB sets the status
    ''' afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        On Error GoTo ErrHand

        Dim rc As ADODB.Recordset
        ' Every column is fetched with Select * and read by name below, so a renamed column
        ' surfaces as an error caught by ErrHand.
        rc = G_objService.DB_ExecSelectSQL("Select * From B2CMTExprFeeGrp Where ExprFeeGrpNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' No matching row is a plain False with no error text, which lets LoadFromDB treat it the
        ' same way as a read failure.
        If rc.EOF Then
            LoadDataFromDB = False
            rc.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        strExprFeeGrpNo = strKey
        ' Each column goes through SB_MyTrim, SB_MyVal or DB_MyDate, according to the type of the
        ' field it fills.
        strExprFeeGrpNameC = G_objService.SB_MyTrim(rc.Fields("ExprFeeGrpNameC").Value)
        strExprFeeGrpNameE = G_objService.SB_MyTrim(rc.Fields("ExprFeeGrpNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rc.Fields("ValidFlag").Value)
        strRemberCode = G_objService.SB_MyTrim(rc.Fields("RemberCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rc.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rc.Fields("MakingPersonNo").Value)
        lDeleteFlag = G_objService.SB_MyVal(rc.Fields("DeleteFlag").Value)
        lSubLevel = G_objService.SB_MyVal(rc.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rc.Fields("FatherNo").Value)
        strNote = G_objService.SB_MyTrim(rc.Fields("Note").Value)
        strStandarCode = G_objService.SB_MyTrim(rc.Fields("StandarCode").Value)
        strClassNo = G_objService.SB_MyTrim(rc.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rc.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rc.Fields("SectionNo").Value)
        rc.Close()

        Exit Function

ErrHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed here only if it was opened. A failure inside DB_ExecSelectSQL
        ' leaves rc as Nothing, and the check skips it.
        If Not rc Is Nothing AndAlso rc.State = ADODB.ObjectStateEnum.adStateOpen Then rc.Close()
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Writes every column except the key, which is used only in the Where clause. An UPDATE with
    ''' the same values again is therefore harmless.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update B2CMTExprFeeGrp Set "
        strSQL = strSQL & "ExprFeeGrpNameC='" & G_objService.SB_FormatSQLString(strExprFeeGrpNameC) & "',"
        strSQL = strSQL & "ExprFeeGrpNameE='" & G_objService.SB_FormatSQLString(strExprFeeGrpNameE) & "',"
        ' Integer fields are put in unquoted; every string field goes through SB_FormatSQLString
        ' inside single quotes.
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Dates are written as quoted text. For example, the ClearData default of 1900-01-01
        ' becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "'"
        strSQL = strSQL & " Where ExprFeeGrpNo='" & G_objService.SB_FormatSQLString(strExprFeeGrpNo) & "'"

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order and count, 15 each. Adding a
    ''' field means adding it to both lists, to GetUpdateSQL, to LoadDataFromDB and to ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into B2CMTExprFeeGrp ("
        strSQL = strSQL & "ExprFeeGrpNo,"
        strSQL = strSQL & "ExprFeeGrpNameC,"
        strSQL = strSQL & "ExprFeeGrpNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExprFeeGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExprFeeGrpNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExprFeeGrpNameE) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to newer; the bCopy argument is not read.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.stObjIsNewer
        strExprFeeGrpNo = ""
        strExprFeeGrpNameC = ""
        strExprFeeGrpNameE = ""
        ' New records default to ValidFlag 1 and DeleteFlag 0, and the save paths write these
        ' values unless a caller changes them.
        lValidFlag = 1
        strRemberCode = ""
        ' The string is converted to a Date, which Option Strict Off allows; it gives midnight on
        ' 1900-01-01.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lDeleteFlag = 0
        lSubLevel = 0
        strFatherNo = ""
        strNote = ""
        strStandarCode = ""
        strClassNo = ""
        strDepartmentNo = ""
        strSectionNo = ""

    End Sub

    ''' <summary>
    ''' Called from the constructor so a new object starts in the same state ClearData produces.
    ''' </summary>
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only a normal object becomes changed. A newer object stays newer so SaveToDB still inserts
    ''' it, and an invalid one stays invalid so SaveToDB still reports the status error.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.stObjIsNewer

            Case SysObjStatusConstants.stObjIsChanged

            Case SysObjStatusConstants.stObjIsNormal
                lObjStatus = SysObjStatusConstants.stObjIsChanged

            Case SysObjStatusConstants.stObjIsInvalid

        End Select

    End Sub

    ''' <summary>
    ''' Has no error handler of its own, so a failing query raises into SaveToDB, whose ErrHand
    ''' records the message and returns False.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean

        Dim rc As ADODB.Recordset

        rc = G_objService.DB_ExecSelectSQL("Select ExprFeeGrpNo From B2CMTExprFeeGrp Where ExprFeeGrpNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

        If rc.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rc.Close()

    End Function
End Class
