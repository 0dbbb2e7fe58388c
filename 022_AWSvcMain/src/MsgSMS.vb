' Keeps one row of the MsgSMS table in memory, keyed by MsgSMSID, and moves it to and from the
' database through G_objService, which SetService assigns only when the given server reports a
' live connection. LoadFromDB and CopyFromDB read a row through LoadDataFromDB. SaveToDB writes it
' back with SQL from GetInsertSQL or GetUpdateSQL, and Delete removes it. lObjStatus picks the
' write: CopyNew inserts, ToChange updates, and NoChange writes nothing. ChangeObjStatus moves
' NoChange to ToChange whenever a data property setter stores a different value.
Option Strict Off
Option Explicit On

Public Class MsgSMS : Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Save state read by SaveToDB. ClearData sets it to CopyNew, a successful load or save sets
    ''' NoChange, and ChangeObjStatus turns NoChange into ToChange.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text. Failing methods set it or extend it with ErrorToString(), and ClearData does not
    ''' reset it, so it can still hold text from an earlier call.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Row key, where -1 means no row is held. LoadFromDB, CopyFromDB and Delete fall back to it
    ''' when called without a key, and they stop when it is still negative.
    ''' </summary>
    Private lMsgSMSID As Integer
    Private lSMSType As Integer
    Private lSMSStatus As Integer
    Private strMobileCode As String
    Private strSMSMessage As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strCompanyNo As String
    Private lSendStatus As Integer
    Private lOutSMSID As Integer

    Public Sub New()

        ' A new object starts cleared, with state CopyNew and key -1, so its first SaveToDB
        ' inserts a row.
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' If the server is not connected, this returns False and any G_objService set earlier stays in
    ''' place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The state is stored directly, without ChangeObjStatus's rules, so a caller can force
            ' a state such as CopyNew to make SaveToDB insert.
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
    ''' Unlike the data properties, setting the key does not mark the object changed. It only
    ''' selects the row that LoadFromDB, Delete or the Where clause of an update will target.
    ''' </summary>
    Public Property MsgSMSID() As Integer
        Get
            MsgSMSID = lMsgSMSID
        End Get
        Set(ByVal Value As Integer)
            lMsgSMSID = Value
        End Set
    End Property

    Public Property SMSType() As Integer
        Get
            SMSType = lSMSType
        End Get
        Set(ByVal Value As Integer)
            ' Comparing first keeps a re-assignment of the same value from moving a loaded object
            ' to ToChange, which would cause an update with nothing new.
            If lSMSType <> Value Then
                lSMSType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SMSStatus() As Integer
        Get
            SMSStatus = lSMSStatus
        End Get
        Set(ByVal Value As Integer)
            If lSMSStatus <> Value Then
                lSMSStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MobileCode() As String
        Get
            MobileCode = strMobileCode
        End Get
        Set(ByVal Value As String)
            If strMobileCode <> Value Then
                strMobileCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SMSMessage() As String
        Get
            SMSMessage = strSMSMessage
        End Get
        Set(ByVal Value As String)
            If strSMSMessage <> Value Then
                strSMSMessage = Value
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

    Public Property CompanyNo() As String
        Get
            CompanyNo = strCompanyNo
        End Get
        Set(ByVal Value As String)
            If strCompanyNo <> Value Then
                strCompanyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendStatus() As Integer
        Get
            SendStatus = lSendStatus
        End Get
        Set(ByVal Value As Integer)
            If lSendStatus <> Value Then
                lSendStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutSMSID() As Integer
        Get
            OutSMSID = lOutSMSID
        End Get
        Set(ByVal Value As Integer)
            If lOutSMSID <> Value Then
                lOutSMSID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row lKey, or the held key when lKey is omitted or negative. A key that is still
    ''' negative returns False without error text and changes nothing. On success the key is stored
    ''' and the state becomes NoChange. On any failure, including no matching row, the object is
    ''' cleared and the error text is extended.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMsgSMSID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' LoadDataFromDB fills only the data fields, so the key is recorded here.
                lMsgSMSID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' NoChange is set only after a complete load, so the values just read count as saved and
        ' an immediate SaveToDB writes nothing.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange

        Exit Function

L1:
        ' Clearing leaves no half-loaded values behind, because the object goes back to CopyNew
        ' with key -1.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. For example, CopyFromDB(42) loads row 42 and
    ''' then sets key -1 and state CopyNew, so the next SaveToDB inserts a second row with row 42's
    ''' values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lMsgSMSID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The record already held matches the database, so it is reused without a reload. Here
        ' MsgSMSID becomes -1 as after a reload, and SaveToDB sets it to the insert ID.
        If lKey = lMsgSMSID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange Then
            lMsgSMSID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
            CopyFromDB = True
            Exit Function
        End If

        ' When the load fails, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) = True Then
            lMsgSMSID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Writes according to lObjStatus. It returns True only when the write succeeded or no write
    ''' was needed, and it refuses ToDelete or any other state with error text.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect = True Then

            Dim strSQL As String

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
                    strSQL = GetInsertSQL()
                    ' The new key comes from the insert itself. A value of 0 or less counts as a
                    ' failed insert, and that value then stays in lMsgSMSID.
                    lMsgSMSID = G_objService.DB_GetInsertID(strSQL, False)

                    If lMsgSMSID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange
                    ' The update targets the row in lMsgSMSID, so that key must be the one that
                    ' was loaded or inserted.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                    SaveToDB = True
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

    ''' <summary>
    ''' Deletes row lKey, or the held row when lKey is omitted, and fails with error text when the
    ''' key is negative. After a successful delete the held values are cleared, even when lKey named
    ''' a different row from the one held.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMsgSMSID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then

            Dim strSQL As String

            strSQL = "Delete From MsgSMS Where MsgSMSID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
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
        ' ClearData returns the object to CopyNew with key -1, so a later SaveToDB would insert
        ' the cleared values as a new row.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

    ''' <summary>
    ''' Runs the select for one key and copies each column into its field through the service's
    ''' conversion helpers. It returns False without error text when no row matches, and False with
    ''' error text when reading fails. It leaves lMsgSMSID and lObjStatus to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rdData As ADODB.Recordset
        rdData = G_objService.DB_ExecSelectSQL("Select * From MsgSMS Where MsgSMSID = " & lKey, False)

        ' EOF straight after the select means that no row has this key.
        If rdData.EOF = True Then
            LoadDataFromDB = False
            rdData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lSMSType = G_objService.SB_MyVal(rdData.Fields("SMSType").Value)
        lSMSStatus = G_objService.SB_MyVal(rdData.Fields("SMSStatus").Value)
        strMobileCode = G_objService.SB_MyTrim(rdData.Fields("MobileCode").Value)
        strSMSMessage = G_objService.SB_MyTrim(rdData.Fields("SMSMessage").Value)
        dtMakingDate = G_objService.DB_MyDate(rdData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdData.Fields("MakingPersonNo").Value)
        strCompanyNo = G_objService.SB_MyTrim(rdData.Fields("CompanyNo").Value)
        lSendStatus = G_objService.SB_MyVal(rdData.Fields("SendStatus").Value)
        lOutSMSID = G_objService.SB_MyVal(rdData.Fields("OutSMSID").Value)
        rdData.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is Nothing when the select itself failed, and closing an ADO recordset
        ' that is already closed raises another error inside the handler.
        If Not rdData Is Nothing Then
            If rdData.State = ADODB.ObjectStateEnum.adStateOpen Then rdData.Close()
        End If
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Builds one Update that rewrites all nine data columns. Strings go through SB_FormatSQLString
    ''' inside single quotes, numbers go in as they are, and the date is formatted as yyyy-MM-dd
    ''' HH:mm:ss, so the cleared date becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update MsgSMS Set "

        strSQL = strSQL & "SMSType=" & lSMSType & ","
        strSQL = strSQL & "SMSStatus=" & lSMSStatus & ","
        strSQL = strSQL & "MobileCode='" & G_objService.SB_FormatSQLString(strMobileCode) & "',"
        strSQL = strSQL & "SMSMessage='" & G_objService.SB_FormatSQLString(strSMSMessage) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSQL = strSQL & "SendStatus=" & lSendStatus & ","
        ' The last column has no trailing comma because the Where clause follows it.
        strSQL = strSQL & "OutSMSID=" & lOutSMSID & ""

        strSQL = strSQL & " Where MsgSMSID=" & lMsgSMSID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Leaves MsgSMSID out of the column list so the database assigns the key, which DB_GetInsertID
    ''' then returns. Each value below must stay in the same position as its column name here.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into MsgSMS ("

        strSQL = strSQL & "SMSType,"
        strSQL = strSQL & "SMSStatus,"
        strSQL = strSQL & "MobileCode,"
        strSQL = strSQL & "SMSMessage,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CompanyNo,"
        strSQL = strSQL & "SendStatus,"
        strSQL = strSQL & "OutSMSID"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lSMSType & ","
        strSQL = strSQL & lSMSStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMobileCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSMSMessage) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSQL = strSQL & lSendStatus & ","
        strSQL = strSQL & lOutSMSID & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets the object to the state of a new one: CopyNew, key -1, zeros and empty strings,
    ''' 1900-01-01 for the date and -1 for OutSMSID. It leaves strErrorMsg and G_objService as they
    ''' are.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew
        lMsgSMSID = -1
        lSMSType = 0
        lSMSStatus = 0
        strMobileCode = ""
        strSMSMessage = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCompanyNo = ""
        lSendStatus = 0
        lOutSMSID = -1

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only NoChange moves, to ToChange. CopyNew stays CopyNew, so an unsaved object is still
    ''' inserted rather than updated. ToChange is already pending, and ToDelete is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_CopyNew

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_NoChange
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToChange
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_ToDelete

        End Select

    End Sub

End Class
