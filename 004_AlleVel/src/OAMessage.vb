' Holds one MsgMessage row in memory and reads, writes and deletes it through G_objService, which
' SetService assigns and every database method here reads. The private status lObjStatus decides
' what SaveToDB does. ClearData and any failed load set it to Copy, so the next save inserts. A
' successful load or save sets it to Clean. Any property setter that really changes a value moves
' Clean to Modifiy through ChangeObjStatus, so the next save updates. CopyFromDB loads a row and
' then drops its key, so saving writes the same values as a new row; database methods catch errors
' with On Error, return False and append the text to ErrorMessage.
Imports ADODB
Imports CalvoBex

Public Class OAMessage

    ''' <summary>
    ''' Picks insert, update or no write in SaveToDB; the constructor's ClearData starts it at Copy.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text rather than replace it; only Delete's missing-key branch
    ''' overwrites it, and ClearData leaves it alone.
    ''' </summary>
    Private strErrorMsg As String


    'Properties
	Private lMessageID As Integer
	Private strMakingPersonNo As String
	Private dtMakingDate As Date
	Private strLatestPersonNo As String
	Private dtLatestDate As Date
	Private strSubstract As String
	Private strContent As String
	Private lLevelCount As Integer
	Private lMessageType As Integer
	Private dtValidFromDate As Date
	Private dtValidToDate As Date
	Private strMsgNote As String
	Private strHTMLLink As String
	Private strRegistName As String
	Private lValidFlag As Integer
	Private lAutoDelFlag As Integer

    ''' <summary>
    ''' Every new object starts with key -1, default values and status Copy, so saving it without
    ''' loading inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置数据库联结
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Only a connected service is stored; on False the earlier G_objService stays. That name
        ' is not a member of this class, so the assignment reaches beyond this instance.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' This setter bypasses ChangeObjStatus, so a caller can force any state; setting
            ' Clean, for instance, makes SaveToDB return True without writing.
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

	Public Property MessageID() As Integer
		Get
			Return lMessageID
		End Get
		Set(ByVal Value As Integer)
			' Does not touch the status: on a Clean object a new key is never saved, and on a
			' Modifiy object the next update is aimed at the row with this key.
			lMessageID = Value
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			' As in every setter below, an equal value leaves the status alone and a different one
			' turns Clean into Modifiy; VB string comparison treats Nothing and "" as equal, so
			' that swap counts as no change.
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set(ByVal Value As Date)
			' Date comparison includes the time part, so the same day at another hour counts as a
			' change.
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestPersonNo() As String
		Get
			Return strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestDate() As Date
		Get
			Return dtLatestDate
		End Get
		Set(ByVal Value As Date)
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Substract() As String
		Get
			Return strSubstract
		End Get
		Set(ByVal Value As String)
			If strSubstract <> Value Then
				strSubstract = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Content() As String
		Get
			Return strContent
		End Get
		Set(ByVal Value As String)
			If strContent <> Value Then
				strContent = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LevelCount() As Integer
		Get
			Return lLevelCount
		End Get
		Set(ByVal Value As Integer)
			If lLevelCount <> Value Then
				lLevelCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MessageType() As Integer
		Get
			Return lMessageType
		End Get
		Set(ByVal Value As Integer)
			If lMessageType <> Value Then
				lMessageType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ValidFromDate() As Date
		Get
			Return dtValidFromDate
		End Get
		Set(ByVal Value As Date)
			If dtValidFromDate <> Value Then
				dtValidFromDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ValidToDate() As Date
		Get
			Return dtValidToDate
		End Get
		Set(ByVal Value As Date)
			If dtValidToDate <> Value Then
				dtValidToDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MsgNote() As String
		Get
			Return strMsgNote
		End Get
		Set(ByVal Value As String)
			If strMsgNote <> Value Then
				strMsgNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property HTMLLink() As String
		Get
			Return strHTMLLink
		End Get
		Set(ByVal Value As String)
			If strHTMLLink <> Value Then
				strHTMLLink = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property RegistName() As String
		Get
			Return strRegistName
		End Get
		Set(ByVal Value As String)
			If strRegistName <> Value Then
				strRegistName = Value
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

	Public Property AutoDelFlag() As Integer
		Get
			Return lAutoDelFlag
		End Get
		Set(ByVal Value As Integer)
			If lAutoDelFlag <> Value Then
				lAutoDelFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property


    '从数据库中读出数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any error from the service or the recordset jumps to L1, which wipes the object.
        On Error GoTo L1

        ' The default -1 rereads the attached row, e.g. after loading 42, LoadFromDB() reads 42
        ' again; with no row attached it returns False without touching fields or ErrorMessage.
        If lKey < 0 Then lKey = lMessageID
        If lKey < 0 Then Return False

        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' The key is adopted only after the fields were read, so a failed read never
                ' leaves a new key with old data.
                lMessageID = lKey
                bReturn = True
            Else
                ' A missing row sets no message of its own; L1 only appends ErrorToString().
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Clean records that memory matches the database, so later setter changes switch to
        ' Modifiy.
        lObjStatus = SysConst.SysObjStatusConstants.Clean
        Return bReturn

L1:
        ' ClearData sets status Copy and key -1, so after a failed load the earlier contents are
        ' gone and a save would insert defaults.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '复制该数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lMessageID
        If lKey < 0 Then Return False
        ' If this row is already loaded and unchanged, the database is not read again; the key is
        ' cleared and the status changes, as in the other branch.
        If lKey = lMessageID And lObjStatus = SysConst.SysObjStatusConstants.Clean Then
            lMessageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Copy
            Return True
        Else
            ' On failure LoadFromDB has already cleared the object, leaving it blank in Copy
            ' state.
            If LoadFromDB(lKey) Then
				' Key -1 plus Copy makes SaveToDB insert the loaded values: load 42, CopyFromDB(),
				' SaveToDB() gives a new row with a fresh key and leaves row 42 as it was.
				lMessageID = -1
                lObjStatus = SysConst.SysObjStatusConstants.Copy
                Return True
            Else
                Return False
            End If
        End If
    End Function

    '保存到数据库（新增或更新）
    Public Function SaveToDB() As Boolean
		On Error GoTo L1

        Dim bReturn As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Copy '插入
                    ' Fills an empty RegistName from MakingPersonNo before the SQL is built, so
                    ' the looked-up name is part of the insert.
                    CheckRegistName()

                    strSQL = GetInsertSQL()
                    ' Only a positive returned key counts as success; on failure that returned
                    ' value stays in lMessageID and the status stays Copy, so a second SaveToDB
                    ' retries the insert.
                    lMessageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMessageID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Clean
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Modifiy '更新
                    CheckRegistName()

                    ' The update is aimed at lMessageID; on failure the status stays Modifiy, so a
                    ' retry updates again.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Clean
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so nothing is written and the call
                ' succeeds.
                Case SysConst.SysObjStatusConstants.Clean
                    bReturn = True
                ' Reached by the Delete status or any other value, which this method cannot save.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bReturn

L1:
        ' The status keeps its value from before the call, so the caller can correct the data and
        ' call again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库中删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' Same key fallback as LoadFromDB, but a missing key here replaces ErrorMessage with a
        ' prompt instead of returning silently.
        If lKey < 0 Then lKey = lMessageID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The integer key goes straight into the text; the statement removes only the
            ' MsgMessage row.
            strSQL = "Delete From MsgMessage Where MessageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                If lKey = lMessageID Then lObjStatus = SysConst.SysObjStatusConstants.Copy
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Runs only when lKey named the loaded row; deleting another row keeps the loaded fields.
        If lKey = lMessageID Then ClearData()
        Return bReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库中载入数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim bReturn As Boolean
        Dim rsData As Recordset
        ' Only the first row of the result is read.
        rsData = G_objService.DB_ExecSelectSQL("Select * From MsgMessage Where MessageID = " & lKey, False)
        ' Exit Function returns the function's default value, False, after closing the recordset.
        If rsData.EOF Then
            bReturn = False
            rsData.Close()
            Exit Function
        End If

        bReturn = True

		' Fields are set directly, not through the setters, so the status is untouched here;
		' LoadFromDB sets Clean afterwards. A column name missing from the table raises an error
		' that L0 catches, after some fields may already be overwritten.
		strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
		strSubstract = G_objService.SB_MyTrim(rsData.Fields("Substract").Value)
		strContent = G_objService.SB_MyTrim(rsData.Fields("Content").Value)
		lLevelCount = G_objService.SB_MyVal(rsData.Fields("LevelCount").Value)
		lMessageType = G_objService.SB_MyVal(rsData.Fields("MessageType").Value)
		dtValidFromDate = G_objService.DB_MyDate(rsData.Fields("ValidFromDate").Value)
		dtValidToDate = G_objService.DB_MyDate(rsData.Fields("ValidToDate").Value)
		strMsgNote = G_objService.SB_MyTrim(rsData.Fields("MsgNote").Value)
		strHTMLLink = G_objService.SB_MyTrim(rsData.Fields("HTMLLink").Value)
		strRegistName = G_objService.SB_MyTrim(rsData.Fields("RegistName").Value)
		lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
		lAutoDelFlag = G_objService.SB_MyVal(rsData.Fields("AutoDelFlag").Value)

        rsData.Close()
        Return bReturn

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsData is Nothing when the select itself failed, and an already closed recordset is not
        ' closed again.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function

    ''' <summary>
    ''' Every column is rewritten from memory, changed or not. Strings go through SB_FormatSQLString
    ''' inside quotes, dates become quoted "yyyy-MM-dd HH:mm:ss" text, and integers go in bare, e.g.
    ''' LevelCount 3 and MessageType 2 give "LevelCount=3,MessageType=2,".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MsgMessage Set "
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Substract='" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "Content='" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "LevelCount=" & lLevelCount & ","
        strSQL = strSQL & "MessageType=" & lMessageType & ","
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MsgNote='" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "HTMLLink='" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "RegistName='" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "AutoDelFlag=" & lAutoDelFlag & ""
        ' The key column itself is never set, only used to pick the row.
        strSQL = strSQL & " Where MessageID=" & lMessageID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list each hold fifteen entries in the same order and must be
    ''' changed together; MessageID is left out because SaveToDB takes the new key from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MsgMessage ("
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "Substract,"
        strSQL = strSQL & "Content,"
        strSQL = strSQL & "LevelCount,"
        strSQL = strSQL & "MessageType,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "MsgNote,"
        strSQL = strSQL & "HTMLLink,"
        strSQL = strSQL & "RegistName,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "AutoDelFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & lLevelCount & ","
        strSQL = strSQL & lMessageType & ","
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMsgNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHTMLLink) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRegistName) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lAutoDelFlag & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status Copy with key -1 makes the next SaveToDB an insert.
        lObjStatus = SysConst.SysObjStatusConstants.Copy
        lMessageID = -1
        strMakingPersonNo = ""
        ' Dates not set before saving are written as this placeholder by GetInsertSQL and
        ' GetUpdateSQL.
        dtMakingDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strSubstract = ""
        strContent = ""
        lLevelCount = 0
        lMessageType = 0
        dtValidFromDate = CDate("1900-01-01")
        dtValidToDate = CDate("1900-01-01")
        strMsgNote = ""
        strHTMLLink = ""
        strRegistName = ""
        ' ValidFlag defaults to 1 while every other numeric field defaults to 0.
        lValidFlag = 1
        lAutoDelFlag = 0
    End Sub

    '设置新增状态默认值

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '改变对象状态

    Private Sub ChangeObjStatus()
        ' Only Clean moves, to Modifiy. Copy stays so an unsaved object still inserts, and Delete
        ' stays, which SaveToDB then rejects.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Copy

            Case SysConst.SysObjStatusConstants.Modifiy

            Case SysConst.SysObjStatusConstants.Clean
                lObjStatus = SysConst.SysObjStatusConstants.Modifiy
            Case SysConst.SysObjStatusConstants.Delete

        End Select
    End Sub
	
	Private Sub CheckRegistName()
		' An existing RegistName is never replaced, and nothing is looked up without a
		' MakingPersonNo; the result is assigned without ChangeObjStatus because both callers save
		' right away.
		If strRegistName = "" Then
			If strMakingPersonNo <> "" Then
				strRegistName = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.rgEmployee, strMakingPersonNo)
			End If
		End If
	End Sub

End Class
