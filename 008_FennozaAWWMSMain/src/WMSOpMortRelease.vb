' Holds one row of the WMSOpMortRelease table in memory and moves it to and from the database
' through the service object G_objService. A status field tracks the row's life cycle. A new
' object inserts on SaveToDB, and a loaded one is left alone. Any setter that really changes a
' value moves a loaded object to Update, so the next save writes an UPDATE keyed by MortReleaseID.
' LoadFromDB, SaveToDB and Delete need SetService to have stored a connected service first, and on
' failure they leave text in ErrorMessage. MakeConfirm and MakeConfirmCancel check a freshly
' loaded temporary copy, then write straight to the table and add a log row.
Imports CalvoBex

Public Class WMSOpMortRelease
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB reads to choose between INSERT, UPDATE or no write; it starts
    ''' as New, and ClearData puts it back to New.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.sysObjStatusNew
    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this text and nothing here resets
    ''' it, so after several failures it holds all their messages in order; MakeConfirm and
    ''' MakeConfirmCancel overwrite it instead.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Row key; ClearData sets it to -1, which LoadFromDB and Delete treat as "no key given".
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
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String


    ''' <summary>
    ''' Every new instance starts cleared: status New, both IDs -1, empty strings and the 1900-01-01
    ''' date default.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports an open connection; on False, G_objService is
    ''' left as it was, so callers must check the result before loading or saving.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True

        Else
            Return False

        End If
    End Function

    '读取接口
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus; for example, setting Loaded on
            ' an edited object makes the next SaveToDB skip the write.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' on a Loaded object leaves it Loaded and the next SaveToDB writes nothing.
    ''' </summary>
    Public Property MortReleaseID() As Integer
        Get
            Return lMortReleaseID
        End Get
        Set(ByVal value As Integer)
            lMortReleaseID = value
        End Set
    End Property

    Public Property MortgageID() As Integer
        Get
            Return lMortgageID
        End Get
        Set(ByVal value As Integer)
            ' Each setter from here on marks the object changed only when the value really
            ' differs, so assigning the same value to a Loaded object keeps SaveToDB from sending
            ' an UPDATE.
            If lMortgageID <> value Then
                lMortgageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseFlowNo() As String
        Get
            Return strReleaseFlowNo
        End Get
        Set(ByVal value As String)
            If strReleaseFlowNo <> value Then
                strReleaseFlowNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseCode() As String
        Get
            Return strReleaseCode
        End Get
        Set(ByVal value As String)
            If strReleaseCode <> value Then
                strReleaseCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseDate() As Date
        Get
            Return dtReleaseDate
        End Get
        Set(ByVal value As Date)
            If dtReleaseDate <> value Then
                dtReleaseDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseAmount() As Decimal
        Get
            Return cReleaseAmount
        End Get
        Set(ByVal value As Decimal)
            If cReleaseAmount <> value Then
                cReleaseAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseNote() As String
        Get
            Return strReleaseNote
        End Get
        Set(ByVal value As String)
            If strReleaseNote <> value Then
                strReleaseNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal value As Integer)
            If lConfirmFlag <> value Then
                lConfirmFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal value As Date)
            If dtConfirmDate <> value Then
                dtConfirmDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal value As String)
            If strConfirmPersonNo <> value Then
                strConfirmPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '从数据库读取
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error, and each explicit GoTo L1 below, lands at L1, which resets the object
        ' to New.
        On Error GoTo L1

        ' With no argument the object's own ID is used; a cleared object holds -1 and so returns
        ' False without setting an error message.
        If lKey < 0 Then lKey = lMortReleaseID

        If lKey < 0 Then
            Return False
        End If

        Dim bRet As Boolean = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lMortReleaseID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB filled the fields directly and bypassed the setters, so a fresh load ends
        ' as Loaded rather than Update.
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoaded

        Return bRet

L1:
        ' A failed load clears all fields, so the object no longer holds any earlier row; for
        ' example, a key that is not found leaves ID -1 and status New.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '复制装载
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lMortReleaseID

        If lKey < 0 Then Return False

        ' If this key is already loaded unchanged, the in-memory values match the row, so no
        ' reload is done. The ID goes to -1 and the status to New, which makes the next SaveToDB
        ' insert a new row and take the new ID. An object in Update status is reloaded
        ' instead, and its edits are lost.
        If lKey = lMortReleaseID And lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoaded Then
            lMortReleaseID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
            Return True

        Else
            ' Loading another key replaces the current values; if the load fails, LoadFromDB has
            ' already cleared the object.
            If LoadFromDB(lKey) = True Then
                lMortReleaseID = -1
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
                Return True
            Else
                Return False

            End If
        End If
    End Function

    '保存
    Public Function SaveToDB() As Boolean

        ' Errors from the service calls below jump to L1, which leaves the status unchanged, so
        ' the same save can be tried again.
        On Error GoTo L1

        Dim bRet As Boolean
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysObjStatusNew

                    ' A flow number is generated only when none was set, so a number the caller
                    ' supplied is kept.
                    If strReleaseFlowNo.Length = 0 Then strReleaseFlowNo = G_objService.FL_GenerateFlowNo(1025, "")
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key; a value above zero
                    ' counts as success and becomes this object's ID, so later saves update that
                    ' row.
                    lMortReleaseID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMortReleaseID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoaded
                        bRet = True

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1

                    End If
                Case SysConst.SysObjStatusConstants.sysObjStatusUpdate
                    ' The UPDATE is keyed by lMortReleaseID, so the ID must still belong to the
                    ' row that was loaded.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoaded
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1

                    End If
                ' Nothing changed since the last load or save, so no SQL is sent and the save
                ' counts as successful.
                Case SysConst.SysObjStatusConstants.sysObjStatusLoaded
                    bRet = True

                ' Any other status, such as Delete, cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        Return bRet

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    '删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' With no key, Delete removes this object's own row; with another key, DataCheckDelete
        ' first loads that row into this object.
        If lKey < 0 Then lKey = lMortReleaseID

        If lKey < 0 Then
            Dim bRet As Boolean = False
            strErrorMsg = "请输入编号!"
            Return bRet
        End If

        Dim bRet1 As Boolean = False

        If G_objService.DB_IsConnect Then
            ' The check runs before the DELETE; if it refuses, the method returns here without
            ' passing through L1, so the message DataCheckDelete set replaces earlier text.
            If Not DataCheckDelete(lKey) Then
                Return False
            End If
            Dim strSQL As String
            strSQL = "Delete From WMSOpMortRelease Where MortReleaseID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
                bRet1 = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet1 = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is cleared, so its ID becomes -1 and a later
        ' SaveToDB would insert a new row from empty fields.
        ClearData()
        Return bRet1


L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Deleting needs three things: a positive key (0 is rejected here although Delete lets it
    ''' through), a row that loads, and no WMSINITEMCUSTOM row that references it by MortReleaseID.
    ''' </summary>
    Private Function DataCheckDelete(lKey As Integer) As Boolean
        If lKey <= 0 Then
            strErrorMsg = "MortReleaseID错误!"
            Return False
        End If
        ' The reload is skipped only when this object already holds that key unchanged; an object
        ' in Update status is reloaded and loses its edits.
        If Not (lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoaded And lKey = MortReleaseID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "MortReleaseID装载数据错误!"
                Return False
            End If
        End If
        ' Any matching row, whatever its content, blocks the delete; the recordset is closed on
        ' both paths.
        Dim strSQL As String = "select * from  WMSINITEMCUSTOM where  MortReleaseID=" & lKey
        Dim objRsSale As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsSale.EOF Then
            strErrorMsg = "有历史记录，不能删除!"
            objRsSale.Close()
            Return False
        End If
        objRsSale.Close()
        Return True
    End Function
    '私有成员
    '从数据库读取
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' L0 closes the recordset if it is still open, so a failure while reading fields does not
        ' leave it open.
        On Error GoTo L0

        Dim bRet As Boolean
        Dim myRs As ADODB.Recordset
        myRs = G_objService.DB_ExecSelectSQL("Select * From WMSOpMortRelease Where MortReleaseID = " & lKey, False)

        ' A missing row returns False without adding text, so LoadFromDB's message for it holds
        ' only earlier text plus ErrorToString.
        If myRs.EOF Then
            bRet = False
            myRs.Close()
            Return bRet
        Else
            bRet = True
        End If

        ' Each column goes through the service helpers and is written straight into the field
        ' rather than through a setter, so the status is not touched here; the caller sets it.
        lMortReleaseID = G_objService.SB_MyVal(myRs.Fields("MortReleaseID").Value)
        lMortgageID = G_objService.SB_MyVal(myRs.Fields("MortgageID").Value)
        dtMakingDate = G_objService.DB_MyDate(myRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(myRs.Fields("MakingPersonNo").Value)
        strReleaseFlowNo = G_objService.SB_MyTrim(myRs.Fields("ReleaseFlowNo").Value)
        strReleaseCode = G_objService.SB_MyTrim(myRs.Fields("ReleaseCode").Value)
        dtReleaseDate = G_objService.DB_MyDate(myRs.Fields("ReleaseDate").Value)
        cReleaseAmount = G_objService.SB_MyVal(myRs.Fields("ReleaseAmount").Value)
        strReleaseNote = G_objService.SB_MyTrim(myRs.Fields("ReleaseNote").Value)
        lConfirmFlag = G_objService.SB_MyVal(myRs.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(myRs.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(myRs.Fields("ConfirmPersonNo").Value)

        myRs.Close()
        Return bRet

L0:
        If Not myRs Is Nothing AndAlso myRs.State = ADODB.ObjectStateEnum.adStateOpen Then myRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    'SQL
    Friend Function GetUpdateSQL() As String
        ' Every column except the key is written, so the UPDATE overwrites the whole row with the
        ' in-memory values, including the three confirm columns.
        Dim strRet As String = "Update WMSOpMortRelease Set "

        strRet = strRet & "MortgageID=" & lMortgageID & ","
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form; the cleared default
        ' becomes '1900-01-01 00:00:00'.
        strRet = strRet & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Strings pass through SB_FormatSQLString and are wrapped in single quotes; numeric fields
        ' are concatenated unquoted.
        strRet = strRet & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strRet = strRet & "ReleaseFlowNo='" & G_objService.SB_FormatSQLString(strReleaseFlowNo) & "',"
        strRet = strRet & "ReleaseCode='" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strRet = strRet & "ReleaseDate='" & Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "ReleaseAmount=" & cReleaseAmount & ","
        strRet = strRet & "ReleaseNote='" & G_objService.SB_FormatSQLString(strReleaseNote) & "',"
        strRet = strRet & "ConfirmFlag=" & lConfirmFlag & ","
        strRet = strRet & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        strRet = strRet & " Where MortReleaseID=" & lMortReleaseID

        Return strRet
    End Function

    Friend Function GetInsertSQL() As String
        ' The column list and the Values list below must stay in the same order, eleven entries
        ' each; MortReleaseID is not inserted here, and SaveToDB takes the key from
        ' DB_GetInsertID.
        Dim strRet As String = "Insert Into WMSOpMortRelease ("
        strRet = strRet & "MortgageID,"
        strRet = strRet & "MakingDate,"
        strRet = strRet & "MakingPersonNo,"
        strRet = strRet & "ReleaseFlowNo,"
        strRet = strRet & "ReleaseCode,"
        strRet = strRet & "ReleaseDate,"
        strRet = strRet & "ReleaseAmount,"
        strRet = strRet & "ReleaseNote,"
        strRet = strRet & "ConfirmFlag,"
        strRet = strRet & "ConfirmDate,"
        strRet = strRet & "ConfirmPersonNo"
        strRet = strRet & ") Values("
        strRet = strRet & "" & lMortgageID & ","
        strRet = strRet & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strReleaseFlowNo) & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strRet = strRet & "'" & Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "" & cReleaseAmount & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strReleaseNote) & "',"
        strRet = strRet & "" & lConfirmFlag & ","
        strRet = strRet & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
        strRet = strRet & ")"

        Return strRet
    End Function

    '清除
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to a state that SaveToDB will insert; IDs of -1 mean "no row" to
        ' LoadFromDB and Delete, and the date strings are converted to Date on assignment.
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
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

    '设置缺省值
    Private Sub SetDefaultNew()
        ClearData()
    End Sub


    ''' <summary>
    ''' Only Loaded moves to Update; New stays New so the next save still inserts, and Update and
    ''' Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysObjStatusNew
            Case SysConst.SysObjStatusConstants.sysObjStatusUpdate
            Case SysConst.SysObjStatusConstants.sysObjStatusLoaded
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusUpdate
            Case SysConst.SysObjStatusConstants.sysObjStatusDelete
        End Select

    End Sub
    ''' <summary>
    ''' Works on a temporary object loaded with lKeyID, so this instance's fields and status do not
    ''' change; reload this object before calling SaveToDB on it, because GetUpdateSQL would write
    ''' its old confirm values back.
    ''' </summary>
    Public Function MakeConfirm(lKeyID As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim objTmp As WMSOpMortRelease = New WMSOpMortRelease()
        objTmp.SetService(G_objService)
        If Not objTmp.LoadFromDB(lKeyID) Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If
        ' Any positive flag counts as already confirmed; for example, a flag of 1 is refused with
        ' an error.
        If objTmp.ConfirmFlag > 0 Then
            strErrorMsg = "已完成，不可重复操作！"
            Return False
        End If
        ' The confirm date comes from the database's GetDate() rather than the client clock, and
        ' the person number comes from the service parameter LG_GetParaStr(101).
        Dim strSQL As String = "Update WMSOpMortRelease Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where MortReleaseID=" & objTmp.lMortReleaseID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' The log row is written only after the update succeeds, and its own result is
            ' ignored, so the method returns True even if logging fails.
            G_objService.DB_ExecUpdateSQL(Fennoza.AWWMSMain.modSysLog.GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:N->Y", "", "", "", "", 0, 0, "", ""), False)
            Return True
        Else
            ' Here the service's message replaces the error text rather than being appended to it.
            strErrorMsg = G_objService.ErrorMessage()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reverses MakeConfirm through a temporary copy, so this instance is likewise left unchanged
    ''' and needs a reload before it is saved.
    ''' </summary>
    Public Function MakeConfirmCancel(lKeyID As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim objTmp As WMSOpMortRelease = New WMSOpMortRelease()
        objTmp.SetService(G_objService)
        If Not objTmp.LoadFromDB(lKeyID) Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If
        ' Only exactly 0 counts as unconfirmed, so any other value, negative ones included, can be
        ' cancelled.
        If objTmp.ConfirmFlag = 0 Then
            strErrorMsg = "未审核，不可操作！"
            Return False
        End If
        ' Resets the three confirm columns to the same defaults that ClearData uses.
        Dim strSQL As String = "Update WMSOpMortRelease Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where MortReleaseID=" & objTmp.MortReleaseID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' Follows the same order as MakeConfirm: the log row is written only after a
            ' successful update, with "Y->N" in place of "N->Y".
            G_objService.DB_ExecUpdateSQL(Fennoza.AWWMSMain.modSysLog.GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:Y->N", "", "", "", "", 0, 0, "", ""), False)
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage()
            Return False
        End If
    End Function
End Class
