' Keeps one row of the MTProject table in memory as typed fields and moves it to and from the
' database through the server object held in G_objService. LoadFromDB reads a row by ProjectNo and
' marks the object ReadOnly. Any setter that really changes a value then turns ReadOnly into
' CanUpdate, while a new or cleared object stays CanInsert. SaveToDB uses that status to choose
' the INSERT text from GetInsertSQL or the UPDATE text from GetUpdateSQL, and returns the status
' to ReadOnly on success. Delete reloads the row before removing it. Every database method appends
' its error text to one shared message.
Imports CalvoBex
Imports CalvoBex.SysConst


''' <summary>
''' Each instance holds at most one MTProject row at a time, identified by strProjectNo, and the
''' status in lObjStatus decides what SaveToDB will write for it.
''' </summary>
Public Class MTProject
	Inherits SysBaseCargo


	''' <summary>
	''' Set to CanInsert by construction, ClearData and CopyFromDB. Set to ReadOnly by a load or a
	''' save. Becomes CanUpdate when a setter changes a loaded value. Delete sets Deleted, but
	''' ClearData overwrites it before Delete returns.
	''' </summary>
	Private lObjStatus			As SysObjStatusConstants		'当前对象的状态
	''' <summary>
	''' The database methods append to this text rather than replace it, except where Delete assigns
	''' a message outright, and ClearData leaves it alone. A caller that wants only the latest error
	''' must empty it through ErrorMessage first.
	''' </summary>
	Private strErrorMsg			As String						'错误信息

	''' <summary>
	''' Key for every statement: the WHERE of load, update and delete, and an optional first column
	''' of the insert. When it is empty, LoadFromDB, CopyFromDB and Delete called without a key
	''' argument fail at once.
	''' </summary>
	Private strProjectNo			As String		'唯一标识号
	Private strObjectNo			As String		'对象编号
	Private strRemberCode			As String		'速记编号
	Private strProjectNameC			As String		'工程项目名称_所用语言
	Private strProjectNameE			As String		'工程项目名称_英文
	Private lValidFlag			As Integer		'有效状态
	Private lDeleteFlag			As Integer		'删除标志
	Private strSalesNo			As String		'销售编号
	Private strCityNo			As String		'城市
	Private strSectionNo			As String		'事业部编号
	Private strDepartmentNo			As String		'部门编号
	Private strManagerNo			As String		'经理编号
	Private strDirectorNo			As String		'总监编号
	Private strCusPersonNo			As String		'客户人员编号
	Private strAddress			As String		'客户地址
	Private strNote			As String		'备注
	Private lSubLevel			As Integer		'下级模板数
	Private strStandarCode			As String		'标准设置号
	Private strFatherNo			As String		'父节点唯一号编号
	Private strMakingPersonNo			As String		'制作人员编号
	''' <summary>
	''' ClearData resets each date field to 1900-01-01, and GetUpdateSQL and GetInsertSQL write it
	''' as quoted text in the pattern yyyy-MM-dd HH:mm:ss. The default therefore reaches the
	''' database as '1900-01-01 00:00:00'.
	''' </summary>
	Private dtMakingDate			As Date		'制作时间
	Private strClassNo			As String		'子分类编号
	Private strCargoItemNote			As String		'商品条款
	Private strGetItemNote			As String		'接车条款
	Private strGetCarNote			As String		'交车条款
	Private strTranDateNote			As String		'过户条款
	Private strTranNote			As String		'过户条款
	Private lServiceType			As Integer		'服务条款
	Private lBackType			As Integer		'退货条款
	Private lOverType			As Integer		'终止条款
	Private strInvoiceNote			As String		'发票条款
	Private lTaxType			As Integer		'税率类型
	Private strPutIntoNote			As String		'纳入服务体系条款
	Private strProcessNote			As String		'处理过程条例
	Private strSpecialNote			As String		'特殊事项条款
	Private strSelfNote			As String		'本方自有责任条款
	Private strConclusionNote			As String		'结论条款
	Private strAgreementName			As String		'协议名称
	Private strAgreementA			As String		'甲方
	Private strAgreementB			As String		'乙方
	Private dtSignDate			As Date		'签约日期
	Private dtBeginDate			As Date		'开始日期
	Private dtOverDate			As Date		'到期日
	Private strDoAPersonNo			As String		'操作人员A编号
	Private strDoBPersonNo			As String		'操作人员B编号
	Private strSavePersonNo			As String		'保存人员编号
	''' <summary>
	''' Unlike the text and date fields, this one is written into SQL unquoted, as the string form
	''' of the Decimal, the same way as the Integer fields.
	''' </summary>
	Private cProportion			As Decimal		'标量金额
	Private lReceipDays			As Integer		'回访(联系)周期

	'初始产生一个对象
	Public Sub New()
		' Because construction goes through ClearData, a new object gets CanInsert status and the
		' same blank defaults a failed load leaves, so its first SaveToDB inserts.
		Call SetDefaultNew()
	End Sub

	'设置数据库联结对象
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		'------------------------------------
		'检查数据库联结是否有效(已联结).
		'------------------------------------
		If objSvc.DB_IsConnect = True Then
			' Only a server that reports a connection replaces G_objService. On False the previous
			' server stays in place. Nothing here catches errors, so a Nothing argument raises an
			' exception at the connection check.
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	'获取对象当前状态
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' The value is written directly, without ChangeObjStatus, so a caller can force a
			' status. For example, setting CanInsert on a loaded row makes SaveToDB insert it
			' instead of updating it.
			If lObjStatus = Value Then Return
			lObjStatus = Value
		End Set
	End Property

	''' <summary>
	''' Assigning this property is the only shown way to empty the accumulated error text.
	''' </summary>
	Public Property ErrorMessage() As String
		'----------------------
		'错误信息
		'----------------------
		Get
			Return strErrorMsg
		End Get
		Set(Value As String)
			strErrorMsg = Value
		End Set
	End Property

	'唯一标识号
	Public Property ProjectNo() As String
		Get
			Return strProjectNo
		End Get
		Set(Value As String)
			' Unlike the other setters, this one neither compares values nor calls
			' ChangeObjStatus. Changing only the key of a loaded object therefore leaves it
			' ReadOnly, and SaveToDB writes nothing. After other edits, GetUpdateSQL targets
			' whatever row the new key names.
			strProjectNo = Value
		End Set
	End Property

	'对象编号
	Public Property ObjectNo() As String
		Get
			Return strObjectNo
		End Get
		Set(Value As String)
			' An equal value returns early, so reassigning the same text does not move a ReadOnly
			' object to CanUpdate. VB string comparison treats Nothing and an empty string as
			' equal, so neither counts as a change from the other. Every setter below repeats this
			' guard-then-mark pattern.
			If strObjectNo = Value Then Return
			strObjectNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'速记编号
	Public Property RemberCode() As String
		Get
			Return strRemberCode
		End Get
		Set(Value As String)
			If strRemberCode = Value Then Return
			strRemberCode = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'工程项目名称_所用语言
	Public Property ProjectNameC() As String
		Get
			Return strProjectNameC
		End Get
		Set(Value As String)
			If strProjectNameC = Value Then Return
			strProjectNameC = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'工程项目名称_英文
	Public Property ProjectNameE() As String
		Get
			Return strProjectNameE
		End Get
		Set(Value As String)
			If strProjectNameE = Value Then Return
			strProjectNameE = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'有效状态
	Public Property ValidFlag() As Integer
		Get
			Return lValidFlag
		End Get
		Set(Value As Integer)
			If lValidFlag = Value Then Return
			lValidFlag = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'删除标志
	Public Property DeleteFlag() As Integer
		Get
			Return lDeleteFlag
		End Get
		Set(Value As Integer)
			If lDeleteFlag = Value Then Return
			' Changing this flag only marks the object for update. Delete removes the row with a
			' DELETE statement and does not read or write this flag.
			lDeleteFlag = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'销售编号
	Public Property SalesNo() As String
		Get
			Return strSalesNo
		End Get
		Set(Value As String)
			If strSalesNo = Value Then Return
			strSalesNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'城市
	Public Property CityNo() As String
		Get
			Return strCityNo
		End Get
		Set(Value As String)
			If strCityNo = Value Then Return
			strCityNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'事业部编号
	Public Property SectionNo() As String
		Get
			Return strSectionNo
		End Get
		Set(Value As String)
			If strSectionNo = Value Then Return
			strSectionNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'部门编号
	Public Property DepartmentNo() As String
		Get
			Return strDepartmentNo
		End Get
		Set(Value As String)
			If strDepartmentNo = Value Then Return
			strDepartmentNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'经理编号
	Public Property ManagerNo() As String
		Get
			Return strManagerNo
		End Get
		Set(Value As String)
			If strManagerNo = Value Then Return
			strManagerNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'总监编号
	Public Property DirectorNo() As String
		Get
			Return strDirectorNo
		End Get
		Set(Value As String)
			If strDirectorNo = Value Then Return
			strDirectorNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'客户人员编号
	Public Property CusPersonNo() As String
		Get
			Return strCusPersonNo
		End Get
		Set(Value As String)
			If strCusPersonNo = Value Then Return
			strCusPersonNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'客户地址
	Public Property Address() As String
		Get
			Return strAddress
		End Get
		Set(Value As String)
			If strAddress = Value Then Return
			strAddress = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'备注
	Public Property Note() As String
		Get
			Return strNote
		End Get
		Set(Value As String)
			If strNote = Value Then Return
			strNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'下级模板数
	Public Property SubLevel() As Integer
		Get
			Return lSubLevel
		End Get
		Set(Value As Integer)
			If lSubLevel = Value Then Return
			lSubLevel = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'标准设置号
	Public Property StandarCode() As String
		Get
			Return strStandarCode
		End Get
		Set(Value As String)
			If strStandarCode = Value Then Return
			strStandarCode = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'父节点唯一号编号
	Public Property FatherNo() As String
		Get
			Return strFatherNo
		End Get
		Set(Value As String)
			If strFatherNo = Value Then Return
			strFatherNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'制作人员编号
	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(Value As String)
			If strMakingPersonNo = Value Then Return
			strMakingPersonNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'制作时间
	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set(Value As Date)
			' Date equality compares the full value including the time, so the same day with a
			' different time of day counts as a change.
			If dtMakingDate = Value Then Return
			dtMakingDate = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'子分类编号
	Public Property ClassNo() As String
		Get
			Return strClassNo
		End Get
		Set(Value As String)
			If strClassNo = Value Then Return
			strClassNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'商品条款
	Public Property CargoItemNote() As String
		Get
			Return strCargoItemNote
		End Get
		Set(Value As String)
			If strCargoItemNote = Value Then Return
			strCargoItemNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'接车条款
	Public Property GetItemNote() As String
		Get
			Return strGetItemNote
		End Get
		Set(Value As String)
			If strGetItemNote = Value Then Return
			strGetItemNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'交车条款
	Public Property GetCarNote() As String
		Get
			Return strGetCarNote
		End Get
		Set(Value As String)
			If strGetCarNote = Value Then Return
			strGetCarNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'过户条款
	Public Property TranDateNote() As String
		Get
			Return strTranDateNote
		End Get
		Set(Value As String)
			If strTranDateNote = Value Then Return
			strTranDateNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'过户条款
	Public Property TranNote() As String
		Get
			Return strTranNote
		End Get
		Set(Value As String)
			If strTranNote = Value Then Return
			strTranNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'服务条款
	Public Property ServiceType() As Integer
		Get
			Return lServiceType
		End Get
		Set(Value As Integer)
			If lServiceType = Value Then Return
			lServiceType = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'退货条款
	Public Property BackType() As Integer
		Get
			Return lBackType
		End Get
		Set(Value As Integer)
			If lBackType = Value Then Return
			lBackType = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'终止条款
	Public Property OverType() As Integer
		Get
			Return lOverType
		End Get
		Set(Value As Integer)
			If lOverType = Value Then Return
			lOverType = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'发票条款
	Public Property InvoiceNote() As String
		Get
			Return strInvoiceNote
		End Get
		Set(Value As String)
			If strInvoiceNote = Value Then Return
			strInvoiceNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'税率类型
	Public Property TaxType() As Integer
		Get
			Return lTaxType
		End Get
		Set(Value As Integer)
			If lTaxType = Value Then Return
			lTaxType = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'纳入服务体系条款
	Public Property PutIntoNote() As String
		Get
			Return strPutIntoNote
		End Get
		Set(Value As String)
			If strPutIntoNote = Value Then Return
			strPutIntoNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'处理过程条例
	Public Property ProcessNote() As String
		Get
			Return strProcessNote
		End Get
		Set(Value As String)
			If strProcessNote = Value Then Return
			strProcessNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'特殊事项条款
	Public Property SpecialNote() As String
		Get
			Return strSpecialNote
		End Get
		Set(Value As String)
			If strSpecialNote = Value Then Return
			strSpecialNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'本方自有责任条款
	Public Property SelfNote() As String
		Get
			Return strSelfNote
		End Get
		Set(Value As String)
			If strSelfNote = Value Then Return
			strSelfNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'结论条款
	Public Property ConclusionNote() As String
		Get
			Return strConclusionNote
		End Get
		Set(Value As String)
			If strConclusionNote = Value Then Return
			strConclusionNote = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'协议名称
	Public Property AgreementName() As String
		Get
			Return strAgreementName
		End Get
		Set(Value As String)
			If strAgreementName = Value Then Return
			strAgreementName = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'甲方
	Public Property AgreementA() As String
		Get
			Return strAgreementA
		End Get
		Set(Value As String)
			If strAgreementA = Value Then Return
			strAgreementA = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'乙方
	Public Property AgreementB() As String
		Get
			Return strAgreementB
		End Get
		Set(Value As String)
			If strAgreementB = Value Then Return
			strAgreementB = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'签约日期
	Public Property SignDate() As Date
		Get
			Return dtSignDate
		End Get
		Set(Value As Date)
			If dtSignDate = Value Then Return
			dtSignDate = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'开始日期
	Public Property BeginDate() As Date
		Get
			Return dtBeginDate
		End Get
		Set(Value As Date)
			If dtBeginDate = Value Then Return
			dtBeginDate = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'到期日
	Public Property OverDate() As Date
		Get
			Return dtOverDate
		End Get
		Set(Value As Date)
			If dtOverDate = Value Then Return
			dtOverDate = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'操作人员A编号
	Public Property DoAPersonNo() As String
		Get
			Return strDoAPersonNo
		End Get
		Set(Value As String)
			If strDoAPersonNo = Value Then Return
			strDoAPersonNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'操作人员B编号
	Public Property DoBPersonNo() As String
		Get
			Return strDoBPersonNo
		End Get
		Set(Value As String)
			If strDoBPersonNo = Value Then Return
			strDoBPersonNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'保存人员编号
	Public Property SavePersonNo() As String
		Get
			Return strSavePersonNo
		End Get
		Set(Value As String)
			If strSavePersonNo = Value Then Return
			strSavePersonNo = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'标量金额
	Public Property Proportion() As Decimal
		Get
			Return cProportion
		End Get
		Set(Value As Decimal)
			' Decimal equality ignores trailing zeros, so assigning 1.00 over 1.0 is not a change
			' and the status stays as it is.
			If cProportion = Value Then Return
			cProportion = Value
			Call ChangeObjStatus()
		End Set
	End Property

	'回访(联系)周期
	Public Property ReceipDays() As Integer
		Get
			Return lReceipDays
		End Get
		Set(Value As Integer)
			If lReceipDays = Value Then Return
			lReceipDays = Value
			Call ChangeObjStatus()
		End Set
	End Property


	'从数据库中装载数据
	Public Function LoadFromDB( _
	Optional ByVal strKey As String = ""	) As Boolean

		On Error GoTo L1

		' An empty argument falls back to the current key. With both empty the method returns
		' False at once, leaving the fields, the status and the error text untouched.
		If strKey = "" Then strKey = strProjectNo
		If strKey = "" Then
			Return False
		End If


		Dim bResult As Boolean
		bResult = False

		If G_objService.DB_IsConnect Then
			' A False result here, including a key with no matching row, goes to L1, which wipes
			' the object.
			If LoadDataFromDB(strKey) = True Then
				' Overwrites the value LoadDataFromDB read from the ProjectNo column with the key
				' exactly as it was passed in.
				strProjectNo = strKey
				bResult = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' A successful load always ends ReadOnly, whatever the status was before, so any pending
		' CanInsert or CanUpdate is dropped along with the old field values. bResult is always
		' True at this point, because the failure paths leave through L1.
		lObjStatus = SysObjStatusConstants.SysObjStatus_ReadOnly
		Return bResult

L1:
		' Any failure, including a runtime error inside LoadDataFromDB after some fields were
		' copied, clears every field and resets the status to CanInsert. The object therefore
		' never keeps a partly loaded row. The current runtime error text is then appended to the
		' message.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'从数据库拷贝，如果时间相同则不拷贝
	Public Function CopyFromDB( _
			Optional ByVal strKey As String = "") As Boolean

		' Same key fallback as LoadFromDB, but no error text is set when both the argument and the
		' current key are empty.
		If strKey = "" Then strKey = strProjectNo
		If strKey = "" Then
			Return False
		End If

		' When the object already holds this row unchanged, no reload is needed and only the
		' status flips, so the next SaveToDB inserts. An edited object (CanUpdate) with the same
		' key is reloaded instead, and its edits are lost.
		If strKey = strProjectNo And lObjStatus = SysObjStatusConstants.SysObjStatus_ReadOnly Then
			lObjStatus = SysObjStatusConstants.SysObjStatus_CanInsert
			Return True
		End If

		' After a copy the fields, ProjectNo included, still hold the source row. Unless the
		' caller changes or empties ProjectNo, the insert therefore carries the same key. With
		' ProjectNo emptied, GetInsertSQL leaves that column out. A failed load leaves the object
		' cleared, as in LoadFromDB.
		If LoadFromDB(strKey) Then
			lObjStatus = SysObjStatusConstants.SysObjStatus_CanInsert
			Return True
		Else
			Return False
		End If
	End Function

	'固化到数据库
	Public Function SaveToDB() As Boolean

		On Error GoTo L1

		SaveToDB = False

		Dim strSQL As String

		' Without a connection nothing is built or sent, and the status stays as it was.
		If G_objService.DB_IsConnect Then

			Select Case lObjStatus
				Case SysObjStatusConstants.SysObjStatus_CanInsert
					' This branch covers new, cleared and copied objects. The SQL text is built
					' only in the branch that sends it.
					strSQL = GetInsertSQL()
					' A statement that fails, or a runtime error, reaches L1 and the status stays
					' as it was. Otherwise the status becomes ReadOnly.
					If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
					lObjStatus = SysObjStatusConstants.SysObjStatus_ReadOnly
					Return True

				Case SysObjStatusConstants.SysObjStatus_CanUpdate
					' CanUpdate comes only from a setter changing a ReadOnly object or from the
					' ObjStatus setter. The statement rewrites every column except ProjectNo, not
					' just the changed ones.
					strSQL = GetUpdateSQL()
					If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
					lObjStatus = SysObjStatusConstants.SysObjStatus_ReadOnly
					Return True

				Case SysObjStatusConstants.SysObjStatus_ReadOnly
					' Nothing has changed since the last load or save, so success is reported
					' without a database call.
					Return True

				Case Else
					' Reached for Deleted and for any other status value, for example after a
					' caller sets ObjStatus to Deleted directly.
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Return True

L1:
		' When the failure came from a branch above rather than from an exception, the runtime
		' error text is appended after the message that branch set.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'删除数据
	Public Function Delete( _
			Optional ByVal strKey As String = ""	) As Boolean

		On Error GoTo L1

		' Unlike LoadFromDB, an empty key here sets an error message, replacing any earlier text,
		' and returns without going through L1.
		If strKey = "" Then strKey = strProjectNo
		If strKey = "" Then
			Delete = False : strErrorMsg = "请输入编号!"
			Exit Function
		End If


		Dim strSQL As String

		Delete = False
		If G_objService.DB_IsConnect Then

			' Loading first confirms that a row with this key exists and replaces the object's
			' current data with that row. If the load fails, LoadFromDB has already cleared the
			' object, and its error text is replaced by the message below.
			If LoadFromDB(strKey) Then
				' Under SQL semantics this statement removes every row with this ProjectNo, not
				' only one, if several share the key.
				strSQL = "Delete MTProject Where ProjectNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

				' 删除本元素
				If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
					' This Deleted status lasts only until the ClearData call below, which resets
					' the status to CanInsert. After a successful Delete the object is blank, and
					' a SaveToDB would insert a row of default values.
					lObjStatus = SysObjStatusConstants.SysObjStatus_Deleted
					Delete = True
				Else : strErrorMsg = "删除数据错误!" : GoTo L1

				End If

			Else
				strErrorMsg = "装载数据错误!"
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		'------------------------------------------
		Call ClearData()
		Return True

L1:
		' When the DELETE itself fails, the row loaded above stays in the object with ReadOnly
		' status. Only a failed load leaves the object cleared.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'从数据库中装载数据
	Private Function LoadDataFromDB( _
		ByVal strKey As String) As Boolean

		' Any runtime error, such as a requested column missing from the result, jumps to L0 and
		' returns False.
		On Error GoTo L0

		Dim rdoRecordSet As ADODB.Recordset
		Dim strSQL As String

		' Selects by key. If several rows match, only the first row the recordset returns is read.
		strSQL = "Select * From MTProject Where ProjectNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
		rdoRecordSet = G_objService.DB_ExecSelectSQL(strSQL, False)

		' When no row matches, the method returns False with the fields untouched, and the caller
		' LoadFromDB then clears them.
		If rdoRecordSet.EOF Then
			LoadDataFromDB = False
		Else

			' The result is set before the fields are copied. An error partway through still
			' returns False through L0, but some fields have already been overwritten by then.
			LoadDataFromDB = True
			' Strings go through SB_MyTrim, numbers through SB_MyVal and dates through DB_MyDate,
			' all on G_objService. Only the column names matter here, not their order in the
			' table.
			strProjectNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ProjectNo").Value)
			strObjectNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ObjectNo").Value)
			strRemberCode = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("RemberCode").Value)
			strProjectNameC = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ProjectNameC").Value)
			strProjectNameE = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ProjectNameE").Value)
			lValidFlag = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("ValidFlag").Value)
			lDeleteFlag = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("DeleteFlag").Value)
			strSalesNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("SalesNo").Value)
			strCityNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("CityNo").Value)
			strSectionNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("SectionNo").Value)
			strDepartmentNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("DepartmentNo").Value)
			strManagerNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ManagerNo").Value)
			strDirectorNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("DirectorNo").Value)
			strCusPersonNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("CusPersonNo").Value)
			strAddress = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("Address").Value)
			strNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("Note").Value)
			lSubLevel = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("SubLevel").Value)
			strStandarCode = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("StandarCode").Value)
			strFatherNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("FatherNo").Value)
			strMakingPersonNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("MakingPersonNo").Value)
			dtMakingDate = G_objService.DB_MyDate(rdoRecordSet.Fields.Item("MakingDate").Value)
			strClassNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ClassNo").Value)
			strCargoItemNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("CargoItemNote").Value)
			strGetItemNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("GetItemNote").Value)
			strGetCarNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("GetCarNote").Value)
			strTranDateNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("TranDateNote").Value)
			strTranNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("TranNote").Value)
			lServiceType = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("ServiceType").Value)
			lBackType = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("BackType").Value)
			lOverType = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("OverType").Value)
			strInvoiceNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("InvoiceNote").Value)
			lTaxType = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("TaxType").Value)
			strPutIntoNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("PutIntoNote").Value)
			strProcessNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ProcessNote").Value)
			strSpecialNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("SpecialNote").Value)
			strSelfNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("SelfNote").Value)
			strConclusionNote = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("ConclusionNote").Value)
			strAgreementName = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("AgreementName").Value)
			strAgreementA = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("AgreementA").Value)
			strAgreementB = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("AgreementB").Value)
			dtSignDate = G_objService.DB_MyDate(rdoRecordSet.Fields.Item("SignDate").Value)
			dtBeginDate = G_objService.DB_MyDate(rdoRecordSet.Fields.Item("BeginDate").Value)
			dtOverDate = G_objService.DB_MyDate(rdoRecordSet.Fields.Item("OverDate").Value)
			strDoAPersonNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("DoAPersonNo").Value)
			strDoBPersonNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("DoBPersonNo").Value)
			strSavePersonNo = G_objService.SB_MyTrim(rdoRecordSet.Fields.Item("SavePersonNo").Value)
			cProportion = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("Proportion").Value)
			lReceipDays = G_objService.SB_MyVal(rdoRecordSet.Fields.Item("ReceipDays").Value)

		End If
		' The recordset is closed on both paths. The error path below first checks that it exists
		' and is still open, because the failure may happen before the select returned or after it
		' was closed.
		rdoRecordSet.Close()
		Exit Function

L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not rdoRecordSet Is Nothing AndAlso rdoRecordSet.State = ADODB.ObjectStateEnum.adStateOpen Then rdoRecordSet.Close()
		Return False
	End Function

	''' <summary>
	''' Builds one UPDATE that writes all 47 non-key columns from the fields and picks the row by
	''' strProjectNo. Text values are quoted after SB_FormatSQLString, dates are quoted after
	''' Format, and Integer and Decimal fields go in bare. Each fragment ends with a comma except
	''' ReceipDays, so a new column must go before it or the comma must move.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSQL As String

		strSQL = "Update MTProject Set "
			strSQL = strSQL & "ObjectNo='" 	& G_objService.SB_FormatSQLString(strObjectNo) 	& "',"
			strSQL = strSQL & "RemberCode='" 	& G_objService.SB_FormatSQLString(strRemberCode) 	& "',"
			strSQL = strSQL & "ProjectNameC='" 	& G_objService.SB_FormatSQLString(strProjectNameC) 	& "',"
			strSQL = strSQL & "ProjectNameE='" 	& G_objService.SB_FormatSQLString(strProjectNameE) 	& "',"
			strSQL = strSQL & "ValidFlag=" 		& lValidFlag 		& ","
			strSQL = strSQL & "DeleteFlag=" 		& lDeleteFlag 		& ","
			strSQL = strSQL & "SalesNo='" 		& G_objService.SB_FormatSQLString(strSalesNo) 		& "',"
			strSQL = strSQL & "CityNo='" 		& G_objService.SB_FormatSQLString(strCityNo) 		& "',"
			strSQL = strSQL & "SectionNo='" 	& G_objService.SB_FormatSQLString(strSectionNo) 	& "',"
			strSQL = strSQL & "DepartmentNo='" 	& G_objService.SB_FormatSQLString(strDepartmentNo) 	& "',"
			strSQL = strSQL & "ManagerNo='" 		& G_objService.SB_FormatSQLString(strManagerNo) 	& "',"
			strSQL = strSQL & "DirectorNo='" 	& G_objService.SB_FormatSQLString(strDirectorNo) 	& "',"
			strSQL = strSQL & "CusPersonNo='" 	& G_objService.SB_FormatSQLString(strCusPersonNo) 	& "',"
			strSQL = strSQL & "Address='" 		& G_objService.SB_FormatSQLString(strAddress) 		& "',"
			strSQL = strSQL & "Note='" 		& G_objService.SB_FormatSQLString(strNote) 		& "',"
			strSQL = strSQL & "SubLevel=" 		& lSubLevel 		& ","
			strSQL = strSQL & "StandarCode='" 	& G_objService.SB_FormatSQLString(strStandarCode) 	& "',"
			strSQL = strSQL & "FatherNo='" 		& G_objService.SB_FormatSQLString(strFatherNo) 		& "',"
			strSQL = strSQL & "MakingPersonNo='" 	& G_objService.SB_FormatSQLString(strMakingPersonNo) 	& "',"
			' Date values are formatted with the pattern yyyy-MM-dd HH:mm:ss, so the ClearData
			' default becomes '1900-01-01 00:00:00'.
			strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") 		& "',"
			strSQL = strSQL & "ClassNo='" 		& G_objService.SB_FormatSQLString(strClassNo) 		& "',"
			strSQL = strSQL & "CargoItemNote='" 	& G_objService.SB_FormatSQLString(strCargoItemNote) 	& "',"
			strSQL = strSQL & "GetItemNote='" 	& G_objService.SB_FormatSQLString(strGetItemNote) 	& "',"
			strSQL = strSQL & "GetCarNote='" 		& G_objService.SB_FormatSQLString(strGetCarNote) 	& "',"
			strSQL = strSQL & "TranDateNote='" 	& G_objService.SB_FormatSQLString(strTranDateNote) 	& "',"
			strSQL = strSQL & "TranNote='" 		& G_objService.SB_FormatSQLString(strTranNote) 		& "',"
			strSQL = strSQL & "ServiceType=" 		& lServiceType 		& ","
			strSQL = strSQL & "BackType=" 		& lBackType 		& ","
			strSQL = strSQL & "OverType=" 		& lOverType 		& ","
			strSQL = strSQL & "InvoiceNote='" 	& G_objService.SB_FormatSQLString(strInvoiceNote) 	& "',"
			strSQL = strSQL & "TaxType=" 		& lTaxType 		& ","
			strSQL = strSQL & "PutIntoNote='" 	& G_objService.SB_FormatSQLString(strPutIntoNote) 	& "',"
			strSQL = strSQL & "ProcessNote='" 	& G_objService.SB_FormatSQLString(strProcessNote) 	& "',"
			strSQL = strSQL & "SpecialNote='" 	& G_objService.SB_FormatSQLString(strSpecialNote) 	& "',"
			strSQL = strSQL & "SelfNote='" 		& G_objService.SB_FormatSQLString(strSelfNote) 		& "',"
			strSQL = strSQL & "ConclusionNote='" 	& G_objService.SB_FormatSQLString(strConclusionNote) 	& "',"
			strSQL = strSQL & "AgreementName='" 	& G_objService.SB_FormatSQLString(strAgreementName) 	& "',"
			strSQL = strSQL & "AgreementA='" 	& G_objService.SB_FormatSQLString(strAgreementA) 	& "',"
			strSQL = strSQL & "AgreementB='" 	& G_objService.SB_FormatSQLString(strAgreementB) 	& "',"
			strSQL = strSQL & "SignDate='" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") 		& "',"
			strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") 		& "',"
			strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") 		& "',"
			strSQL = strSQL & "DoAPersonNo='" 	& G_objService.SB_FormatSQLString(strDoAPersonNo) 	& "',"
			strSQL = strSQL & "DoBPersonNo='" 	& G_objService.SB_FormatSQLString(strDoBPersonNo) 	& "',"
			strSQL = strSQL & "SavePersonNo='" 	& G_objService.SB_FormatSQLString(strSavePersonNo) 	& "',"
			strSQL = strSQL & "Proportion=" 		& cProportion 		& ","
			strSQL = strSQL & "ReceipDays=" 		& lReceipDays 		& ""

		' Nothing in the statement limits it to one row, so every row with this ProjectNo is
		' updated. With strProjectNo empty, the WHERE compares against empty text.
		strSQL = strSQL & " Where ProjectNo='" & G_objService.SB_FormatSQLString(strProjectNo) & "'"

		Return strSQL
	End Function

	''' <summary>
	''' Lists every column, ProjectNo only when it is set, in the same order as the values below.
	''' </summary>
	Friend Function GetInsertSQL() As String
		Dim strSQL As String

		strSQL = "Insert Into MTProject ("
		If strProjectNo <> "" Then strSQL = strSQL & "ProjectNo,"

		strSQL = strSQL & "ObjectNo,"
		strSQL = strSQL & "RemberCode,"
		strSQL = strSQL & "ProjectNameC,"
		strSQL = strSQL & "ProjectNameE,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "DeleteFlag,"
		strSQL = strSQL & "SalesNo,"
		strSQL = strSQL & "CityNo,"
		strSQL = strSQL & "SectionNo,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "ManagerNo,"
		strSQL = strSQL & "DirectorNo,"
		strSQL = strSQL & "CusPersonNo,"
		strSQL = strSQL & "Address,"
		strSQL = strSQL & "Note,"
		strSQL = strSQL & "SubLevel,"
		strSQL = strSQL & "StandarCode,"
		strSQL = strSQL & "FatherNo,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "ClassNo,"
		strSQL = strSQL & "CargoItemNote,"
		strSQL = strSQL & "GetItemNote,"
		strSQL = strSQL & "GetCarNote,"
		strSQL = strSQL & "TranDateNote,"
		strSQL = strSQL & "TranNote,"
		strSQL = strSQL & "ServiceType,"
		strSQL = strSQL & "BackType,"
		strSQL = strSQL & "OverType,"
		strSQL = strSQL & "InvoiceNote,"
		strSQL = strSQL & "TaxType,"
		strSQL = strSQL & "PutIntoNote,"
		strSQL = strSQL & "ProcessNote,"
		strSQL = strSQL & "SpecialNote,"
		strSQL = strSQL & "SelfNote,"
		strSQL = strSQL & "ConclusionNote,"
		strSQL = strSQL & "AgreementName,"
		strSQL = strSQL & "AgreementA,"
		strSQL = strSQL & "AgreementB,"
		strSQL = strSQL & "SignDate,"
		strSQL = strSQL & "BeginDate,"
		strSQL = strSQL & "OverDate,"
		strSQL = strSQL & "DoAPersonNo,"
		strSQL = strSQL & "DoBPersonNo,"
		strSQL = strSQL & "SavePersonNo,"
		strSQL = strSQL & "Proportion,"
		' The last column has no trailing comma. A new column must be added before it here, and
		' its value at the matching place in the values list below.
		strSQL = strSQL & "ReceipDays"

		' ProjectNo is in the column list only when strProjectNo is set, and nothing reads a key
		' back afterwards. Columns and values must stay in the same order, 47 of each, or 48
		' with ProjectNo.
		strSQL = strSQL & ") Values("
		If strProjectNo <> "" Then strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProjectNameC) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProjectNameE) 	& "',"
		strSQL = strSQL & lValidFlag 	& ","
		strSQL = strSQL & lDeleteFlag 	& ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strManagerNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDirectorNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusPersonNo) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) 		& "',"
		strSQL = strSQL & lSubLevel 	& ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) 	& "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoItemNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetItemNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetCarNote) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTranDateNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTranNote) 		& "',"
		strSQL = strSQL & lServiceType 	& ","
		strSQL = strSQL & lBackType 	& ","
		strSQL = strSQL & lOverType 	& ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceNote) 	& "',"
		strSQL = strSQL & lTaxType 	& ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPutIntoNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProcessNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSpecialNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSelfNote) 		& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConclusionNote) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementName) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementA) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementB) 	& "',"
		strSQL = strSQL & "'" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") 	& "',"
		strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") 	& "',"
		strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoAPersonNo) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoBPersonNo) 	& "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSavePersonNo) 	& "',"
		' Proportion is the only Decimal field. It goes in unquoted as its string form, the same
		' way as in GetUpdateSQL, and ReceipDays closes the list without a comma.
		strSQL = strSQL & cProportion 	& ","
		strSQL = strSQL & lReceipDays & ""

		strSQL = strSQL & ")"

		Return strSQL
	End Function


	''' <summary>
	''' Resets every field to a blank default and the status to CanInsert, without touching the
	''' error text or the server. It is called by the constructor, by a failed LoadFromDB and by a
	''' successful Delete. Because it is public, a caller can also use it to start a new row on the
	''' same object.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

			lObjStatus = SysObjStatusConstants.SysObjStatus_CanInsert		'当前对象的状态
			strProjectNo = ""		'唯一标识号
			strObjectNo = ""		'对象编号
			strRemberCode = ""		'速记编号
			strProjectNameC = ""		'工程项目名称_所用语言
			strProjectNameE = ""		'工程项目名称_英文
			lValidFlag = 0		'有效状态
			lDeleteFlag = 0		'删除标志
			strSalesNo = ""		'销售编号
			strCityNo = ""		'城市
			strSectionNo = ""		'事业部编号
			strDepartmentNo = ""		'部门编号
			strManagerNo = ""		'经理编号
			strDirectorNo = ""		'总监编号
			strCusPersonNo = ""		'客户人员编号
			strAddress = ""		'客户地址
			strNote = ""		'备注
			lSubLevel = 0		'下级模板数
			strStandarCode = ""		'标准设置号
			strFatherNo = ""		'父节点唯一号编号
			strMakingPersonNo = ""		'制作人员编号
			' Assigning the text converts it to a Date at run time, giving midnight of that day.
			' The other date fields below use the same default.
			dtMakingDate = "1900-01-01"		'制作时间
			strClassNo = ""		'子分类编号
			strCargoItemNote = ""		'商品条款
			strGetItemNote = ""		'接车条款
			strGetCarNote = ""		'交车条款
			strTranDateNote = ""		'过户条款
			strTranNote = ""		'过户条款
			lServiceType = 0		'服务条款
			lBackType = 0		'退货条款
			lOverType = 0		'终止条款
			strInvoiceNote = ""		'发票条款
			lTaxType = 0		'税率类型
			strPutIntoNote = ""		'纳入服务体系条款
			strProcessNote = ""		'处理过程条例
			strSpecialNote = ""		'特殊事项条款
			strSelfNote = ""		'本方自有责任条款
			strConclusionNote = ""		'结论条款
			strAgreementName = ""		'协议名称
			strAgreementA = ""		'甲方
			strAgreementB = ""		'乙方
			dtSignDate = "1900-01-01"		'签约日期
			dtBeginDate = "1900-01-01"		'开始日期
			dtOverDate = "1900-01-01"		'到期日
			strDoAPersonNo = ""		'操作人员A编号
			strDoBPersonNo = ""		'操作人员B编号
			strSavePersonNo = ""		'保存人员编号
			cProportion = 0		'标量金额
			lReceipDays = 0		'回访(联系)周期
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	'改变对象状态
	Private Sub ChangeObjStatus()
		' Only ReadOnly changes: a loaded, unedited object becomes CanUpdate on its first real
		' edit. CanInsert stays, so an edited new or copied object is still inserted. CanUpdate
		' stays, and edits do not revive a Deleted object. For example, LoadFromDB followed by
		' Note = "x" gives CanUpdate, and SaveToDB then sends GetUpdateSQL.
		Select Case lObjStatus
			Case SysObjStatusConstants.SysObjStatus_CanInsert

			Case SysObjStatusConstants.SysObjStatus_CanUpdate

			Case SysObjStatusConstants.SysObjStatus_ReadOnly
				lObjStatus = SysObjStatusConstants.SysObjStatus_CanUpdate

			Case SysObjStatusConstants.SysObjStatus_Deleted

		End Select
	End Sub

End Class
