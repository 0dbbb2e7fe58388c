' Keeps one DocFileAttach row in memory and moves it to and from the database through the shared
' G_objService connection, which SetService sets only when the given server is connected. Property
' setters store values in private fields and call ChangeObjStatus, which turns a loaded object
' into a changed one. lObjStatus therefore tells SaveToDB whether to insert, update or do nothing.
' LoadFromDB reads the scalar columns and the FileData binary with one select. SaveToDB writes the
' scalar columns with generated SQL and the binary separately through SavePicData, which acts only
' when bAttachChange is set. Each public database method returns False on failure and appends its
' text to ErrorMessage; Option Strict Off lets ClearData assign date text straight to Date fields.
Option Strict Off
Option Explicit On


Public Class OADocAtt
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Drives SaveToDB: New inserts, Change updates, Load writes nothing, and any other value (such
	''' as Delete) is rejected as an error.
	''' </summary>
	Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants 'Obj状态

	''' <summary>
	''' Failure text is appended here, never replaced, and ClearData does not reset it, so messages
	''' from successive failures run together until the object is discarded.
	''' </summary>
	Dim strErrorMsg As String '操作错误信息

	'事务变量
	Dim lFileAttachID As Integer '主键
	Dim lFileManagmentID As Integer '01 DocFileManagment主键　文档文件
	''' <summary>
	''' The binary content is kept out of the generated insert and update SQL; it is read with
	''' GetChunk and written with AppendChunk instead.
	''' </summary>
	Dim oFileData As Object '02 image　文件数据
	Dim strFileName As String '03 varchar(100)　文件名称
	Dim dtAttachDate As Date '04 datetime　最后操作时间
	Dim strSubDocumenNo As String '05 varchar(100)　子档号：​​分类用
	Dim strFileDocumentNo As String '06 varchar(100)　文件档号：​​传文时用
	Dim strFileSubstract As String '07 varchar(1024)　备注
	Dim strSubKeyCode As String '08 nvarchar(1024)　分段密码
	Dim strMakingPersonNo As String '09 varchar(16)　制定人员编码
	Dim dtMakingDate As Date '10 datetime　制定日期
	Dim strLatestPersonNo As String '11 varchar(16)　最后变更人员编码
	Dim dtLatestDate As Date '12 datetime　最后变更日期
	Dim strSubVersionCode As String '13 varchar(16)　子版本号
	Dim lValidFlag As Integer '14 int　有效区分
	Dim dtValidate As Date '15 datetime　生效日期
	Dim lPrvLevel As Integer '16 int　秘密等级
	Dim strIssuer As String '17 varchar(16)　签发人
	Dim dtIssueDate As Date '18 datetime　发布时间
	Dim strIssueHeader As String '19 varchar(256)　发布部门
	Dim lFileSize As Integer '20 bigint　文件大小
	Dim lStoreType As Integer '21 int　存储类型：采用行号
	Dim strLinkPath As String '22 varchar(100)　链接路径
	Dim lPlayTimeCount As Integer '23 int　播放次数
	Dim lStatusFileType As Integer '24 int　附件原始类型
	Dim lFileAttachType As Integer '25 int　文件类型
	Dim lMainID As Integer '26 int　主附区分：
	Dim lSubID As Integer '27 int
	Dim lOut1ID As Integer '28 int
	Dim lOut2ID As Integer '29 int
	Dim lOut3ID As Integer '30 int
	Dim strMainNo As String '31 varchar(100)　主附题名编号

	'################################################################################
	'非数据库项目

	Dim bAttachChange As Boolean '文件改变状态

	'******************************************************************************************
	'类初始处理
	'参数:　无
	'返回:　无
	'******************************************************************************************
	Sub New()

		' SetDefaultNew calls ClearData, which also clears this flag; a new object has no file
		' data to write until FileData is assigned.
		bAttachChange = False

		'对象状态设定
		SetDefaultNew()

	End Sub






	'******************************************************************************************
	'外部设定
	'参数:　Arg1 - 数据连接对象
	'返回:　True - 连接存在, False - 连接不存在
	'******************************************************************************************
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

		' The service is stored only if it already reports a live connection; a disconnected
		' server leaves G_objService unchanged and returns False.
		If objSvc.DB_IsConnect = True Then

			G_objService = objSvc

			SetService = True
		Else

			SetService = False

		End If

	End Function

	'************************************************************************************************
	'Purpose:   状态属性
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			' Values are New, Change, Load or Delete; most transitions happen inside the load,
			' save, copy, delete and ChangeObjStatus code rather than through this setter.
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Assigning through this property bypasses ChangeObjStatus, so a caller can force any
			' state, for example Load to make SaveToDB skip writing.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If

		End Set
	End Property

	'************************************************************************************************
	'Purpose:   错误信息属性，仅能读取
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	'################################################################################
	'以下数据库项目属性
	'************************************************************************************************
	'Purpose:   属性: 编号
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileAttachID() As Integer
		Get
			FileAttachID = lFileAttachID
		End Get
		Set(ByVal Value As Integer)
			' Setting the key does not mark the object dirty; it is the row that LoadFromDB,
			' Delete and GetUpdateSQL will target, and it is -1 after ClearData.
			lFileAttachID = Value
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 01 DocFileManagment主键　文档文件
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileManagmentID() As Integer
		Get
			FileManagmentID = lFileManagmentID
		End Get
		Set(ByVal Value As Integer)
			' Pattern for every column setter below: only a real change calls ChangeObjStatus, so
			' rewriting the same value keeps a loaded object in Load state and SaveToDB skips the
			' update.
			If lFileManagmentID <> Value Then
				lFileManagmentID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 02 image　文件数据
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileData() As Object
		Get
			FileData = oFileData
		End Get
		Set(ByVal Value As Object)
			' Unlike the other setters there is no equality check: any assignment, even of the
			' same object, marks the object changed and flags the binary for rewriting by
			' SavePicData.
			oFileData = Value
			ChangeObjStatus()
			bAttachChange = True
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 03 varchar(100)　文件名称
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileName() As String
		Get
			FileName = strFileName
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and an empty string as equal, so replacing one
			' with the other is not counted as a change.
			If strFileName <> Value Then
				strFileName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 04 datetime　最后操作时间
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property AttachDate() As Date
		Get
			AttachDate = dtAttachDate
		End Get
		Set(ByVal Value As Date)
			' Date fields start at the default set in ClearData; a loaded value goes through
			' DB_MyDate, and comparison here is on the full date and time.
			If dtAttachDate <> Value Then
				dtAttachDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 05 varchar(100)　子档号：​​分类用
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property SubDocumenNo() As String
		Get
			SubDocumenNo = strSubDocumenNo
		End Get
		Set(ByVal Value As String)
			If strSubDocumenNo <> Value Then
				strSubDocumenNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 06 varchar(100)　文件档号：​​传文时用
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileDocumentNo() As String
		Get
			FileDocumentNo = strFileDocumentNo
		End Get
		Set(ByVal Value As String)
			If strFileDocumentNo <> Value Then
				strFileDocumentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 07 varchar(1024)　备注
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileSubstract() As String
		Get
			FileSubstract = strFileSubstract
		End Get
		Set(ByVal Value As String)
			If strFileSubstract <> Value Then
				strFileSubstract = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 08 nvarchar(1024)　分段密码
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property SubKeyCode() As String
		Get
			SubKeyCode = strSubKeyCode
		End Get
		Set(ByVal Value As String)
			If strSubKeyCode <> Value Then
				strSubKeyCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 09 varchar(16)　制定人员编码
	'Inputs:
	'Outputs:
	'************************************************************************************************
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

	'************************************************************************************************
	'Purpose:   属性: 10 datetime　制定日期
	'Inputs:
	'Outputs:
	'************************************************************************************************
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

	'************************************************************************************************
	'Purpose:   属性: 11 varchar(16)　最后变更人员编码
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property LatestPersonNo() As String
		Get
			LatestPersonNo = strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 12 datetime　最后变更日期
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property LatestDate() As Date
		Get
			LatestDate = dtLatestDate
		End Get
		Set(ByVal Value As Date)
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 13 varchar(16)　子版本号
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property SubVersionCode() As String
		Get
			SubVersionCode = strSubVersionCode
		End Get
		Set(ByVal Value As String)
			If strSubVersionCode <> Value Then
				strSubVersionCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 14 int　有效区分
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property ValidFlag() As Integer
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			If lValidFlag <> Value Then
				lValidFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 15 datetime　生效日期
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property Validate() As Date
		Get
			Validate = dtValidate
		End Get
		Set(ByVal Value As Date)
			If dtValidate <> Value Then
				dtValidate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 16 int　秘密等级
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property PrvLevel() As Integer
		Get
			PrvLevel = lPrvLevel
		End Get
		Set(ByVal Value As Integer)
			If lPrvLevel <> Value Then
				lPrvLevel = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 17 varchar(16)　签发人
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property Issuer() As String
		Get
			Issuer = strIssuer
		End Get
		Set(ByVal Value As String)
			If strIssuer <> Value Then
				strIssuer = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 18 datetime　发布时间
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property IssueDate() As Date
		Get
			IssueDate = dtIssueDate
		End Get
		Set(ByVal Value As Date)
			If dtIssueDate <> Value Then
				dtIssueDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 19 varchar(256)　发布部门
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property IssueHeader() As String
		Get
			IssueHeader = strIssueHeader
		End Get
		Set(ByVal Value As String)
			If strIssueHeader <> Value Then
				strIssueHeader = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 20 bigint　文件大小
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileSize() As Integer
		Get
			FileSize = lFileSize
		End Get
		Set(ByVal Value As Integer)
			If lFileSize <> Value Then
				lFileSize = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 21 int　存储类型：采用行号
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property StoreType() As Integer
		Get
			StoreType = lStoreType
		End Get
		Set(ByVal Value As Integer)
			If lStoreType <> Value Then
				lStoreType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 22 varchar(100)　链接路径
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property LinkPath() As String
		Get
			LinkPath = strLinkPath
		End Get
		Set(ByVal Value As String)
			If strLinkPath <> Value Then
				strLinkPath = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 23 int　播放次数
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property PlayTimeCount() As Integer
		Get
			PlayTimeCount = lPlayTimeCount
		End Get
		Set(ByVal Value As Integer)
			If lPlayTimeCount <> Value Then
				lPlayTimeCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 24 int　附件原始类型
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property StatusFileType() As Integer
		Get
			StatusFileType = lStatusFileType
		End Get
		Set(ByVal Value As Integer)
			If lStatusFileType <> Value Then
				lStatusFileType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 25 int　文件类型
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property FileAttachType() As Integer
		Get
			FileAttachType = lFileAttachType
		End Get
		Set(ByVal Value As Integer)
			If lFileAttachType <> Value Then
				lFileAttachType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 26 int　主附区分：
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property MainID() As Integer
		Get
			MainID = lMainID
		End Get
		Set(ByVal Value As Integer)
			If lMainID <> Value Then
				lMainID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 27 int
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property SubID() As Integer
		Get
			SubID = lSubID
		End Get
		Set(ByVal Value As Integer)
			If lSubID <> Value Then
				lSubID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 28 int
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property Out1ID() As Integer
		Get
			Out1ID = lOut1ID
		End Get
		Set(ByVal Value As Integer)
			If lOut1ID <> Value Then
				lOut1ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 29 int
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property Out2ID() As Integer
		Get
			Out2ID = lOut2ID
		End Get
		Set(ByVal Value As Integer)
			If lOut2ID <> Value Then
				lOut2ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 30 int
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property Out3ID() As Integer
		Get
			Out3ID = lOut3ID
		End Get
		Set(ByVal Value As Integer)
			If lOut3ID <> Value Then
				lOut3ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'************************************************************************************************
	'Purpose:   属性: 31 varchar(100)　主附题名编号
	'Inputs:
	'Outputs:
	'************************************************************************************************
	Public Property MainNo() As String
		Get
			MainNo = strMainNo
		End Get
		Set(ByVal Value As String)
			If strMainNo <> Value Then
				strMainNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property


	'******************************************************************************************
	'从数据库读对象数据
	'参数:　Arg1 - 主键, lKey < 0 则读当前对象编号
	'返回:　True - 数据加载完成
	'******************************************************************************************
	Public Overloads Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		'对像初始化
		On Error GoTo ErrorHandler

		'参数检查
		If lKey < 0 Then
			' A missing or negative key falls back to the current key, so LoadFromDB() with no
			' argument reloads the row this object already points at.
			lKey = lFileAttachID
		End If

		' After ClearData the key is -1, so a fresh object called with no key returns False here
		' without touching the database or setting any message.
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If

		'输出参数初始值
		LoadFromDB = False

		'数据库联接检查
		If G_objService.DB_IsConnect Then

			' A missing row makes LoadDataFromDB return False, which is routed to the handler
			' below so the object is wiped rather than left half loaded.
			If LoadDataFromDB(lKey) = True Then

				' The key is stored only after a successful read, so a failed load never leaves
				' the object pointing at a key it could not read.
				lFileAttachID = lKey

				LoadFromDB = True
			Else

				GoTo ErrorHandler

			End If
		Else

			' Sending this to the handler also calls ClearData, so a load attempt without a
			' connection discards whatever data the object held.
			strErrorMsg = "没有数据库联结!"

			GoTo ErrorHandler
		End If

		'对象状态设定
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad

		' The status is set to Load only on the success path above; a later setter call moves it
		' to Change through ChangeObjStatus.
		Exit Function


		'异常处理
ErrorHandler:

		'对象状态清空
		ClearData()

		' The handler serves both runtime errors and the deliberate jumps above; ClearData leaves
		' status New and key -1, so a failed load followed by SaveToDB would insert a blank row.
		strErrorMsg = strErrorMsg & ErrorToString()

		LoadFromDB = False

		Exit Function

	End Function

	'******************************************************************************************
	'对象复制
	'参数:　Arg1 - 复制数据的主键
	'返回:　True - 复制完成; False - 复制失败
	'******************************************************************************************
	Public Overloads Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		'参数检查
		If lKey < 0 Then
			' Same key fallback as LoadFromDB: CopyFromDB() with no argument duplicates the row
			' this object already holds.
			lKey = lFileAttachID
		End If

		' No key to copy from; returns False without changing any field or status.
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If

		'输出初始值
		If lKey = lFileAttachID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad Then

			'如果对象已经是读出状态，复制成功，对象状态设定为新增
			lFileAttachID = -1
			' Example: an object loaded with key 7 and CopyFromDB() gives lKey 7, matching the
			' current key in Load state, so no database read happens; key becomes -1 and status
			' New, and the next SaveToDB inserts a new row.
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
			' Forces SavePicData to write the binary into the new row after the insert, because
			' FileData is not part of the insert SQL.
			bAttachChange = True

			' A copy does not need an open connection when the object is already loaded with that
			' key; only the later save does.
			CopyFromDB = True

			Exit Function
		End If

		'调用读数据库方式
		If LoadFromDB(lKey) = True Then

			'复制完成， 设定复制对象主键为 -1 , 对象状态设定为新增
			lFileAttachID = -1
			' Same reset as the shortcut above, applied after a fresh read: the loaded values
			' become the field values of a new, unsaved row.
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
			bAttachChange = True

			CopyFromDB = True
		Else

			' LoadFromDB has already cleared the object and appended its error text; this method
			' adds nothing to ErrorMessage.
			CopyFromDB = False

		End If

	End Function
	'################################################################################
	'##### 数据库SQL操作 #####
	'非对象ID值, 所有数据用以下语法拼完整
	'Obj_ID= [非文本] & ObjValue &　[非文本],
	'Obj_ID= [文本前]' & G_objService.SB_FormatSQLString(ObjValue) & [文本后]',

	'******************************************************************************************
	'保存对象到数据库
	'参数:　无
	'返回:　True - 数据更新/插入完成
	'******************************************************************************************
	Public Function SaveToDB() As Boolean

		' Writes the object according to lObjStatus and leaves it in Load state on success; on
		' failure the status and fields are left as they were, apart from a new key on a failed
		' insert.
		Dim strSQL As String

		'对像初始化
		On Error GoTo ErrorHandler

		'输出参数初始值
		SaveToDB = False

		'数据库联接检查
		If G_objService.DB_IsConnect Then

			'更新数据库
			Select Case lObjStatus

				' A new object: insert the scalar columns first so that a row exists for
				' SavePicData to open.
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew

					'插入数据库
					strSQL = GetInsertSQL()

					'数据插入，返回新增记录的FileAttachID
					lFileAttachID = G_objService.DB_GetInsertID(strSQL, False)

					' A key of 0 or below from DB_GetInsertID is treated as a failed insert;
					' lFileAttachID then keeps that value instead of -1.
					If lFileAttachID > 0 Then

						' Runs only after the row exists, because SavePicData selects the row by
						' the new key and writes the binary into it; a new object with no FileData
						' assigned skips this step.
						SavePicData()

						'对象状态设定
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad

						SaveToDB = True
					Else
						' The jump to the handler appends any runtime error text to this message
						' and returns False.
						strErrorMsg = "新增数据错误!"

						GoTo ErrorHandler
					End If

				' A loaded object changed through a setter: the binary is written first, then the
				' scalar columns are updated by key.
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusChange

					' If the binary write throws, the handler below takes over, the update SQL is
					' never run, and the status stays Change so the save can be retried.
					SavePicData()

					'更新数据库
					strSQL = GetUpdateSQL()
					' Success of the update is judged only by the return value of
					' DB_ExecUpdateSQL; status moves back to Load so repeat saves do nothing until
					' another setter runs.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

						'对象状态设定
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad

						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"

						GoTo ErrorHandler
					End If
				' Nothing was changed since the last load or save, so nothing is written and the
				' call still counts as success.
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad

					SaveToDB = True
				' The Delete status is not written to by any path here, so an object in that
				' state, or in any value outside the three above, cannot be saved.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHandler
			End Select
		Else
			strErrorMsg = "没有数据库联结!"

			GoTo ErrorHandler
		End If

		Exit Function


		'异常处理
ErrorHandler:

		strErrorMsg = strErrorMsg & ErrorToString()

		SaveToDB = False

		Exit Function

	End Function

	'******************************************************************************************
	'从数据库删除对象数据
	'参数:　通过主键从数据库删除对象数据
	'返回:　True - 数据删除完成
	'******************************************************************************************
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

		' Removes a row by key and, when the row is this object's own, leaves the object reset to
		' a new, empty state.
		Dim strSQL As String

		'对像初始化
		On Error GoTo ErrorHandler

		'参数检查
		If lKey < 0 Then
			' Without an argument the object's own row is deleted; passing another key deletes
			' that row instead.
			lKey = lFileAttachID
		End If

		' A cleared object has key -1, so Delete() on it fails here with a message and no database
		' call.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		'输出参数初始值
		Delete = False

		'数据库联接检查
		If G_objService.DB_IsConnect Then

			'从数据库删除
			strSQL = "Delete From DocFileAttach Where FileAttachID= " & lKey

			' Success is judged by the return value of DB_ExecUpdateSQL; the status is set to New
			' and ClearData then resets every field and the key.
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				'改变对象状态
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew

				' ClearData runs after this even when lKey named a different row than the one
				' loaded, so the object is always emptied after a successful delete.
				Delete = True
			Else

				strErrorMsg = "删除数据错误!"

				GoTo ErrorHandler
			End If

			Delete = True
		Else

			' Reaching the handler skips ClearData, so a failed delete keeps the object's data and
			' status.
			strErrorMsg = "没有数据库联结!"

			GoTo ErrorHandler
		End If

		'对象状态清空
		ClearData()

		Exit Function


		'异常处理
ErrorHandler:

		strErrorMsg = strErrorMsg & ErrorToString()

		Delete = False

		Exit Function

	End Function

	'################################################################################
	'##### 内部处理 #####

	'******************************************************************************************
	'从数据库读对象数据
	'参数:　Arg1 - 主键
	'返回:　True - 数据加载完成
	'******************************************************************************************
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

		'对像初始化
		On Error GoTo ErrorHandler

		' Reads the whole row for one key into the fields; it does not set lFileAttachID or
		' lObjStatus, which LoadFromDB handles after a True result.
		Dim objRs As ADODB.Recordset
		'数据读取
		objRs = G_objService.DB_ExecSelectSQL("Select * From DocFileAttach Where FileAttachID = " & lKey, False)

		'记录是否存在
		If objRs.EOF Then
			' No row for this key: the recordset is closed and the fields are left untouched, so
			' the caller decides whether to clear them.
			LoadDataFromDB = False
			objRs.Close()

			Exit Function
		End If

		' The result is set before the field reads, but any runtime error below jumps to the
		' handler, which resets it to False.
		LoadDataFromDB = True

		'从DB读对像属性到变量
		lFileManagmentID = G_objService.SB_MyVal(objRs.Fields("FileManagmentID").Value)
		strFileName = G_objService.SB_MyTrim(objRs.Fields("FileName").Value)
		dtAttachDate = G_objService.DB_MyDate(objRs.Fields("AttachDate").Value)
		strSubDocumenNo = G_objService.SB_MyTrim(objRs.Fields("SubDocumenNo").Value)
		strFileDocumentNo = G_objService.SB_MyTrim(objRs.Fields("FileDocumentNo").Value)
		strFileSubstract = G_objService.SB_MyTrim(objRs.Fields("FileSubstract").Value)
		strSubKeyCode = G_objService.SB_MyTrim(objRs.Fields("SubKeyCode").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(objRs.Fields("LatestPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(objRs.Fields("LatestDate").Value)
		strSubVersionCode = G_objService.SB_MyTrim(objRs.Fields("SubVersionCode").Value)
		lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
		dtValidate = G_objService.DB_MyDate(objRs.Fields("Validate").Value)
		lPrvLevel = G_objService.SB_MyVal(objRs.Fields("PrvLevel").Value)
		strIssuer = G_objService.SB_MyTrim(objRs.Fields("Issuer").Value)
		dtIssueDate = G_objService.DB_MyDate(objRs.Fields("IssueDate").Value)
		strIssueHeader = G_objService.SB_MyTrim(objRs.Fields("IssueHeader").Value)
		lFileSize = G_objService.SB_MyVal(objRs.Fields("FileSize").Value)
		lStoreType = G_objService.SB_MyVal(objRs.Fields("StoreType").Value)
		strLinkPath = G_objService.SB_MyTrim(objRs.Fields("LinkPath").Value)
		lPlayTimeCount = G_objService.SB_MyVal(objRs.Fields("PlayTimeCount").Value)
		lStatusFileType = G_objService.SB_MyVal(objRs.Fields("StatusFileType").Value)
		lFileAttachType = G_objService.SB_MyVal(objRs.Fields("FileAttachType").Value)
		lMainID = G_objService.SB_MyVal(objRs.Fields("MainID").Value)
		lSubID = G_objService.SB_MyVal(objRs.Fields("SubID").Value)
		lOut1ID = G_objService.SB_MyVal(objRs.Fields("Out1ID").Value)
		lOut2ID = G_objService.SB_MyVal(objRs.Fields("Out2ID").Value)
		lOut3ID = G_objService.SB_MyVal(objRs.Fields("Out3ID").Value)
		strMainNo = G_objService.SB_MyTrim(objRs.Fields("MainNo").Value)

		' GetChunk reads the binary column with a byte limit of 20000000; the result is stored as
		' the object passed back by ADO, and bAttachChange is not set, so loading alone never
		' causes a rewrite.
		oFileData = objRs.Fields("FileData").GetChunk(20000000)
		objRs.Close()

		Exit Function


		'异常处理
ErrorHandler:

		strErrorMsg = strErrorMsg & ErrorToString()

		' The handler may run before or after the recordset was assigned, so it checks both for
		' Nothing and for an open state before closing.
		If Not objRs Is Nothing Then
			If objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
		End If

		LoadDataFromDB = False

		Exit Function

	End Function


	'******************************************************************************************
	'获取更新数据SQL
	'参数:　无
	'返回:　更新数据SQL
	'******************************************************************************************
	Private Function GetUpdateSQL() As String

		'SQL_01 Update
		GetUpdateSQL = "Update DocFileAttach Set "
		'SQL_02 更新记录
		GetUpdateSQL = GetUpdateSQL & "FileManagmentID=" & lFileManagmentID & ","
		' Text columns are passed through SB_FormatSQLString and wrapped in single quotes; numeric
		' columns are inserted bare, as in the section comment above.
		GetUpdateSQL = GetUpdateSQL & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
		' Dates are written as year-month-day text with a 24-hour time and no fractional seconds,
		' so sub-second parts of a Date are dropped.
		GetUpdateSQL = GetUpdateSQL & "AttachDate='" & Format(dtAttachDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "SubDocumenNo='" & G_objService.SB_FormatSQLString(strSubDocumenNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "FileDocumentNo='" & G_objService.SB_FormatSQLString(strFileDocumentNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "FileSubstract='" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
		GetUpdateSQL = GetUpdateSQL & "SubKeyCode='" & G_objService.SB_FormatSQLString(strSubKeyCode) & "',"
		GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "SubVersionCode='" & G_objService.SB_FormatSQLString(strSubVersionCode) & "',"
		GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","
		GetUpdateSQL = GetUpdateSQL & "Validate='" & Format(dtValidate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "PrvLevel=" & lPrvLevel & ","
		GetUpdateSQL = GetUpdateSQL & "Issuer='" & G_objService.SB_FormatSQLString(strIssuer) & "',"
		GetUpdateSQL = GetUpdateSQL & "IssueDate='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "IssueHeader='" & G_objService.SB_FormatSQLString(strIssueHeader) & "',"
		GetUpdateSQL = GetUpdateSQL & "FileSize=" & lFileSize & ","
		GetUpdateSQL = GetUpdateSQL & "StoreType=" & lStoreType & ","
		GetUpdateSQL = GetUpdateSQL & "LinkPath='" & G_objService.SB_FormatSQLString(strLinkPath) & "',"
		GetUpdateSQL = GetUpdateSQL & "PlayTimeCount=" & lPlayTimeCount & ","
		GetUpdateSQL = GetUpdateSQL & "StatusFileType=" & lStatusFileType & ","
		GetUpdateSQL = GetUpdateSQL & "FileAttachType=" & lFileAttachType & ","
		GetUpdateSQL = GetUpdateSQL & "MainID=" & lMainID & ","
		GetUpdateSQL = GetUpdateSQL & "SubID=" & lSubID & ","
		GetUpdateSQL = GetUpdateSQL & "Out1ID=" & lOut1ID & ","
		GetUpdateSQL = GetUpdateSQL & "Out2ID=" & lOut2ID & ","
		GetUpdateSQL = GetUpdateSQL & "Out3ID=" & lOut3ID & ","
		' The last assignment has no trailing comma so the Where clause follows directly; FileData
		' and FileAttachID are left out of the Set list.
		GetUpdateSQL = GetUpdateSQL & "MainNo='" & G_objService.SB_FormatSQLString(strMainNo) & "'"
		'SQL_03 Where
		GetUpdateSQL = GetUpdateSQL & " Where FileAttachID=" & lFileAttachID

	End Function

	'******************************************************************************************
	'增加数据SQL
	'参数:　无
	'返回:　增加数据SQL
	'******************************************************************************************
	Private Function GetInsertSQL() As String

		'Insert语法
		GetInsertSQL = "Insert Into DocFileAttach ("
		'设定插入栏位
		GetInsertSQL = GetInsertSQL & "FileManagmentID,"
		' The column list and the Values list below must stay in the same order with the same
		' count, 30 each; adding a column means editing both.
		GetInsertSQL = GetInsertSQL & "FileName,"
		GetInsertSQL = GetInsertSQL & "AttachDate,"
		GetInsertSQL = GetInsertSQL & "SubDocumenNo,"
		GetInsertSQL = GetInsertSQL & "FileDocumentNo,"
		GetInsertSQL = GetInsertSQL & "FileSubstract,"
		GetInsertSQL = GetInsertSQL & "SubKeyCode,"
		GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
		GetInsertSQL = GetInsertSQL & "MakingDate,"
		GetInsertSQL = GetInsertSQL & "LatestPersonNo,"
		GetInsertSQL = GetInsertSQL & "LatestDate,"
		GetInsertSQL = GetInsertSQL & "SubVersionCode,"
		GetInsertSQL = GetInsertSQL & "ValidFlag,"
		GetInsertSQL = GetInsertSQL & "Validate,"
		GetInsertSQL = GetInsertSQL & "PrvLevel,"
		GetInsertSQL = GetInsertSQL & "Issuer,"
		GetInsertSQL = GetInsertSQL & "IssueDate,"
		GetInsertSQL = GetInsertSQL & "IssueHeader,"
		GetInsertSQL = GetInsertSQL & "FileSize,"
		GetInsertSQL = GetInsertSQL & "StoreType,"
		GetInsertSQL = GetInsertSQL & "LinkPath,"
		GetInsertSQL = GetInsertSQL & "PlayTimeCount,"
		GetInsertSQL = GetInsertSQL & "StatusFileType,"
		GetInsertSQL = GetInsertSQL & "FileAttachType,"
		GetInsertSQL = GetInsertSQL & "MainID,"
		GetInsertSQL = GetInsertSQL & "SubID,"
		GetInsertSQL = GetInsertSQL & "Out1ID,"
		GetInsertSQL = GetInsertSQL & "Out2ID,"
		GetInsertSQL = GetInsertSQL & "Out3ID,"
		GetInsertSQL = GetInsertSQL & "MainNo"
		' FileAttachID is left to the database; SaveToDB reads the generated key from
		' DB_GetInsertID, and FileData is written afterwards by SavePicData.
		GetInsertSQL = GetInsertSQL & ") Values("
		'设定插入数据
		GetInsertSQL = GetInsertSQL & lFileManagmentID & ","
		' Values use the same quoting and formatting rules as GetUpdateSQL, so a value written by
		' insert and later by update is stored the same way.
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtAttachDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubDocumenNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFileDocumentNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubKeyCode) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSubVersionCode) & "',"
		GetInsertSQL = GetInsertSQL & lValidFlag & ","
		GetInsertSQL = GetInsertSQL & "'" & Format(dtValidate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & lPrvLevel & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strIssuer) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strIssueHeader) & "',"
		GetInsertSQL = GetInsertSQL & lFileSize & ","
		GetInsertSQL = GetInsertSQL & lStoreType & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLinkPath) & "',"
		GetInsertSQL = GetInsertSQL & lPlayTimeCount & ","
		GetInsertSQL = GetInsertSQL & lStatusFileType & ","
		GetInsertSQL = GetInsertSQL & lFileAttachType & ","
		GetInsertSQL = GetInsertSQL & lMainID & ","
		GetInsertSQL = GetInsertSQL & lSubID & ","
		GetInsertSQL = GetInsertSQL & lOut1ID & ","
		GetInsertSQL = GetInsertSQL & lOut2ID & ","
		GetInsertSQL = GetInsertSQL & lOut3ID & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMainNo) & "'"
		' Closes the Values list; the statement is run by DB_GetInsertID in SaveToDB.
		GetInsertSQL = GetInsertSQL & ")"

	End Function


	'################################################################################
	'##### 初始化变量 #####

	'******************************************************************************************
	'清除对像数据
	'参数:　Arg1 - 复制标志
	'返回:　无
	'******************************************************************************************
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		'Obj状态
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew

		'全局事务编号
		lFileAttachID = -1

		'根据数据类型设定初始值
		lFileManagmentID = -1 '01 DocFileManagment主键　文档文件
		' Clearing the binary here while bAttachChange is reset below means a cleared object
		' writes no file data unless FileData is assigned again.
		oFileData = Nothing '02 image　文件数据
		strFileName = "" '03 varchar(100)　文件名称
		' Option Strict Off allows this text to be converted to a Date implicitly; all five date
		' fields share this default.
		dtAttachDate = "1900-01-01" '04 datetime　最后操作时间
		strSubDocumenNo = "" '05 varchar(100)　子档号：​​分类用
		strFileDocumentNo = "" '06 varchar(100)　文件档号：​​传文时用
		strFileSubstract = "" '07 varchar(1024)　备注
		strSubKeyCode = "" '08 nvarchar(1024)　分段密码
		strMakingPersonNo = "" '09 varchar(16)　制定人员编码
		dtMakingDate = "1900-01-01" '10 datetime　制定日期
		strLatestPersonNo = "" '11 varchar(16)　最后变更人员编码
		dtLatestDate = "1900-01-01" '12 datetime　最后变更日期
		strSubVersionCode = "" '13 varchar(16)　子版本号
		' The validity flag defaults to 1, while PrvLevel, FileSize and the counters default to 0.
		lValidFlag = 1 '14 int　有效区分
		dtValidate = "1900-01-01" '15 datetime　生效日期
		lPrvLevel = 0 '16 int　秘密等级
		strIssuer = "" '17 varchar(16)　签发人
		dtIssueDate = "1900-01-01" '18 datetime　发布时间
		strIssueHeader = "" '19 varchar(256)　发布部门
		lFileSize = 0 '20 bigint　文件大小
		lStoreType = 0 '21 int　存储类型：采用行号
		strLinkPath = "" '22 varchar(100)　链接路径
		lPlayTimeCount = 0 '23 int　播放次数
		lStatusFileType = 0 '24 int　附件原始类型
		lFileAttachType = 0 '25 int　文件类型
		' The link-style IDs default to -1, like lFileManagmentID, rather than 0.
		lMainID = -1 '26 int　主附区分：
		lSubID = -1 '27 int
		lOut1ID = -1 '28 int
		lOut2ID = -1 '29 int
		lOut3ID = -1 '30 int
		' After this a save would insert, because the status is New and the key is -1.
		strMainNo = "" '31 varchar(100)　主附题名编号
		'非DB数据
		bAttachChange = False

	End Sub


	'******************************************************************************************
	'缺省值设定处理(自动)
	'参数:　无
	'返回:　无
	'******************************************************************************************
	Private Sub SetDefaultNew()

		'清除数据内容(全局变量，非对象ID值)
		ClearData()

	End Sub

	'******************************************************************************************
	'更新处理
	'参数:　无
	'返回:　无
	'******************************************************************************************
	Private Sub ChangeObjStatus()

		' Only a loaded object moves to Change; a New object stays New so SaveToDB still inserts
		' it, and repeated setter calls on a changed object keep it in Change.
		Select Case lObjStatus

			Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew

				'新增状态, 不做处理

			Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusChange

				'修正状态, 不做处理

			Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoad

				'已经读到DB状态, 更新到修正状态
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusChange

			' A Delete status is left as it is, so setters never revive it into a savable state.
			Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDelete

				'删除状态, 不做处理

		End Select

	End Sub


	''' <summary>
	''' Writes oFileData into the FileData column of the row with the current key; it must run after
	''' the row exists, which is why SaveToDB calls it after the insert.
	''' </summary>
	Private Sub SavePicData()

		' A new recordset for each call; DB_GetRecordSet opens it for the select below.
		Dim rsPic As New ADODB.Recordset
		Dim sqlPic As String

		' Skipped unless FileData was assigned or the object was copied, so unchanged binaries are
		' never re-sent to the database.
		If bAttachChange = True Then

			sqlPic = "Select FileData From DocFileAttach Where FileAttachID = " & lFileAttachID
			' The static cursor with optimistic locking gives an updatable recordset, which the
			' AppendChunk and Update calls below need.
			G_objService.DB_GetRecordSet(rsPic, sqlPic, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, -1)

			Try
				' If no row matches the key nothing is written and no error is raised; the Finally
				' block still closes the recordset.
				If rsPic.EOF = False Then

					' The first AppendChunk on a field replaces its existing contents, so this
					' single call overwrites the old binary with the whole of oFileData.
					rsPic.Fields("FileData").AppendChunk(oFileData) '调用AppendChunk方法将文件数据写入数据库
					rsPic.Update()
					' After this close the Finally block finds the recordset closed and does
					' nothing more.
					rsPic.Close()

				End If
			Finally
				' Covers both the no-row path and an exception thrown by AppendChunk or Update,
				' leaving no open recordset behind.
				If rsPic.State = ADODB.ObjectStateEnum.adStateOpen Then
					' A pending edit is discarded before closing; an exception still propagates to
					' SaveToDB's error handler after this block.
					If rsPic.EditMode <> ADODB.EditModeEnum.adEditNone Then rsPic.CancelUpdate()
					rsPic.Close()
				End If
			End Try

		End If

	End Sub
End Class
