''' <summary>
''' Holds one inbound stock line, a row of the MyStoreInItem table, and moves it to and from the
''' database through the shared G_objService, which SetService installs and every database method
''' here uses. A status field drives saving: ClearData and CopyFromDB leave it Original so SaveToDB
''' inserts, a load or save sets SaveSucc, and a setter that changes a value turns SaveSucc into
''' Modified so the next SaveToDB updates. ItInQty minus ItOutQty is the stock left, which updates
''' and StoreOut check, and a delete is refused once anything has gone out. StoreOut writes an
''' outbound line and raises ItOutQty, while ResetOutQty recounts it with MyStoreQtyOut.
''' </summary>
Public Class MyStoreInItem
	'存储库存入库信息表 对象
	'入库明细
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '数据状态
	''' <summary>
	''' Error text for the caller; at the error labels the runtime error description is appended to
	''' whatever message was set just before the jump.
	''' </summary>
	Private strErrorMsg As String '错误信息
	''' <summary>
	''' Key of the row; -1 means no row yet, which ClearData and CopyFromDB set and which
	''' LoadFromDB, CopyFromDB and Delete then treat as having no usable key.
	''' </summary>
	Private lMyInItemID As Integer
	Private lMyInMainID As Integer
	Private lItInQty As Integer
	Private strItCargoNo As String
	Private strItCargoName As String
	Private strItCargoModel As String
	Private strItDesc As String
	''' <summary>
	''' Quantity already sent out from this line; the stock left is lItInQty minus this, so 10 in
	''' and 4 out leaves 6.
	''' </summary>
	Private lItOutQty As Integer
	Private strItNote As String
	Private cItUnitPrice As Decimal
	Private cItAmountPrice As Decimal
	Private lStoreStatus As Integer
    Private lTempQty As Integer
    Private lIsCalOver As Integer
	
	''' <summary>
	''' New objects start blank, exactly as ClearData leaves them, with status Original.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub
	
    ''' <summary>
    ''' Installs the shared G_objService only when it reports a live connection; on False the
    ''' service already held is left in place.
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
    ''' The setter writes the status directly without ChangeObjStatus, so a caller can force the
    ''' next SaveToDB to insert (Original) or to do nothing (SaveSucc).
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus 'Property ObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then
                Exit Property
            End If
            lObjStatus = Value

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters this one does not mark the object Modified, so changing the key
    ''' alone causes no update; it is the default key for LoadFromDB, CopyFromDB, Delete and
    ''' ResetOutQty.
    ''' </summary>
    Public Property MyInItemID() As Integer
        Get
            MyInItemID = lMyInItemID
        End Get
        Set(ByVal Value As Integer)
            lMyInItemID = Value
        End Set
    End Property

    Public Property MyInMainID() As Integer
        Get
            MyInMainID = lMyInMainID
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change calls ChangeObjStatus, so assigning the same value leaves a
            ' freshly loaded object in SaveSucc and SaveToDB then writes nothing.
            If lMyInMainID <> Value Then
                lMyInMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItInQty() As Integer
        Get
            ItInQty = lItInQty
        End Get
        Set(ByVal Value As Integer)
            If lItInQty <> Value Then
                lItInQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItCargoNo() As String
        Get
            ItCargoNo = strItCargoNo
        End Get
        Set(ByVal Value As String)
            If strItCargoNo <> Value Then
                strItCargoNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItCargoName() As String
        Get
            ItCargoName = strItCargoName
        End Get
        Set(ByVal Value As String)
            If strItCargoName <> Value Then
                strItCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItCargoModel() As String
        Get
            ItCargoModel = strItCargoModel
        End Get
        Set(ByVal Value As String)
            If strItCargoModel <> Value Then
                strItCargoModel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItDesc() As String
        Get
            ItDesc = strItDesc
        End Get
        Set(ByVal Value As String)
            If strItDesc <> Value Then
                strItDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItOutQty() As Integer
        Get
            ItOutQty = lItOutQty
        End Get
        Set(ByVal Value As Integer)
            If lItOutQty <> Value Then
                lItOutQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItNote() As String
        Get
            ItNote = strItNote
        End Get
        Set(ByVal Value As String)
            If strItNote <> Value Then
                strItNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItUnitPrice() As Decimal
        Get
            ItUnitPrice = cItUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cItUnitPrice <> Value Then
                cItUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItAmountPrice() As Decimal
        Get
            ItAmountPrice = cItAmountPrice
        End Get
        Set(ByVal Value As Decimal)
            If cItAmountPrice <> Value Then
                cItAmountPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StoreStatus() As Integer
        Get
            StoreStatus = lStoreStatus
        End Get
        Set(ByVal Value As Integer)
            If lStoreStatus <> Value Then
                lStoreStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TempQty() As Integer
        Get
            TempQty = lTempQty
        End Get
        Set(ByVal Value As Integer)
            If lTempQty <> Value Then
                lTempQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IsCalOver() As Integer
        Get
            IsCalOver = lIsCalOver
        End Get
        Set(ByVal Value As Integer)
            If lIsCalOver <> Value Then
                lIsCalOver = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

	''' <summary>
	''' A negative or omitted key falls back to the current MyInItemID; on success the fields come
	''' from LoadDataFromDB and the status becomes SaveSucc, and on any failure the object is
	''' cleared to a blank new one and False is returned.
	''' </summary>
	Function LoadFromDB(Optional ByVal lkey As Long = -1) As Boolean
		On Error GoTo L1
		Dim blnSucc As Boolean
		If lkey < 0 Then
			lkey = lMyInItemID
		End If
		If lkey < 0 Then
			LoadFromDB = False
			Exit Function
		End If
		
		blnSucc = False
		If G_objService.DB_IsConnect() Then
			If LoadDataFromDB(lkey) Then
				lMyInItemID = lkey
				blnSucc = True
			Else
				' A missing row also reaches L1, so the object is cleared rather than keeping
				' values from an earlier row.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' SaveSucc rather than LoadSucc, so a later setter change moves the status to Modified and
		' SaveToDB updates the row.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc '装载数据完成
		LoadFromDB = blnSucc
		Exit Function
L1: 
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Loads a row as a template for a new record: afterwards the key is -1 and the status
	''' Original, so the next SaveToDB inserts a copy.
	''' </summary>
	Function CopyFromDB(Optional ByVal lkey As Long = -1) As Boolean
		If lkey < 0 Then
			lkey = lMyInItemID
		End If
		If lkey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		
		' When the same row is already loaded and unchanged, the values in memory are reused
		' without reading the database again.
		If lkey = lMyInItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc Then
			lMyInItemID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Original
			CopyFromDB = True
			Exit Function
		End If
		
		If LoadFromDB(lkey) Then
			lMyInItemID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Original '单纯复制
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	''' <summary>
	''' Chooses the action from the status: Original inserts, Modified updates after
	''' DataCheckUpdate, SaveSucc returns True with nothing written, and any other status, LoadSucc
	''' included, fails with an error.
	''' </summary>
	Public Function SaveToDB() As Boolean
		On Error GoTo L1
		Dim blnSucc As Boolean
		Dim strSQL As String
		
		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.Original
					If DataCheckInsert() = False Then
						SaveToDB = False
						Exit Function
					End If
					strSQL = GetInsertSQL()
					' DB_GetInsertID returns the new key; only a value above zero counts as
					' success.
					lMyInItemID = G_objService.DB_GetInsertID(strSQL, False) '插入成功会返回ID
					If lMyInItemID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc
						blnSucc = True
						' ExecProcedure is called with 0 after an insert, 1 after an update and 2
						' before a delete, each time with this item's key as the third argument.
						Call ExecProcedure(81, 0, lMyInItemID, 0, "", "")
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.Modified
					If DataCheckUpdate() = False Then
						SaveToDB = False
						Exit Function
					End If
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc
						blnSucc = True
						Call ExecProcedure(81, 1, lMyInItemID, 0, "", "")
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.SaveSucc
					blnSucc = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		SaveToDB = blnSucc
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	
	''' <summary>
	''' Deletes by the given key or the current one; DataCheckDelete first loads the row if needed
	''' and refuses when any quantity has gone out, and after a successful delete the object is
	''' cleared.
	''' </summary>
	Public Function Delete(Optional ByVal lkey As Long = -1) As Boolean
		On Error GoTo L1
		Dim blnSucc As Boolean
		Dim strSQL As String
		If lkey < 0 Then
			lkey = lMyInItemID
		End If
		If lkey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		blnSucc = False
		
		If G_objService.DB_IsConnect() Then
			If DataCheckDelete(lkey) = False Then
				Delete = False
				Exit Function
			End If
			strSQL = "Delete From MyStoreInItem Where MyInItemID= " & CStr(lkey)
			' Runs before the SQL delete, while lMyInItemID still holds the key that
			' DataCheckDelete confirmed.
			Call ExecProcedure(81, 2, lMyInItemID, 0, "", "")
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Original
				blnSucc = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			blnSucc = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Call ClearData()
		Delete = blnSucc
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	''' <summary>
	''' Reads one row by key into the data fields without touching the key or status, which
	''' LoadFromDB sets; returns False with no message of its own when no row matches.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lkey As Long) As Boolean
		On Error GoTo L0
		Dim blnSucc As Boolean
		Dim adoRst As ADODB.Recordset
		Dim strSQL As String
		
		strSQL = "Select * From MyStoreInItem Where MyInItemID = " & CStr(lkey)
		adoRst = G_objService.DB_ExecSelectSQL(strSQL, False)
		If adoRst.EOF Then
			'没有相应数据
			adoRst.Close()
			LoadDataFromDB = False
			Exit Function
		End If
		blnSucc = True
		
		lMyInMainID = G_objService.SB_MyVal(adoRst.Fields("MyInMainID").Value)
		lItInQty = G_objService.SB_MyVal(adoRst.Fields("ItInQty").Value)
		strItCargoNo = G_objService.SB_MyTrim(adoRst.Fields("ItCargoNo").Value)
		strItCargoName = G_objService.SB_MyTrim(adoRst.Fields("ItCargoName").Value)
		strItCargoModel = G_objService.SB_MyTrim(adoRst.Fields("ItCargoModel").Value)
		strItDesc = G_objService.SB_MyTrim(adoRst.Fields("ItDesc").Value)
		lItOutQty = G_objService.SB_MyVal(adoRst.Fields("ItOutQty").Value)
		strItNote = G_objService.SB_MyTrim(adoRst.Fields("ItNote").Value)
		cItUnitPrice = G_objService.SB_MyVal(adoRst.Fields("ItUnitPrice").Value)
		cItAmountPrice = G_objService.SB_MyVal(adoRst.Fields("ItAmountPrice").Value)
        lStoreStatus = G_objService.SB_MyVal(adoRst.Fields("StoreStatus").Value)
        lTempQty = G_objService.SB_MyVal(adoRst.Fields("TempQty").Value)
        lIsCalOver = G_objService.SB_MyVal(adoRst.Fields("IsCalOver").Value)
		adoRst.Close()
		
		LoadDataFromDB = blnSucc
		Exit Function
L0: 
		' Closes the recordset only if it is open, since the error may arrive before the query
		' returned or after it was closed.
		If Not adoRst Is Nothing AndAlso adoRst.State = ADODB.ObjectStateEnum.adStateOpen Then adoRst.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Writes every data column back by MyInItemID; string values go through SB_FormatSQLString
	''' inside single quotes, and numbers are concatenated as text.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update MyStoreInItem Set "
		strSQL = strSQL & "MyInMainID=" & lMyInMainID & ","
		strSQL = strSQL & "ItInQty=" & lItInQty & ","
		strSQL = strSQL & "ItCargoNo='" & G_objService.SB_FormatSQLString(strItCargoNo) & "',"
		strSQL = strSQL & "ItCargoName='" & G_objService.SB_FormatSQLString(strItCargoName) & "',"
		strSQL = strSQL & "ItCargoModel='" & G_objService.SB_FormatSQLString(strItCargoModel) & "',"
		strSQL = strSQL & "ItDesc='" & G_objService.SB_FormatSQLString(strItDesc) & "',"
		strSQL = strSQL & "ItOutQty=" & lItOutQty & ","
		strSQL = strSQL & "ItNote='" & G_objService.SB_FormatSQLString(strItNote) & "',"
		strSQL = strSQL & "ItUnitPrice=" & cItUnitPrice & ","
        strSQL = strSQL & "ItAmountPrice=" & cItAmountPrice & ","
        strSQL = strSQL & "StoreStatus=" & lStoreStatus & ","
        strSQL = strSQL & "TempQty=" & lTempQty & ","
        strSQL = strSQL & "IsCalOver=" & lIsCalOver & ""
        strSQL = strSQL & " Where MyInItemID=" & lMyInItemID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Leaves MyInItemID out of the column list so the database supplies the key; the value list
    ''' must stay in the same order as the column list.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MyStoreInItem ("

        strSQL = strSQL & "MyInMainID,"
        strSQL = strSQL & "ItInQty,"
        strSQL = strSQL & "ItCargoNo,"
        strSQL = strSQL & "ItCargoName,"
        strSQL = strSQL & "ItCargoModel,"
        strSQL = strSQL & "ItDesc,"
        strSQL = strSQL & "ItOutQty,"
        strSQL = strSQL & "ItNote,"
        strSQL = strSQL & "ItUnitPrice,"
        strSQL = strSQL & "ItAmountPrice,"
        strSQL = strSQL & "StoreStatus,"
        strSQL = strSQL & "TempQty,"
        strSQL = strSQL & "IsCalOver"

        strSQL = strSQL & ") Values("


        strSQL = strSQL & lMyInMainID & ","
        strSQL = strSQL & lItInQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItCargoModel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItDesc) & "',"
        strSQL = strSQL & lItOutQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItNote) & "',"
        strSQL = strSQL & cItUnitPrice & ","
        strSQL = strSQL & cItAmountPrice & ","
        strSQL = strSQL & lStoreStatus & ","
        strSQL = strSQL & lTempQty & ","
        strSQL = strSQL & lIsCalOver & ""


        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets to a blank new object: key and main ID -1, quantities, prices and flags 0, strings
    ''' empty, status Original.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除现有数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Original
        lMyInItemID = -1
        lMyInMainID = -1
        lItInQty = 0
        strItCargoNo = ""
        strItCargoName = ""
        strItCargoModel = ""
        strItDesc = ""
        lItOutQty = 0
        strItNote = ""
        cItUnitPrice = 0
        cItAmountPrice = 0
        lStoreStatus = 0
        lTempQty = 0
        lIsCalOver = 0

    End Sub

	Private Sub SetDefaultNew()
		ClearData()
	End Sub
	
	''' <summary>
	''' Only SaveSucc changes, to Modified; an Original object stays Original so an unsaved record
	''' is still inserted, and Modified or LoadSucc stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.Original
				
			Case CalvoBex.SysConst.SysObjStatusConstants.Modified
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SaveSucc
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Modified
			Case CalvoBex.SysConst.SysObjStatusConstants.LoadSucc
				
		End Select
	End Sub
	
	''' <summary>
	''' Recounts the outbound quantity with MyStoreQtyOut filtered on this item and writes it to
	''' ItOutQty in the table; a key of zero or less falls back to the current MyInItemID.
	''' </summary>
	Public Function ResetOutQty(ByVal lItemID As Integer) As Boolean
		Dim lCount As Integer
		If lItemID <= 0 Then
			lItemID = lMyInItemID
		End If
		If lItemID <= 0 Then
			ResetOutQty = False
			Exit Function
		End If
		
		lCount = MyStoreQtyOut(" And MyInItemID=" & lItemID.ToString)
		G_objService.DB_ExecSelectSQL("Update MyStoreInItem Set ItOutQty=" & lCount.ToString & " Where MyInItemID=" & lItemID.ToString, False)
		' The ItOutQty held in memory is refreshed only when this object holds that row and is not
		' Original.
		If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.Original And lItemID = lMyInItemID Then
			lItOutQty = lCount
		End If
		ResetOutQty = True
	End Function
	
	Private Function DataCheckInsert() As Boolean
		DataCheckInsert = True
	End Function
	
	Private Function DataCheckUpdate() As Boolean
		' Example: ItInQty 5 with ItOutQty 7 gives -2, so the update is refused with both counts
		' in the message.
		If lItInQty - lItOutQty < 0 Then
			strErrorMsg = "进库的件数(" & lItInQty.ToString & ")不能小于已出库的件数(" & lItOutQty.ToString & ")!"
			DataCheckUpdate = False
		Else
			DataCheckUpdate = True
		End If
	End Function
	
	''' <summary>
	''' Uses the loaded row when it is this key in SaveSucc, otherwise loads it, which replaces the
	''' object's current data; deletion is allowed only when ItOutQty is 0 or less.
	''' </summary>
	Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean
		If lKey <= 0 Then
			strErrorMsg = "InItemID错误!"
			DataCheckDelete = False
			Exit Function
		End If
		If Not (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc And lKey = lMyInItemID) Then
			If LoadFromDB(lKey) = False Then
				strErrorMsg = "lMyInItemID装载数据错误!"
				DataCheckDelete = False
				Exit Function
			End If
		End If
		If lItOutQty > 0 Then
			strErrorMsg = "此入库信息已有" & lItOutQty.ToString & "出库,不能删除!"
			DataCheckDelete = False
		Else
			DataCheckDelete = True
		End If
	End Function
	
	''' <summary>
	''' Takes lOutQty from one inbound line into outbound document lOutMainID: loads the line if
	''' needed, checks the stock, saves a new MyStoreOutItem, then raises ItOutQty in memory and in
	''' the table.
	''' </summary>
	Public Function StoreOut(ByVal lInItemID As Integer, ByVal lOutMainID As Integer, ByVal lOutQty As Integer) As Boolean
		Dim objItOut As Fennoza.AWStoreMain.MyStoreOutItem
		Dim strSQL As String
		If lInItemID <= 0 Or lOutMainID <= 0 Then
			strErrorMsg = "OutMainID或InItemID错误!"
			StoreOut = False
			Exit Function
		End If
		If Not (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SaveSucc And lInItemID = lMyInItemID) Then
			If LoadFromDB(lInItemID) = False Then
				strErrorMsg = "lInItemID装载数据错误!"
				StoreOut = False
				Exit Function
			End If
		End If
		' Example: with 10 in and 4 out, asking for 7 gives -1 and is refused, while asking for 6
		' gives 0 and is allowed.
		If lItInQty - lItOutQty - lOutQty < 0 Then
			strErrorMsg = "出库件数(" & lOutQty.ToString & ")不能超过库存件数(" & (lItInQty - lItOutQty).ToString & ")!"
			StoreOut = False
			Exit Function
		End If
		
		' A negative request passes the check above and then takes all remaining stock, so -1 with
		' 10 in and 4 out becomes 6.
		If lOutQty < 0 Then
			lOutQty = lItInQty - lItOutQty
		End If
		
		objItOut = New Fennoza.AWStoreMain.MyStoreOutItem
		objItOut.SetService(G_objService)
		objItOut.MyInItemID = lMyInItemID
		objItOut.MyOutMainID = lOutMainID
		objItOut.MyInMainID = lMyInMainID
		objItOut.MyOutQty = lOutQty
		' If the outbound item fails to save, nothing changes here and the function returns its
		' default False.
		If objItOut.SaveToDB Then
			lItOutQty = lItOutQty + lOutQty
			strSQL = "Update MyStoreInItem Set ItOutQty=" & CStr(lItOutQty) & " Where MyInItemID=" & CStr(lInItemID)
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				StoreOut = True
			Else
				' When the table update fails, the count in memory is restored to its value before
				' this call so it matches the table.
				lItOutQty = lItOutQty - lOutQty
				strErrorMsg = "更新数据错误!"
				StoreOut = False
			End If
		End If
		
	End Function
	
End Class
