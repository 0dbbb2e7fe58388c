' Holds one MsgToPerson row, keyed by ToPersonID and carrying a MessageID, a ToPersonNo and read
' and delete flags, and loads, copies, saves and deletes it through G_objService with the same
' status rules as OAMessage. The status starts at Copy, becomes Clean after a load or save, and
' moves to Modifiy when a setter other than ToPersonID changes a value; SaveToDB then inserts,
' updates or writes nothing. Unlike OAMessage, the MessageID setter here marks the object changed,
' and saving does no name lookup.
Imports ADODB
Imports CalvoBex

Public Class OAMsgTo

    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String

    'Properties
	Private lToPersonID As Integer
	''' <summary>
	''' A data column here, not the key; ClearData sets it to -1, and a new object saved without
	''' setting it writes -1.
	''' </summary>
	Private lMessageID As Integer
	Private strToPersonNo As String
	Private lReadFlag As Integer
	Private lDeleteFlag As Integer

    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置数据库联结
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service that is not connected is refused and the previous G_objService stays.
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

	Public Property ToPersonID() As Integer
		Get
			Return lToPersonID
		End Get
		Set(ByVal Value As Integer)
			' Bypasses ChangeObjStatus, so changing the key never marks the object for saving.
			lToPersonID = Value
		End Set
	End Property

	Public Property MessageID() As Integer
		Get
			Return lMessageID
		End Get
		Set(ByVal Value As Integer)
			' Changing it on a Clean object makes the next save an update of this recipient row.
			If lMessageID <> Value Then
				lMessageID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ToPersonNo() As String
		Get
			Return strToPersonNo
		End Get
		Set(ByVal Value As String)
			If strToPersonNo <> Value Then
				strToPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ReadFlag() As Integer
		Get
			Return lReadFlag
		End Get
		Set(ByVal Value As Integer)
			If lReadFlag <> Value Then
				lReadFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DeleteFlag() As Integer
		Get
			Return lDeleteFlag
		End Get
		Set(ByVal Value As Integer)
			If lDeleteFlag <> Value Then
				lDeleteFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property


    '从数据库中读出数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' With no key attached it returns False without setting a message.
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then Return False

        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lToPersonID = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.Clean
        Return bReturn

L1:
        ' After a failed load the object holds defaults in Copy state, so a save would insert
        ' them.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '复制该数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lToPersonID
        If lKey < 0 Then Return False
        ' Already loaded and unchanged: the key is cleared and the status is switched, without a
        ' second read.
        If lKey = lToPersonID And lObjStatus = SysConst.SysObjStatusConstants.Clean Then
            lToPersonID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Copy
            Return True
        Else
            ' Example: load recipient 7, copy it, set MessageID to another message and save; a new
            ' recipient row is inserted and row 7 stays as it was.
            If LoadFromDB(lKey) Then
				lToPersonID = -1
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
                    strSQL = GetInsertSQL()
                    ' Only a positive key counts as success; on failure the returned value stays
                    ' in lToPersonID and the status stays Copy.
                    lToPersonID = G_objService.DB_GetInsertID(strSQL, False)
                    If lToPersonID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Clean
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Modifiy '更新
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Clean
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing to write; returns True.
                Case SysConst.SysObjStatusConstants.Clean
                    bReturn = True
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库中删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lToPersonID
        ' A missing key replaces ErrorMessage with a prompt rather than appending.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' Removes only this MsgToPerson row; the MsgMessage row it points to is left in place.
            strSQL = "Delete From MsgToPerson Where ToPersonID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                If lKey = lToPersonID Then lObjStatus = SysConst.SysObjStatusConstants.Copy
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

        ' Clears the loaded fields only when lKey named the loaded row.
        If lKey = lToPersonID Then ClearData()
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
        rsData = G_objService.DB_ExecSelectSQL("Select * From MsgToPerson Where ToPersonID = " & lKey, False)
        ' Exit Function returns the default False after the recordset is closed.
        If rsData.EOF Then
            bReturn = False
            rsData.Close()
            Exit Function
        End If

        bReturn = True

		' Fields are written directly, so the status is set by LoadFromDB, not by this method.
		lMessageID = G_objService.SB_MyVal(rsData.Fields("MessageID").Value)
		strToPersonNo = G_objService.SB_MyTrim(rsData.Fields("ToPersonNo").Value)
		lReadFlag = G_objService.SB_MyVal(rsData.Fields("ReadFlag").Value)
		lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        rsData.Close()

        Return bReturn

L0:
        ' rsData is Nothing when the select failed, so it is checked before its state is read.
        If Not rsData Is Nothing Then
            If rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' All four data columns are rewritten; with ReadFlag 1 and DeleteFlag 0 the text ends
    ''' "ReadFlag=1,DeleteFlag=0 Where ToPersonID=" followed by the key.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MsgToPerson Set "
        strSQL = strSQL & "MessageID=" & lMessageID & ","
        strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ""
        strSQL = strSQL & " Where ToPersonID=" & lToPersonID
        Return strSQL
    End Function

    ''' <summary>
    ''' The four columns and four values must stay in the same order; ToPersonID comes back from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MsgToPerson ("
        strSQL = strSQL & "MessageID,"
        strSQL = strSQL & "ToPersonNo,"
        strSQL = strSQL & "ReadFlag,"
        strSQL = strSQL & "DeleteFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMessageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        strSQL = strSQL & lReadFlag & ","
        strSQL = strSQL & lDeleteFlag & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status Copy and both keys at -1 make the next save an insert.
        lObjStatus = SysConst.SysObjStatusConstants.Copy
        lToPersonID = -1
        lMessageID = -1
        strToPersonNo = ""
        lReadFlag = 0
        lDeleteFlag = 0
    End Sub

    '设置新增状态默认值

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '改变对象状态

    Private Sub ChangeObjStatus()
        ' Only Clean moves to Modifiy; Copy keeps inserting, and Delete is refused by SaveToDB.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Copy

            Case SysConst.SysObjStatusConstants.Modifiy

            Case SysConst.SysObjStatusConstants.Clean
                lObjStatus = SysConst.SysObjStatusConstants.Modifiy
            Case SysConst.SysObjStatusConstants.Delete

        End Select
    End Sub

End Class
