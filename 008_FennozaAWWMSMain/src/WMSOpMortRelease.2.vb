' Maps one row of the WMSOpMortRelease table to an object and back, and confirms or unconfirms a
' stored row. Property setters call ChangeObjStatus, so lObjStatus records whether the object is
' new (NoSet), matches the database (LoadOK) or has edits (Changed). SaveToDB reads that status to
' choose between insert, update or nothing. LoadFromDB fills the fields through LoadDataFromDB,
' CopyFromDB turns a loaded row into an unsaved new one, and Delete refuses rows that
' WMSINITEMCUSTOM refers to. All database work goes through G_objService, which SetService
' supplies, and error text collects in strErrorMsg.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.DateUtils
Imports ADODB
Imports CalvoBex.DBUtils
Imports CalvoBex.SysServer

Public Class WMSOpMortRelease
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle status: NoSet for a new or cleared object, LoadOK after a load or save, and
    ''' Changed once a setter stores a different value. SaveToDB chooses its SQL from this status
    ''' alone.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.NoSet
    ''' <summary>
    ''' The error handlers append ErrorToString() to this text rather than replacing it. Nothing
    ''' here resets it to empty, so text can build up across calls.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Row key. -1 means the object is not saved or loaded; an insert sets it from the id that the
    ''' database returns.
    ''' </summary>
    Private lMortReleaseID As Integer
    Private lMortgageID As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strReleaseFlowNo As String
    Private strReleaseCode As String
    Private dtReleaseDate As Date
    Private cReleaseAmount As Decimal
    Private strReleaseNote As String
    ''' <summary>
    ''' 0 means unconfirmed. MakeConfirm writes 1 and MakeConfirmCancel writes 0; any value above 0
    ''' counts as confirmed.
    ''' </summary>
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String

    Sub New()
        ' Starts every field at its cleared value, so a new instance has key -1 and status NoSet,
        ' and SaveToDB will insert it.
        SetDefaultNew()
        Exit Sub

    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' The service is kept only when it reports a live connection. On False the earlier
        ' G_objService stays in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    '对象的状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writing the status directly bypasses ChangeObjStatus, so a caller can force SaveToDB
            ' to insert, update or skip.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property MortReleaseID() As Integer
        Get
            MortReleaseID = lMortReleaseID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
            ' the key leaves the status as it was. GetUpdateSQL then targets the new key.
            lMortReleaseID = Value
        End Set
    End Property

    Public Property MortgageID() As Integer
        Get
            MortgageID = lMortgageID
        End Get
        Set(ByVal Value As Integer)
            ' A change is marked only when the value differs, so assigning the same value keeps a
            ' LoadOK object from being rewritten. Every setter below follows the same pattern.
            If lMortgageID <> Value Then
                lMortgageID = Value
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

    Public Property ReleaseFlowNo() As String
        Get
            ReleaseFlowNo = strReleaseFlowNo
        End Get
        Set(ByVal Value As String)
            If strReleaseFlowNo <> Value Then
                strReleaseFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseCode() As String
        Get
            ReleaseCode = strReleaseCode
        End Get
        Set(ByVal Value As String)
            If strReleaseCode <> Value Then
                strReleaseCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseDate() As Date
        Get
            ReleaseDate = dtReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtReleaseDate <> Value Then
                dtReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseAmount() As Decimal
        Get
            ReleaseAmount = cReleaseAmount
        End Get
        Set(ByVal Value As Decimal)
            If cReleaseAmount <> Value Then
                cReleaseAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseNote() As String
        Get
            ReleaseNote = strReleaseNote
        End Get
        Set(ByVal Value As String)
            If strReleaseNote <> Value Then
                strReleaseNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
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
            ConfirmDate = dtConfirmDate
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
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 按一定的条件装入数据，key是定位码
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative key falls back to the current MortReleaseID. 0 is not negative, so it is
        ' passed on to the query.
        If lKey < 0 Then
            lKey = lMortReleaseID
        End If

        ' When both keys are negative, as on a fresh object called with no argument, the method
        ' returns False without touching the data or strErrorMsg.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' If no row is found, LoadDataFromDB returns False and control goes to L1, which
            ' resets every field and the status to the cleared state.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If

            lMortReleaseID = lKey

            LoadFromDB = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        ' The status is set only on the success path, after the fields are filled, so setters
        ' track changes from this point.
        lObjStatus = SysObjStatusConstants.LoadOK
        Exit Function

L1:
        ' Any failure, including a missing connection, leaves the object cleared rather than
        ' half-filled.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Loads a row, or reuses the one already loaded, then drops its key and sets NoSet so that
        ' the next SaveToDB inserts a new row. Example: with key 12 loaded, CopyFromDB() keeps the
        ' fields and sets the key to -1. SaveToDB then inserts a row with a fresh id and the same
        ' ReleaseFlowNo, because a flow number is generated only when it is empty.
        If lKey < 0 Then lKey = lMortReleaseID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMortReleaseID And lObjStatus = SysObjStatusConstants.LoadOK Then
            lMortReleaseID = -1
            lObjStatus = SysObjStatusConstants.NoSet
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lMortReleaseID = -1
            lObjStatus = SysObjStatusConstants.NoSet
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' NoSet inserts, Changed updates, and LoadOK does nothing but still returns True. Any
            ' other status, such as SalOver, is an error.
            Select Case lObjStatus
                Case SysObjStatusConstants.NoSet
                    ' A flow number is generated only for a new row that has none, and it is set
                    ' before GetInsertSQL runs so the insert includes it.
                    If strReleaseFlowNo.Length = 0 Then
                        strReleaseFlowNo = G_objService.FL_GenerateFlowNo(1025, "")
                    End If
                    strSQL = GetInsertSQL
                    ' MortReleaseID is not in the insert column list, so the id returned here
                    ' becomes the key. Any value that is not above 0 is treated as a failed
                    ' insert.
                    lMortReleaseID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMortReleaseID > 0 Then
                        lObjStatus = SysObjStatusConstants.LoadOK
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.Changed
                    strSQL = GetUpdateSQL
                    ' The update writes every column from memory and uses lMortReleaseID as the
                    ' key.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.LoadOK
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.LoadOK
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

' Unlike the load handler, L2 does not clear the fields, so a failed save keeps the edited values
' and the status.
L2:
        strErrorMsg = strErrorMsg + ErrorToString()

        SaveToDB = False

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        ' A negative key falls back to the current key, and -1 on both is rejected with a message.
        If lKey < 0 Then
            lKey = lMortReleaseID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' DataCheckDelete may load lKey into this object, replacing its current fields, before
            ' it checks for references.
            If Not DataCheckDelete(lKey) Then Return False

            strSQL = "Delete From WMSOpMortRelease Where MortReleaseID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.NoSet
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

        ' After a successful delete the object is cleared, even when the key deleted was not the
        ' one loaded before, because DataCheckDelete had already loaded that key.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg + ErrorToString()

        Delete = False
    End Function
    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean
        ' A key of 0 or below is rejected. Otherwise the row is loaded unless it is already loaded
        ' as LoadOK, so a Changed object with the same key loses its unsaved edits. If that load
        ' fails, the object is cleared and the message is replaced.
        If lKey <= 0 Then
            strErrorMsg = "MortReleaseID错误!"
            Return False
        End If
        If Not (Me.lObjStatus = SysObjStatusConstants.LoadOK And lKey = Me.MortReleaseID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "MortReleaseID装载数据错误!"
                Return False
            End If
        End If

        '检查数据是否有业务记录
        Dim strSQL As String = "select * from  WMSINITEMCUSTOM where" & _
        "  MortReleaseID=" & lKey
        Dim adorst As Recordset
        adorst = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' One row in WMSINITEMCUSTOM with this MortReleaseID is enough to block the delete. The
        ' recordset is closed on both paths.
        If Not adorst.EOF Then
            strErrorMsg = "有历史记录，不能删除!"
            adorst.Close()
            Return False
        End If
        adorst.Close()
        Return True
    End Function
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads one row by key and passes each value through SB_MyVal, DB_MyDate or SB_MyTrim,
        ' chosen by field type. A missing row returns False without a message, and LoadFromDB then
        ' does the cleanup. The status is not set here.
        On Error GoTo L0

        Dim adorst As Recordset

        adorst = G_objService.DB_ExecSelectSQL("Select * From WMSOpMortRelease Where MortReleaseID = " & lKey, False)

        If adorst.EOF Then
            LoadDataFromDB = False
            adorst.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        lMortReleaseID = G_objService.SB_MyVal(adorst.Fields("MortReleaseID").Value)
        lMortgageID = G_objService.SB_MyVal(adorst.Fields("MortgageID").Value)
        dtMakingDate = G_objService.DB_MyDate(adorst.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(adorst.Fields("MakingPersonNo").Value)
        strReleaseFlowNo = G_objService.SB_MyTrim(adorst.Fields("ReleaseFlowNo").Value)
        strReleaseCode = G_objService.SB_MyTrim(adorst.Fields("ReleaseCode").Value)
        dtReleaseDate = G_objService.DB_MyDate(adorst.Fields("ReleaseDate").Value)
        cReleaseAmount = G_objService.SB_MyVal(adorst.Fields("ReleaseAmount").Value)
        strReleaseNote = G_objService.SB_MyTrim(adorst.Fields("ReleaseNote").Value)
        lConfirmFlag = G_objService.SB_MyVal(adorst.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(adorst.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(adorst.Fields("ConfirmPersonNo").Value)
        adorst.Close()
        Exit Function

L0:
        ' If the query call itself raised an error, the recordset may never have been assigned, so
        ' it is checked for Nothing and for an open state before closing.
        If Not adorst Is Nothing AndAlso adorst.State = ADODB.ObjectStateEnum.adStateOpen Then adorst.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False

    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds an update of all eleven data columns. Strings go through SB_FormatSQLString and
        ' dates are written in yyyy-MM-dd HH:mm:ss form, so the cleared date 1900-01-01 is stored
        ' as 1900-01-01 00:00:00.
        strSQL = "Update WMSOpMortRelease Set "

        strSQL = strSQL & "MortgageID=" & lMortgageID & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ReleaseFlowNo='" & G_objService.SB_FormatSQLString(strReleaseFlowNo) & "',"
        strSQL = strSQL & "ReleaseCode='" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strSQL = strSQL & "ReleaseDate='" & Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReleaseAmount=" & cReleaseAmount & ","
        strSQL = strSQL & "ReleaseNote='" & G_objService.SB_FormatSQLString(strReleaseNote) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        strSQL = strSQL & " Where MortReleaseID=" & lMortReleaseID

        GetUpdateSQL = strSQL

    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' Uses the same columns and value formatting as GetUpdateSQL, and both lists follow the
        ' same order. A new field must be added to both builders and to LoadDataFromDB.
        strSQL = "Insert Into WMSOpMortRelease ("
        strSQL = strSQL & "MortgageID,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ReleaseFlowNo,"
        strSQL = strSQL & "ReleaseCode,"
        strSQL = strSQL & "ReleaseDate,"
        strSQL = strSQL & "ReleaseAmount,"
        strSQL = strSQL & "ReleaseNote,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMortgageID & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReleaseFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strSQL = strSQL & "'" & Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cReleaseAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReleaseNote) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets every field to its empty value: keys -1, numbers 0, strings empty, dates
        ' 1900-01-01, and status NoSet.
        lObjStatus = SysObjStatusConstants.NoSet

        lMortReleaseID = -1
        lMortgageID = -1
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strReleaseFlowNo = ""
        strReleaseCode = ""
        dtReleaseDate = "1900-01-01"
        cReleaseAmount = 0
        strReleaseNote = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""

    End Sub
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub


    Private Sub ChangeObjStatus()

        ' Only LoadOK moves to Changed. A NoSet object that is edited before saving stays NoSet
        ' and is still inserted; Changed and SalOver stay as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.NoSet

            Case SysObjStatusConstants.Changed

            Case SysObjStatusConstants.LoadOK
                lObjStatus = SysObjStatusConstants.Changed
            Case SysObjStatusConstants.SalOver

        End Select

    End Sub

#Region "票据的业务函数"
    '-------------------------------------抵押发行审核-------------------------------------
    Public Function MakeConfirm(ByVal lKeyID As Integer) As Boolean
        ' Works on a separate instance loaded from the database, so the check sees the stored flag
        ' and this object's own fields stay unchanged. The caller must reload to see the new
        ' confirm values. The new instance shares this object's G_objService.
        Dim lRet As Boolean = False
        Dim objObj As New WMSOpMortRelease
        objObj.SetService(G_objService)
        If objObj.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If
        ' Any flag above 0 counts as confirmed, which blocks a second confirm.
        If objObj.ConfirmFlag > 0 Then
            strErrorMsg = "已完成，不可重复操作！"
            Return False
        End If


        Dim strSQL As String
        ' The confirm date comes from the database server's GetDate(), not the client clock. The
        ' confirming person is recorded as the value of the CenterUnitID parameter.
        strSQL = "Update WMSOpMortRelease Set ConfirmFlag=1" & _
            ",ConfirmDate=GetDate()" & _
            ",ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaConstants.CenterUnitID)) & "'" & _
            " Where MortReleaseID=" & objObj.MortReleaseID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' The log entry is written only after the flag update succeeds. Its result is not
            ' checked, so a failed log neither undoes nor fails the confirm.
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:N->Y", "", "", "", "", 0D, 0, "", ""), False)
            Return True
        Else
            ' On failure, the service's ErrorMessage replaces this object's message.
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If
    End Function
    Public Function MakeConfirmCancel(ByVal lKeyID As Integer) As Boolean
        ' Mirrors MakeConfirm. It requires a flag other than 0, then writes back the cleared
        ' values that ClearData uses (flag 0, date 1900-01-01, empty person) and logs the reverse
        ' change under the same log code.
        Dim lRet As Boolean = False
        Dim objObj As New WMSOpMortRelease
        objObj.SetService(G_objService)
        If objObj.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If
        If objObj.ConfirmFlag = 0 Then
            strErrorMsg = "未审核，不可操作！"
            Return False
        End If

        Dim strSQL As String
        strSQL = "Update WMSOpMortRelease Set ConfirmFlag=0" & _
            ",ConfirmDate='1900-01-01'" & _
            ",ConfirmPersonNo=''" & _
            " Where MortReleaseID=" & objObj.MortReleaseID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:Y->N", "", "", "", "", 0D, 0, "", ""), False)
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If
    End Function

#End Region


End Class
