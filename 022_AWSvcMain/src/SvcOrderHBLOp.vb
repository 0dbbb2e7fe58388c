' Keeps one SvcOrderHBLOp row in memory: an overall note plus a configurable number of numbered
' steps, each with a flag, person number, date and note stored in columns such as HBLOp1Flag and
' HBLOp1PersonNo. SetService must supply a connected server first, because every database call and
' the step count go through G_objService. LoadFromDB fills the fields, and the indexed properties
' edit them and move the status from read to modified. SaveToDB then inserts or updates according
' to that status, building SQL text by concatenation. OverOperate writes a single step straight to
' the table without touching the loaded state.
Imports ADODB
Imports CalvoBex

Public Class SvcOrderHBLOp
    Inherits SysBaseCargo
    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String

    Private lOrderHBLOpID As Integer
	Private strOrderHBLOpNote As String

	''' <summary>
	''' One entry per numbered step; entry n-1 maps to the HBLOp{n} columns.
	''' </summary>
	Private Structure TPMyOP
        Dim lOpFlag As Integer
		Dim strOpPersonNo As String
        Dim dtOpDate As Date
		Dim strHBLOpNote As String
	End Structure
	''' <summary>
	''' lArrayCount stays 0 until CheckArray reads it, so before a load or SQL build every indexed
	''' getter returns a default and every indexed setter is ignored.
	''' </summary>
	Private ArrayItem() As TPMyOP
	Private lArrayCount As Integer = 0

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the server only when it reports a live connection; otherwise G_objService is left as
    ''' it was and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If (objSvc.DB_IsConnect()) Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
    ''' <summary>
    ''' Assigning here skips ChangeObjStatus, so a caller can force any status directly, for example
    ''' 2 to make SaveToDB issue an update.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
            ObjStatus = lObjStatus
		End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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
	''' Changing the key does not mark the object modified; the key only selects the row for
	''' LoadFromDB, Delete and the update's Where clause.
	''' </summary>
	Public Property OrderHBLOpID() As Integer
		Get
			OrderHBLOpID = lOrderHBLOpID
		End Get
		Set(ByVal Value As Integer)
			lOrderHBLOpID = Value
		End Set
	End Property

	Public Property OrderHBLOpNote() As String
		Get
			OrderHBLOpNote = strOrderHBLOpNote
		End Get
		Set(ByVal Value As String)
			If strOrderHBLOpNote <> Value Then
				strOrderHBLOpNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' As the default property, obj(2) reads step 2's flag; an index outside 1..lArrayCount returns
	''' 0, the Integer default.
	''' </summary>
	Default Public Property OpFlag(ByVal lIdx As Integer) As Integer
		Get
			If lIdx > 0 And lIdx <= lArrayCount Then
				Return ArrayItem(lIdx - 1).lOpFlag
			End If
		End Get
		Set(ByVal Value As Integer)
			If lIdx > 0 And lIdx <= lArrayCount Then
				If ArrayItem(lIdx - 1).lOpFlag <> Value Then
					ArrayItem(lIdx - 1).lOpFlag = Value
					ChangeObjStatus()
				End If
			End If
		End Set
	End Property

	Public Property OpPersonNo(ByVal lIdx As Integer) As String
		Get
			If lIdx > 0 And lIdx <= lArrayCount Then
				Return ArrayItem(lIdx - 1).strOpPersonNo
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			If lIdx > 0 And lIdx <= lArrayCount Then
				If ArrayItem(lIdx - 1).strOpPersonNo <> Value Then
					ArrayItem(lIdx - 1).strOpPersonNo = Value
					ChangeObjStatus()
				End If
			End If
		End Set
	End Property
	Public Property HBLOpNote(ByVal lIdx As Integer) As String
		Get
			If lIdx > 0 And lIdx <= lArrayCount Then
				Return ArrayItem(lIdx - 1).strHBLOpNote
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			If lIdx > 0 And lIdx <= lArrayCount Then
				If ArrayItem(lIdx - 1).strHBLOpNote <> Value Then
					ArrayItem(lIdx - 1).strHBLOpNote = Value
					ChangeObjStatus()
				End If
			End If
		End Set
	End Property
    ''' <summary>
    ''' Out of range, the getter returns the default Date value rather than 1900-01-01.
    ''' </summary>
    Public Property OpDate(ByVal lIdx As Integer) As Date
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).dtOpDate
            End If
        End Get
        Set(ByVal Value As Date)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).dtOpDate <> Value Then
                    ArrayItem(lIdx - 1).dtOpDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property
	''' <summary>
	''' With no argument it reloads the current key; a negative key returns False without touching
	''' the data or the message.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		LoadFromDB = False

		If lKey < 0 Then lKey = lOrderHBLOpID
		If lKey < 0 Then Exit Function

		LoadFromDB = False
		If (G_objService.DB_IsConnect) Then
			If LoadDataFromDB(lKey) Then
				lOrderHBLOpID = lKey
				LoadFromDB = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' Status 1 is the read state, so a later property change turns it into modified.
		lObjStatus = 1
		Exit Function
' Every failure path clears the status, key and note and appends the runtime error text to any
' message set above.
L1:
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	''' <summary>
	''' Loads a row and then detaches it, so the next SaveToDB inserts a copy. Example: key 15
	''' already loaded with status 1 and no argument gives key -1 and status 0 without a second
	''' query.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lOrderHBLOpID
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lOrderHBLOpID And lObjStatus = 1 Then
			lOrderHBLOpID = -1
			lObjStatus = 0
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then
			'关键信息改变处
			lOrderHBLOpID = -1
			lObjStatus = 0
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function

	''' <summary>
	''' Status 0 inserts, modified updates, read is a successful no-op, and any other status, such
	''' as saving, fails.
	''' </summary>
	Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
		Dim strUpdate As String
		On Error GoTo L1

        '存入数据库
        If (G_objService.DB_IsConnect) Then
            Select Case lObjStatus
                Case 0
                    strUpdate = GetInsertSQL()
                    ' A returned key of 0 or less is treated as a failed insert.
                    lOrderHBLOpID = G_objService.DB_GetInsertID(strUpdate, False)
                    If lOrderHBLOpID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True

                        ' Links the new row to the bill row lBillKey; the result of this update
                        ' does not affect the return value.
                        strUpdate = "Update SvcHBill Set OrderHBLOpID=" & lOrderHBLOpID & " Where HBillID=" & lBillKey
                        G_objService.DB_ExecUpdateSQL(strUpdate, False)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.MODIFIED_OBJ_STATUS
                    strUpdate = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strUpdate, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.READ_OBJ_STATUS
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
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current key when none is given, and needs a connection.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderHBLOpID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        Dim strUpdate As String
        If G_objService.DB_IsConnect Then
            strUpdate = "Delete From SvcOrderHBLOp Where OrderHBLOpID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strUpdate, False) Then
                lObjStatus = 0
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
        ' Reached only after a successful delete; it resets the key to -1 so a later save inserts.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns False when no row matches; on success it leaves status and key for LoadFromDB to
    ''' set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsData As Recordset
        Dim bBOF As Boolean
        Dim strFromSQL As String

        strFromSQL = "Select * From SvcOrderHBLOp Where OrderHBLOpID = " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strFromSQL, False)
        ' An empty result closes the recordset and exits with the default False.
        If rsData.EOF Then
            bBOF = False
            rsData.Close()
            Exit Function
        Else
            bBOF = True
        End If
        Dim lIdx As Integer

        strOrderHBLOpNote = G_objService.SB_MyTrim(rsData.Fields("OrderHBLOpNote").Value)
        ' Must run before the loop so lArrayCount and the array exist.
        CheckArray()
        For lIdx = 1 To lArrayCount
            ' Column names are built from the step number; with lIdx = 2 this reads HBLOp2Flag,
            ' then HBLOp2PersonNo, HBLOp2Date and HBLOp2Note.
            ArrayItem(lIdx - 1).lOpFlag = G_objService.SB_MyVal(rsData.Fields("HBLOp" & lIdx & "Flag").Value)
            ArrayItem(lIdx - 1).strOpPersonNo = G_objService.SB_MyTrim(rsData.Fields("HBLOp" & lIdx & "PersonNo").Value)
            ArrayItem(lIdx - 1).dtOpDate = G_objService.DB_MyDate(rsData.Fields("HBLOp" & lIdx & "Date").Value)
            ArrayItem(lIdx - 1).strHBLOpNote = G_objService.SB_MyTrim(rsData.Fields("HBLOp" & lIdx & "Note").Value)
        Next lIdx
        rsData.Close()
        Return True
L0:
        ' Closes the recordset only if it was opened before the error.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' With two steps and key 15 the text is "Update SvcOrderHBLOp Set
    ''' OrderHBLOpNote='..',HBLOp1Flag=..,HBLOp1Date='..',HBLOp1PersonNo='..',HBLOp1Note='..',HBLOp2Flag=..
    ''' ... Where OrderHBLOpID=15"; strings go through SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        Dim lIdx As Integer
        strSQL = "Update SvcOrderHBLOp Set "
        strSQL = strSQL & "OrderHBLOpNote='" & G_objService.SB_FormatSQLString(strOrderHBLOpNote) & "'"
        CheckArray()
        For lIdx = 1 To lArrayCount
            strSQL = strSQL & ",HBLOp" & lIdx & "Flag=" & ArrayItem(lIdx - 1).lOpFlag
            strSQL = strSQL & ",HBLOp" & lIdx & "Date='" & Format(ArrayItem(lIdx - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            strSQL = strSQL & ",HBLOp" & lIdx & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(lIdx - 1).strOpPersonNo) & "'"
            strSQL = strSQL & ",HBLOp" & lIdx & "Note='" & G_objService.SB_FormatSQLString(ArrayItem(lIdx - 1).strHBLOpNote) & "'"
        Next lIdx
        strSQL = strSQL & " Where OrderHBLOpID=" & lOrderHBLOpID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the column list and the value list in parallel, so the order Flag, PersonNo, Date,
    ''' Note must match in both.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        Dim lIdx As Integer

        Dim strFld As String = ""
        Dim strVal As String = ""
        CheckArray()
        For lIdx = 1 To lArrayCount
            ' Each piece starts with a comma because it is appended after the leading
            ' OrderHBLOpNote column and value.
            strFld = strFld & ",HBLOp" & lIdx & "Flag,HBLOp" & lIdx & "PersonNo,HBLOp" & lIdx & "Date,HBLOp" & lIdx & "Note"
            strVal = strVal & "," & ArrayItem(lIdx - 1).lOpFlag & ",'" & G_objService.SB_FormatSQLString(ArrayItem(lIdx - 1).strOpPersonNo) & "','" & _
                 Format(ArrayItem(lIdx - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "','" & G_objService.SB_FormatSQLString(ArrayItem(lIdx - 1).strHBLOpNote) & "'"
        Next lIdx

        strSQL = "Insert Into SvcOrderHBLOp ("
        strSQL = strSQL & "OrderHBLOpNote" & strFld
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderHBLOpNote) & "'"
        strSQL = strSQL & strVal
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets status, key and note only; the step entries keep their values.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = 0
		lOrderHBLOpID = -1
		strOrderHBLOpNote = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only the read status moves to modified; a new object stays at 0 so SaveToDB still inserts
    ''' it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0 'UNINITIAL_OBJ_STATUS
            Case 2 'MODIFIED_OBJ_STATUS
            Case 1 ' READ_OBJ_STATUS
                lObjStatus = SysConst.SysObjStatusConstants.MODIFIED_OBJ_STATUS
            Case 3 ' SAVEING_OBJ_STATUS
        End Select
    End Sub

    ''' <summary>
    ''' Marks or clears step lIndex of row lKey directly in the table and returns the update's
    ''' result; a key below 1 returns False without a query.
    ''' </summary>
    Public Function OverOperate(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal lOver As Integer = 1, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim strUpdate As String
        Dim strWhere As String
        Dim strSet As String
        strSet = ""
        strWhere = ""
        strUpdate = ""

        If lKey < 1 Then
            OverOperate = False
            Exit Function
        End If

        ' Marking a step done fills a blank person from parameter 101 and a blank date from the
        ' server's current time.
        If lOver > 0 Then
            If strOpPersonNo = "" Then
                strOpPersonNo = G_objService.LG_GetParaStr(101)
            End If
            If strOpDate = "" Then
                strOpDate = G_objService.SB_GetTimeNow
            End If
        Else
            ' Any flag of 0 or less resets the step to flag 0, a blank person and 1900-01-01, the
            ' same empty date CheckArray uses.
            lOver = 0
            strOpPersonNo = ""
            strOpDate = "1900-01-01"
        End If

        strUpdate = "Update SvcOrderHBLOp Set "
        strUpdate = strUpdate & "HBLOp" & lIndex & "Flag=" & lOver & ","
        strUpdate = strUpdate & "HBLOp" & lIndex & "PersonNo='" & G_objService.SB_FormatSQLString(strOpPersonNo) & "',"
        strUpdate = strUpdate & "HBLOp" & lIndex & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strUpdate = strUpdate & "HBLOp" & lIndex & "Date='" & G_objService.SB_FormatSQLString(strOpDate) & "'"
        strUpdate = strUpdate & " Where OrderHBLOpID=" & lKey & strWhere

        OverOperate = G_objService.DB_ExecUpdateSQL(strUpdate, False)
    End Function

    ''' <summary>
    ''' Reads the step count once, when the count is still 0 and a server is set; later calls keep
    ''' the existing array and its values.
    ''' </summary>
    Private Sub CheckArray()
        Dim lIdx As Integer
        If lArrayCount <= 0 And Not G_objService Is Nothing Then
            lArrayCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(926))
            ReDim ArrayItem(lArrayCount)

            For lIdx = 1 To lArrayCount
                ArrayItem(lIdx - 1).lOpFlag = 0
                ArrayItem(lIdx - 1).strOpPersonNo = ""
                ' The string is converted to a Date on assignment, giving the empty date that is
                ' written back as 1900-01-01 00:00:00.
                ArrayItem(lIdx - 1).dtOpDate = "1900-01-01"
                ArrayItem(lIdx - 1).strHBLOpNote = ""
            Next lIdx
        End If
    End Sub
End Class
