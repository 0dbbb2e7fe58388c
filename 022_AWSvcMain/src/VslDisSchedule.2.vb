''' <summary>
''' Holds one VslDisSchedule row in memory and keeps it in step with the database through a status
''' field. A new object starts in New status with ID -1. Changing any data property moves a Normal
''' object to Update. SaveToDB then inserts or updates according to that status and sets it back to
''' Normal, while LoadFromDB fills the fields and sets Normal. SetService must succeed first,
''' because every database method goes through the shared G_objService. Each failure path appends
''' its text to the error message that ErrorMessage exposes.
''' </summary>
Public Class VslDisSchedule
    Inherits CalvoBex.SysBaseCargo


    '***********************************           ↓以下为对象定义            ****************************************'


    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and do not replace it; ClearData does not reset it, so
    ''' later calls can add to earlier messages.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Holds -1 while the row has no stored ID; SaveToDB sets it from DB_GetInsertID, and
    ''' GetUpdateSQL and Delete use it as the WHERE key.
    ''' </summary>
    Private lDisScheduleID As Integer    '' 主键
    Private strLoadingPortNo As String    '' 起运港
    Private strDeliveryPortNo As String    '' 目的港
    Private strVessleName As String    '' 船名
    Private strVoyage As String    '' 航次
    Private strDeliAgentNo As String    '' 目的港代理
    Private dtDisETA As Date    '' 开船日期
    Private dtDisETD As Date
    Private dtDestETA As Date    '' 到达日期
    Private dtCutDate As Date    '' 截卸货日期
    Private strDisNote As String    '' 描述
    Private strDisAgentNo As String    '' 起运港代理
    ''' <summary>
    ''' Reset to -1 by ClearData; both SQL builders write it unquoted as a number.
    ''' </summary>
    Private lOrderBillID As Integer    '' 差单分组.
    ''' <summary>
    ''' SetFlowNo fills this just before an insert, but only while it is still empty.
    ''' </summary>
    Private strDisCode As String    '' 代号.

    ''' <summary>
    ''' Starts the object through ClearData, so it is in New status with ID -1 and the reset
    ''' defaults until something is loaded.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False the previously held
    ''' G_objService is left as it was.
    ''' </summary>
    Public Function SetService(
                    ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the status directly and bypasses ChangeObjStatus, so a caller can force a
    ''' state; for example, setting Update makes SaveToDB run an UPDATE.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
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
    ''' Unlike the other setters, this one leaves the status alone, so setting an ID and then
    ''' calling LoadFromDB() with no argument loads that row.
    ''' </summary>
    Public Property DisScheduleID() As Integer
        Get
            Return lDisScheduleID
        End Get
        Set(ByVal lValue As Integer)
            lDisScheduleID = lValue
        End Set
    End Property


    ''' <summary>
    ''' Every data setter follows this pattern: the status changes only when the value really
    ''' differs, so assigning the same value to a Normal object keeps it Normal and SaveToDB writes
    ''' nothing.
    ''' </summary>
    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal strParam As String)
            If strLoadingPortNo <> strParam Then
                strLoadingPortNo = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal strParam As String)
            If strDeliveryPortNo <> strParam Then
                strDeliveryPortNo = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal strParam As String)
            If strVessleName <> strParam Then
                strVessleName = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal strParam As String)
            If strVoyage <> strParam Then
                strVoyage = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliAgentNo() As String
        Get
            Return strDeliAgentNo
        End Get
        Set(ByVal strParam As String)
            If strDeliAgentNo <> strParam Then
                strDeliAgentNo = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date values are compared exactly, so a change in the time part alone also marks the object
    ''' for update.
    ''' </summary>
    Public Property DisETA() As Date
        Get
            Return dtDisETA
        End Get
        Set(ByVal dtParam As Date)
            If dtDisETA <> dtParam Then
                dtDisETA = dtParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisETD() As Date
        Get
            Return dtDisETD
        End Get
        Set(ByVal dtParam As Date)
            If dtDisETD <> dtParam Then
                dtDisETD = dtParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestETA() As Date
        Get
            Return dtDestETA
        End Get
        Set(ByVal dtParam As Date)
            If dtDestETA <> dtParam Then
                dtDestETA = dtParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CutDate() As Date
        Get
            Return dtCutDate
        End Get
        Set(ByVal dtParam As Date)
            If dtCutDate <> dtParam Then
                dtCutDate = dtParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisNote() As String
        Get
            Return strDisNote
        End Get
        Set(ByVal strParam As String)
            If strDisNote <> strParam Then
                strDisNote = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisAgentNo() As String
        Get
            Return strDisAgentNo
        End Get
        Set(ByVal strParam As String)
            If strDisAgentNo <> strParam Then
                strDisAgentNo = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal lValue As Integer)
            If lOrderBillID <> lValue Then
                lOrderBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DisCode() As String
        Get
            Return strDisCode
        End Get
        Set(ByVal strParam As String)
            If strDisCode <> strParam Then
                strDisCode = strParam
                ChangeObjStatus()
            End If
        End Set
    End Property
    '***********************************           ↑以上为属性定义            ****************************************'


    '***********************************           ↓以下为方法定义            ****************************************'


    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Without an argument the key is the current ID; when that is still -1 the call returns
        ' False and leaves both the fields and the error message untouched.
        Dim lRecordExists As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lDisScheduleID
        End If
        If lKey < 0 Then
            Return False
        End If

        lRecordExists = False
        If G_objService.DB_IsConnect() Then

            ' Any failure to read the row jumps to L1, which clears all fields, so earlier loaded
            ' data is lost and the object becomes New with ID -1.
            If LoadDataFromDB(lKey) Then
                lDisScheduleID = lKey
                lRecordExists = True
            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status becomes Normal only after a successful read, so later setter calls correctly
        ' switch the object to Update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus
        Return lRecordExists

L1:
        ' ClearData runs before the error text is appended. The error text is the current runtime
        ' error, so a plain GoTo with no runtime error adds only the message set just before it.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Prepares a duplicate. After this call the object is New with ID -1, and SaveToDB inserts
        ' a fresh row with the same field values. For example, with row 42 loaded and unchanged,
        ' CopyFromDB(42) then SaveToDB() creates a second row with a new ID.
        If lKey < 0 Then
            lKey = lDisScheduleID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' When this key is already loaded and unchanged, the object is turned into a new one in
        ' place without a reload; as on the reload path, its ID drops to -1.
        If lKey = lDisScheduleID And _
           lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus Then
            lDisScheduleID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
            Return True
        Else

            ' An object in Update status takes this path even for its own key, so unsaved edits
            ' are replaced by the stored values. DisCode is kept, so SetFlowNo will not generate a
            ' new code for the copy.
            If LoadFromDB(lKey) Then
                lDisScheduleID = -1

                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on the status. New inserts, Update rewrites every column, Normal succeeds without
    ''' touching the database, and any other status fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
                    ' Must run before GetInsertSQL so that a code generated here is part of the
                    ' INSERT.
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' A result of 0 or less means failure. The ID then holds that value and the
                    ' status stays New, so a retry attempts another insert.
                    lDisScheduleID = G_objService.DB_GetInsertID(strSQL, False)
                    If lDisScheduleID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SUpdateStatus
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so this counts as success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Success returns the True assigned in the Select; without this exit the code would fall
        ' into L1 and return False.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with the current ID when none is given. After a
    ''' success the object is cleared in every case, even when the key belonged to a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lDisScheduleID
        End If
        ' A negative key after the fallback means there is nothing to delete; the method fails
        ' with a message and leaves the database alone.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then
            strSQL = _
            "Delete From VslDisSchedule Where DisScheduleID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' On this failure path the fields are kept, unlike LoadFromDB, which clears them
                ' when it fails.
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Leaves the object blank in New status with ID -1, so a later SaveToDB would insert it as
        ' new.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row straight into the backing fields, so the setters and ChangeObjStatus are
    ''' bypassed; LoadFromDB sets the status afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As ADODB.Recordset
        On Error GoTo L0
        rsData = G_objService.DB_ExecSelectSQL( _
            "Select * From VslDisSchedule " & _
            "Where DisScheduleID = " & lKey, False)
        ' No matching row returns False without setting any error text, so the caller's message
        ' carries only the runtime error text, if any.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Each column goes through a service helper before it is stored: text through SB_MyTrim,
        ' dates through DB_MyDate and the number through SB_MyVal.
        strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsData.Fields("Voyage").Value)
        strDeliAgentNo = G_objService.SB_MyTrim(rsData.Fields("DeliAgentNo").Value)
        dtDisETA = G_objService.DB_MyDate(rsData.Fields("DisETA").Value)
        dtDisETD = G_objService.DB_MyDate(rsData.Fields("DisETD").Value)
        dtDestETA = G_objService.DB_MyDate(rsData.Fields("DestETA").Value)
        dtCutDate = G_objService.DB_MyDate(rsData.Fields("CutDate").Value)
        strDisNote = G_objService.SB_MyTrim(rsData.Fields("DisNote").Value)
        strDisAgentNo = G_objService.SB_MyTrim(rsData.Fields("DisAgentNo").Value)
        ' If the value does not fit CInt, an error is raised and handled at L0 like any other read
        ' failure.
        lOrderBillID = CInt(G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value))
        strDisCode = G_objService.SB_MyTrim(rsData.Fields("DisCode").Value)
        rsData.Close()


        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The error can occur after the recordset was opened, so it is closed here only when it
        ' exists and is still open.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        Return False
    End Function

    ''' <summary>
    ''' Rewrites all thirteen data columns whatever was changed. Text goes through
    ''' SB_FormatSQLString inside quotes, dates become quoted yyyy-MM-dd HH:mm:ss text, and
    ''' OrderBillID stays unquoted. A reset date is therefore written as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmp As String
        strTmp = _
        "Update VslDisSchedule Set "
        strTmp = strTmp & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strTmp = strTmp & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strTmp = strTmp & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strTmp = strTmp & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strTmp = strTmp & "DeliAgentNo='" & G_objService.SB_FormatSQLString(strDeliAgentNo) & "',"
        strTmp = strTmp & "DisETA='" & Format(dtDisETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DisETD='" & Format(dtDisETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DestETA='" & Format(dtDestETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "CutDate='" & Format(dtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "DisNote='" & G_objService.SB_FormatSQLString(strDisNote) & "',"
        strTmp = strTmp & "DisAgentNo='" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
        strTmp = strTmp & "OrderBillID=" & lOrderBillID & ","
        strTmp = strTmp & "DisCode='" & G_objService.SB_FormatSQLString(strDisCode) & "'"
        ' The key is taken from lDisScheduleID and is never part of the SET list.
        strTmp = strTmp & " Where DisScheduleID=" & lDisScheduleID

        Return strTmp
    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same order and count, thirteen each.
    ''' DisScheduleID is left out because the database assigns it and SaveToDB reads it back.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strFld, strVal As String

        strFld = "Insert Into VslDisSchedule ("
        strFld = strFld & "LoadingPortNo,"
        strFld = strFld & "DeliveryPortNo,"
        strFld = strFld & "VessleName,"
        strFld = strFld & "Voyage,"
        strFld = strFld & "DeliAgentNo,"
        strFld = strFld & "DisETA,"
        strFld = strFld & "DisETD,"
        strFld = strFld & "DestETA,"
        strFld = strFld & "CutDate,"
        strFld = strFld & "DisNote,"
        strFld = strFld & "DisAgentNo,"
        strFld = strFld & "OrderBillID,"
        strFld = strFld & "DisCode"
        strFld = strFld & ") Values("
        strVal = "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strDeliAgentNo) & "',"
        strVal = strVal & "'" & Format(dtDisETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strVal = strVal & "'" & Format(dtDisETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strVal = strVal & "'" & Format(dtDestETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strVal = strVal & "'" & Format(dtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strDisNote) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
        strVal = strVal & lOrderBillID & ","
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(strDisCode) & "'"
        strVal = strVal & ")"

        GetInsertSQL = strFld & strVal
    End Function

    ''' <summary>
    ''' Resets every field to its empty value: -1 for both IDs, empty strings and 1900-01-01 for the
    ''' dates. It also returns the status to New, so saving afterwards inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
        lDisScheduleID = -1
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        strVessleName = ""
        strVoyage = ""
        strDeliAgentNo = ""
        dtDisETA = CDate("1900-01-01")
        dtDisETD = CDate("1900-01-01")
        dtDestETA = CDate("1900-01-01")
        dtCutDate = CDate("1900-01-01")
        strDisNote = ""
        strDisAgentNo = ""
        lOrderBillID = -1
        strDisCode = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Update. A New object stays New, so edits made before its first save
    ''' still lead to an insert, and an Update or SDeleteAtStatus object keeps its status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SNewStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SUpdateStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SNormalStatus
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SUpdateStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SDeleteAtStatus
        End Select
    End Sub

    ''' <summary>
    ''' Runs only for inserts from SaveToDB. When the generator returns an empty string, DisCode
    ''' stays empty and the insert still goes ahead.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String
        If strDisCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(91, "")
            If strFlowNo <> "" Then
                strDisCode = strFlowNo
            End If


        End If

    End Sub
    '***********************************           ↑以上为方法定义            ****************************************'


End Class
