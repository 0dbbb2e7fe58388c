' Maps one row of the SysDeskTopPrv table, which links a desktop item ID to a privilege ID, to an
' object that loads, copies, saves and deletes itself. It works through a connected service set
' with SetService. Copy state makes SaveToDB insert and take the new key, and a successful load
' sets Normal. Changing either link field turns Normal into Changed so the next save updates. The
' load, save and delete methods report failure by returning False and leaving text in
' ErrorMessage.
Imports ADODB

    '**********************************************************
' Purpose:  SysDeskTopPrv class for db table SysDeskTopPrv
' 
' Create Date:2003-09-07 15:32:30
'**********************************************************
Public Class SysDeskTopPrv
	Inherits CalvoBex.SysBaseCargo

        '默认属性
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Error paths set a fixed message or append runtime error text. Success leaves it unchanged,
	''' so earlier text can remain.
	''' </summary>
	Private strErrorMsg As String

        '内部属性
	Private lDeskTopPrvID As Int32
	Private lDeskTopItemID As Int32
	Private lPreviligeID As Int32

        '构造
	Sub New()
		SetDefaultNew()
	End Sub

        '设置服务
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' The service is kept only when it reports a connection; otherwise the call returns False
		' and the stored service is unchanged.
		If (objSvc.DB_IsConnect) Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

        ' 状态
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

	Public Property DeskTopPrvID() As Int32
		Get
			DeskTopPrvID = lDeskTopPrvID
		End Get
		Set(ByVal Value As Int32)
			' Setting the key never marks the object as changed, although updates and deletes
			' select the row by it.
			lDeskTopPrvID = Value
		End Set
	End Property

	Public Property DeskTopItemID() As Int32
		Get
			DeskTopItemID = lDeskTopItemID
		End Get
		Set(ByVal Value As Int32)
			' Only a real change marks the object, so assigning the same item or privilege ID
			' keeps a Normal object Normal.
			If lDeskTopItemID <> Value Then
				lDeskTopItemID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreviligeID() As Int32
		Get
			PreviligeID = lPreviligeID
		End Get
		Set(ByVal Value As Int32)
			If lPreviligeID <> Value Then
				lPreviligeID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

        '从数据库中载入数据
	Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
		On Error GoTo L1

		Dim bFound As Boolean

		' A negative key falls back to the current ID. When that is -1, as after ClearData, the
		' call returns False at once.
		If lKey < 0 Then
			lKey = lDeskTopPrvID
		End If
		If lKey < 0 Then Return False

		LoadFromDB = False

		If G_objService.DB_IsConnect() Then
			bFound = LoadDataFromDB(lKey)

			' A missing row jumps to L1, which resets all three IDs to -1 and the status to Copy.
			If Not bFound Then GoTo L1

			' LoadDataFromDB does not read the key column, so the ID is taken from the requested
			' key here.
			lDeskTopPrvID = lKey

			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal

		Return LoadFromDB
L1:
		ClearData()

		strErrorMsg = strErrorMsg & ErrorToString
		Return False

	End Function

        '从数据库中拷贝数据
	Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

		If lKey < 0 Then
			lKey = lDeskTopPrvID
		End If

		If lKey < 0 Then Return False

        ' An unchanged loaded object is copied without a query, while a Changed one is reloaded
        ' first, dropping unsaved edits. Either way the ID becomes -1, so SaveToDB inserts a new
        ' link row.
        If lKey = lDeskTopPrvID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal Then
            lDeskTopPrvID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

			Return True
		ElseIf LoadFromDB(lKey) Then
			lDeskTopPrvID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

			Return True
		Else
			Return False
		End If

	End Function

        '保存数据
	Public Function SaveToDB() As Boolean

		On Error GoTo L2
		Dim strSQL As String

		If G_objService.DB_IsConnect() Then
			' Copy inserts, Changed updates by the current ID, Normal succeeds without a
			' statement, and any other state is rejected.
			Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Copy
					strSQL = GetInsertSQL()
					lDeskTopPrvID = G_objService.DB_GetInsertID(strSQL, False)

					' A key of zero or less counts as a failed insert, and the status stays Copy.
					If lDeskTopPrvID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Changed
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Normal
						Return True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
                Case CalvoBex.SysConst.SysObjStatusConstants.Normal
					Return True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If

L2:
		strErrorMsg = strErrorMsg & ErrorToString
		Return False

	End Function

        '删除数据
	Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

		On Error GoTo L1
		Dim strSQL As String

		If lKey < 0 Then
			lKey = lDeskTopPrvID
		End If

		If lKey < 0 Then
			Dim bRnt As Boolean = False

			strErrorMsg = "请输入编号!"

			Return bRnt
		End If

		Delete = False

		If G_objService.DB_IsConnect() Then
			' Any non-negative key is deleted, even one that is not this object's row; after
			' success ClearData empties this object regardless.
			strSQL = "Delete From SysDeskTopPrv Where DeskTopPrvID= " & lKey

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

		ClearData()

		Return Delete

L1:
		strErrorMsg = strErrorMsg & ErrorToString
		Return False
	End Function

        '从数据库中导数据
	Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

		On Error GoTo L0
		Dim rs As Recordset
		Dim bFound As Boolean

		rs = G_objService.DB_ExecSelectSQL("Select * From SysDeskTopPrv Where DeskTopPrvID = " & lKey, False)
		' No row gives False without error text; LoadFromDB then clears the object.
		If rs.EOF Then
			rs.Close()
			bFound = False
			Return bFound
		End If

		bFound = True

		lDeskTopItemID = G_objService.SB_MyVal(rs.Fields("DeskTopItemID").Value)
		lPreviligeID = G_objService.SB_MyVal(rs.Fields("PreviligeID").Value)
		rs.Close()

		Return bFound

L0:
		If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
		strErrorMsg = strErrorMsg & ErrorToString
		Return False

	End Function

        '得到更新SQL语句
	Private Function GetUpdateSQL() As String

		Dim strSQL As String

		strSQL = "Update SysDeskTopPrv Set "

		' Both link columns are always written. The WHERE uses the current ID, which must belong
		' to an existing row.
		strSQL = strSQL & "DeskTopItemID=" & lDeskTopItemID & ","
		strSQL = strSQL & "PreviligeID=" & lPreviligeID & ""

		strSQL = strSQL & " Where DeskTopPrvID=" & lDeskTopPrvID

		GetUpdateSQL = strSQL
	End Function

        '得到新增时的SQL语句
	Private Function GetInsertSQL() As String

		Dim strSQL As String

		' The key column is omitted because SaveToDB gets the new key from DB_GetInsertID.
		strSQL = "Insert Into SysDeskTopPrv ("
		strSQL = strSQL & "DeskTopItemID,"
		strSQL = strSQL & "PreviligeID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lDeskTopItemID & ","
		strSQL = strSQL & lPreviligeID & ""
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function

        '清空数据
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Copy

		' All three IDs become -1, so a cleared link points to no item and no privilege until both
		' setters are used.
		lDeskTopPrvID = -1
		lDeskTopItemID = -1
		lPreviligeID = -1
	End Sub

        '缺省初始化
	Private Sub SetDefaultNew()
		ClearData()
	End Sub

        '改变原始状态
	Private Sub ChangeObjStatus()
		' Only Normal becomes Changed; a Copy object stays Copy so it is still inserted as a new
		' link.
		Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Copy
            Case CalvoBex.SysConst.SysObjStatusConstants.Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.Normal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Changed
            Case CalvoBex.SysConst.SysObjStatusConstants.Deleted
		End Select
	End Sub
End Class
