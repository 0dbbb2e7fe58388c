' Maps one row of the WMSUseWorker table onto private fields, exposes them as properties, and
' moves the row to and from the database through the service held in G_objService. SetService
' assigns that service only when it reports a connection. Every property setter except WorkerID
' and ObjStatus calls ChangeObjStatus, so a SAVED object turns ALTERED on its first real change.
' SaveToDB then picks INSERT, UPDATE or nothing from that status. LoadFromDB fills the fields
' through LoadDataFromDB and marks them SAVED, CopyFromDB turns a loaded row into a NEW copy, and
' Delete removes the row and clears the object. MakePersonWorkerCount splits a given count across
' the rows that share this object's WorkGroup and a given WKMainID, and writes each share to
' TotalWorkerCount.
Imports CalvoBex.SysConst
Imports CalvoBex.SYSCargOfFMS
Imports ADODB
Imports Microsoft.VisualBasic
Public Class WMSUseWorker
    Inherits CalvoBex.SysBaseCargo
    '通用属性
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.STATUS_NONE
    ''' <summary>
    ''' Error text is only ever appended to and is never reset by any method here, so after several
    ''' failures it holds all their messages run together; read it right after the failing call.
    ''' </summary>
    Dim strErrorMsg As String = ""

	''' <summary>
	''' Primary key of the row. ClearData sets it to -1, meaning no row, and SaveToDB fills it with
	''' the key returned by the insert.
	''' </summary>
	Private lWorkerID As Integer
	Private lWKInnerType As Integer
	Private lWKMainID As Integer
	Private lWKSubID As Integer
	Private lWorkerType As Integer
	Private strWorkerNo As String
	Private cWorkerCount As Decimal
	Private strWorkerNote As String
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lOverFlag As Integer
	Private dtOverDate As Date
	Private strOverPersonNo As String
	Private lUnitType As Integer
	Private strRepairNo As String
	Private strRepairNameC As String
	Private strRepairCode As String
	Private cRepairHour As Decimal
	Private cRepairHourTrue As Decimal
	Private dtBeginDate As Date

	Private strWorkGroup As String 	'用工组，同一时间，同一班组为一个组，一个 [作业主体] 可有多个用工组
	Private cUnitPrice As Decimal 	'单价，一个 [作业主体] 使用同一单价
	Private cTotalAmount As Decimal	'总额，计入成本
	Private strRepairCompany As String	'外包公司
	Private strExpatriateStaff As String	'外派人员
	Private lDispatchType As Integer	'派工类型，同一时间，一个 [作业主体] 可有多个派工类型。0=内部 1=人员外包 2=区域承包 3=作业外包
	Private lCheckFlag As Integer 	'核计标志，反映用工数据是否已计算入成本单
	Private strCheckPerson As String
	Private dtCheckDate As Date

	Private lOrderBillID As Integer 	'作业外包合同号，指向作业外包合同表

	Private cBasePrice As Decimal 	'基础单价，原计算价格
	Private strObjectNo As String 	'实体号
	Private strDepartmentNo As String 	'分管部门号

	''' <summary>
	''' Holds a row's share of a distributed count. MakePersonWorkerCount writes that share straight
	''' to the table, so this field only picks it up on a later load.
	''' </summary>
	Private cTotalWorkerCount As Decimal

    Public Sub New()
        ' Every new object starts with the ClearData defaults and status NONE.
        Call SetDefaultNew()
    End Sub

	'通用方法
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '属性
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            ' Assigning here bypasses ChangeObjStatus, so this is the way to mark an object as
            ' STATUS_NEW before saving it.
            If lObjStatus = vNewValue Then Exit Property
            lObjStatus = vNewValue
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get

    End Property

	''' <summary>
	''' Unlike the other setters, this one does not call ChangeObjStatus. Changing only the key
	''' leaves a SAVED object SAVED, and SaveToDB then writes nothing.
	''' </summary>
	Public Property WorkerID() As Integer
		Get
			Return lWorkerID
		End Get
		Set(ByVal vNewValue As Integer)
			lWorkerID = vNewValue
		End Set
	End Property
	Public Property WKInnerType() As Integer
		Get
			Return lWKInnerType
		End Get
		Set(ByVal vNewValue As Integer)
			' An assignment of the value already held is ignored, so reassigning loaded values
			' does not mark a saved object ALTERED; every setter below follows the same pattern.
			If lWKInnerType = vNewValue Then Exit Property
			lWKInnerType = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WKMainID() As Integer
		Get
			Return lWKMainID
		End Get
		Set(ByVal vNewValue As Integer)
			If lWKMainID = vNewValue Then Exit Property
			lWKMainID = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WKSubID() As Integer
		Get
			Return lWKSubID
		End Get
		Set(ByVal vNewValue As Integer)
			If lWKSubID = vNewValue Then Exit Property
			lWKSubID = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WorkerType() As Integer
		Get
			Return lWorkerType
		End Get
		Set(ByVal vNewValue As Integer)
			If lWorkerType = vNewValue Then Exit Property
			lWorkerType = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WorkerNo() As String
		Get
			Return strWorkerNo
		End Get
		Set(ByVal vNewValue As String)
			If strWorkerNo = vNewValue Then Exit Property
			strWorkerNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WorkerCount() As Decimal
		Get
			Return cWorkerCount
		End Get
		Set(ByVal vNewValue As Decimal)
			If cWorkerCount = vNewValue Then Exit Property
			cWorkerCount = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property WorkerNote() As String
		Get
			Return strWorkerNote
		End Get
		Set(ByVal vNewValue As String)
			If strWorkerNote = vNewValue Then Exit Property
			strWorkerNote = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set(ByVal vNewValue As Date)
			If dtMakingDate = vNewValue Then Exit Property
			dtMakingDate = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(ByVal vNewValue As String)
			If strMakingPersonNo = vNewValue Then Exit Property
			strMakingPersonNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property OverFlag() As Integer
		Get
			Return lOverFlag
		End Get
		Set(ByVal vNewValue As Integer)
			If lOverFlag = vNewValue Then Exit Property
			lOverFlag = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property OverDate() As Date
		Get
			Return dtOverDate
		End Get
		Set(ByVal vNewValue As Date)
			If dtOverDate = vNewValue Then Exit Property
			dtOverDate = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property OverPersonNo() As String
		Get
			Return strOverPersonNo
		End Get
		Set(ByVal vNewValue As String)
			If strOverPersonNo = vNewValue Then Exit Property
			strOverPersonNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property UnitType() As Integer
		Get
			Return lUnitType
		End Get
		Set(ByVal vNewValue As Integer)
			If lUnitType = vNewValue Then Exit Property
			lUnitType = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairNo() As String
		Get
			Return strRepairNo
		End Get
		Set(ByVal vNewValue As String)
			If strRepairNo = vNewValue Then Exit Property
			strRepairNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairNameC() As String
		Get
			Return strRepairNameC
		End Get
		Set(ByVal vNewValue As String)
			If strRepairNameC = vNewValue Then Exit Property
			strRepairNameC = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairCode() As String
		Get
			Return strRepairCode
		End Get
		Set(ByVal vNewValue As String)
			If strRepairCode = vNewValue Then Exit Property
			strRepairCode = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairHour() As Decimal
		Get
			Return cRepairHour
		End Get
		Set(ByVal vNewValue As Decimal)
			If cRepairHour = vNewValue Then Exit Property
			cRepairHour = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairHourTrue() As Decimal
		Get
			Return cRepairHourTrue
		End Get
		Set(ByVal vNewValue As Decimal)
			If cRepairHourTrue = vNewValue Then Exit Property
			cRepairHourTrue = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property BeginDate() As Date
		Get
			Return dtBeginDate
		End Get
		Set(ByVal vNewValue As Date)
			If dtBeginDate = vNewValue Then Exit Property
			dtBeginDate = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property

	Public Property WorkGroup() As String
		Get
			Return strWorkGroup
		End Get
		Set(ByVal vNewValue As String)
			If strWorkGroup = vNewValue Then Exit Property
			strWorkGroup = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property UnitPrice() As Decimal
		Get
			Return cUnitPrice
		End Get
		Set(ByVal vNewValue As Decimal)
			If cUnitPrice = vNewValue Then Exit Property
			cUnitPrice = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property TotalAmount() As Decimal
		Get
			Return cTotalAmount
		End Get
		Set(ByVal vNewValue As Decimal)
			If cTotalAmount = vNewValue Then Exit Property
			cTotalAmount = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property RepairCompany() As String
		Get
			Return strRepairCompany
		End Get
		Set(ByVal vNewValue As String)
			If strRepairCompany = vNewValue Then Exit Property
			strRepairCompany = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property ExpatriateStaff() As String
		Get
			Return strExpatriateStaff
		End Get
		Set(ByVal vNewValue As String)
			If strExpatriateStaff = vNewValue Then Exit Property
			strExpatriateStaff = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property DispatchType() As Integer
		Get
			Return lDispatchType
		End Get
		Set(ByVal vNewValue As Integer)
			If lDispatchType = vNewValue Then Exit Property
			lDispatchType = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property CheckFlag() As Integer
		Get
			Return lCheckFlag
		End Get
		Set(ByVal vNewValue As Integer)
			If lCheckFlag = vNewValue Then Exit Property
			lCheckFlag = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property CheckPerson() As String
		Get
			Return strCheckPerson
		End Get
		Set(ByVal vNewValue As String)
			If strCheckPerson = vNewValue Then Exit Property
			strCheckPerson = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property CheckDate() As Date
		Get
			Return dtCheckDate
		End Get
		Set(ByVal vNewValue As Date)
			If dtCheckDate = vNewValue Then Exit Property
			dtCheckDate = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property OrderBillID() As Integer
		Get
			Return lOrderBillID
		End Get
		Set(ByVal vNewValue As Integer)
			If lOrderBillID = vNewValue Then Exit Property
			lOrderBillID = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property BasePrice() As Decimal
		Get
			Return cBasePrice
		End Get
		Set(ByVal vNewValue As Decimal)
			If cBasePrice = vNewValue Then Exit Property
			cBasePrice = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property ObjectNo() As String
		Get
			Return strObjectNo
		End Get
		Set(ByVal vNewValue As String)
			If strObjectNo = vNewValue Then Exit Property
			strObjectNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property DepartmentNo() As String
		Get
			Return strDepartmentNo
		End Get
		Set(ByVal vNewValue As String)
			If strDepartmentNo = vNewValue Then Exit Property
			strDepartmentNo = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property
	Public Property TotalWorkerCount() As Decimal
		Get
			Return cTotalWorkerCount
		End Get
		Set(ByVal vNewValue As Decimal)
			If cTotalWorkerCount = vNewValue Then Exit Property
			cTotalWorkerCount = vNewValue
			Call ChangeObjStatus()
		End Set
	End Property

	''' <summary>
	''' Loads the row with key lKey, or the current WorkerID when no key is given. If both are
	''' negative it returns False without touching the fields or the error text.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim bReturn As Boolean
        If lKey < 0 Then lKey = lWorkerID
		' Return 0 becomes False through the Boolean conversion.
		If lKey < 0 Then Return 0
        bReturn = False

        ' The fields are read first, and only then are the key and the SAVED status recorded, so a
        ' failed read never leaves the object marked SAVED.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lWorkerID = lKey
                bReturn = True
            Else
                ' A missing row, where LoadDataFromDB returns False without raising, also lands in
                ' L1: the object is cleared and whatever ErrorToString yields is appended.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.STATUS_SAVED
        Return bReturn
L1:
        ' ClearData resets the key to -1 and the status to NONE, so after a failed load the object
        ' holds no row and SaveToDB rejects it until the status is set again.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Produces a NEW-status object that holds the fields of an existing row, so the next SaveToDB
    ''' inserts them as a separate row with a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lWorkerID
        If lKey < 0 Then Return False
        ' When the key is already loaded and unchanged, no reload is done; the id drops to -1 and
        ' the status is switched. An ALTERED object with the same key goes through LoadFromDB
        ' instead, so its unsaved edits are replaced by the stored row.
        If lKey = lWorkerID And lObjStatus = SysObjStatusConstants.STATUS_SAVED Then
            lWorkerID = - 1
            lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True
        Else
            If LoadFromDB(lKey) Then
                lWorkerID = - 1
                lObjStatus = SysObjStatusConstants.STATUS_NEW
                Return True
            Else
                Return False
            End If
        End If
    End Function
	''' <summary>
	''' Writes the object according to its status. NEW inserts and takes the new key, ALTERED
	''' updates by WorkerID, and SAVED does nothing and returns True. NONE or DISCARD fail with an
	''' error message.
	''' </summary>
	Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bReturn As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The insert is judged only by the returned key: any value of 0 or below
                    ' counts as failure, and lWorkerID keeps that value.
                    lWorkerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWorkerID > 0 Then
                        lObjStatus = SysObjStatusConstants.STATUS_SAVED
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.STATUS_ALTERED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.STATUS_SAVED
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.STATUS_SAVED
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
' Reaching L1 leaves the function without an assigned result, so it returns False. The status is
' unchanged, so the same save can be attempted again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function
    ''' <summary>
    ''' Deletes the row with key lKey, or this object's own row when no key is given. On success it
    ''' clears this object even when the key belonged to another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = Me.lWorkerID
        ' Reached when both the argument and the object's own key are negative, for example on a
        ' cleared object called without a key.
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From WMSUseWorker Where WorkerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.STATUS_NONE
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
        ' Only reached after a successful delete. Clearing sets the key to -1, so a later SaveToDB
        ' cannot update the deleted row.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Copies every column of the matching row into the fields, converting numbers with SB_MyVal,
    ''' text with SB_MyTrim and dates with DB_MyDate. It sets neither lWorkerID nor the status;
    ''' LoadFromDB does that after it succeeds.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRecordTmp As Recordset

        objRecordTmp = G_objService.DB_ExecSelectSQL("Select * From WMSUseWorker Where WorkerID = " & lKey, False)
        ' When no row matches the key, the recordset is closed and False is returned without
        ' raising, so no error text is added here.
        If objRecordTmp.EOF = True Then
            objRecordTmp.Close()
            Return False
        End If
        ' The result is set early. If a later field read raises, L0 overrides it with False, and
        ' the fields up to that column have already been overwritten.
        LoadDataFromDB = True
        lWKInnerType = G_objService.SB_MyVal(objRecordTmp.Fields("WKInnerType").Value)
        lWKMainID = G_objService.SB_MyVal(objRecordTmp.Fields("WKMainID").Value)
        lWKSubID = G_objService.SB_MyVal(objRecordTmp.Fields("WKSubID").Value)
        lWorkerType = G_objService.SB_MyVal(objRecordTmp.Fields("WorkerType").Value)
        strWorkerNo = G_objService.SB_MyTrim(objRecordTmp.Fields("WorkerNo").Value)
        cWorkerCount = G_objService.SB_MyVal(objRecordTmp.Fields("WorkerCount").Value)
        strWorkerNote = G_objService.SB_MyTrim(objRecordTmp.Fields("WorkerNote").Value)
        dtMakingDate = G_objService.DB_MyDate(objRecordTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRecordTmp.Fields("MakingPersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(objRecordTmp.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objRecordTmp.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRecordTmp.Fields("OverPersonNo").Value)
        lUnitType = G_objService.SB_MyVal(objRecordTmp.Fields("UnitType").Value)
        strRepairNo = G_objService.SB_MyTrim(objRecordTmp.Fields("RepairNo").Value)
        strRepairNameC = G_objService.SB_MyTrim(objRecordTmp.Fields("RepairNameC").Value)
        strRepairCode = G_objService.SB_MyTrim(objRecordTmp.Fields("RepairCode").Value)
        cRepairHour = G_objService.SB_MyVal(objRecordTmp.Fields("RepairHour").Value)
        cRepairHourTrue = G_objService.SB_MyVal(objRecordTmp.Fields("RepairHourTrue").Value)
        dtBeginDate = G_objService.DB_MyDate(objRecordTmp.Fields("BeginDate").Value)

		strWorkGroup = G_objService.SB_MyTrim(objRecordTmp.Fields("WorkGroup").Value)
		cUnitPrice = G_objService.SB_MyVal(objRecordTmp.Fields("UnitPrice").Value)
		cTotalAmount = G_objService.SB_MyVal(objRecordTmp.Fields("TotalAmount").Value)
		strRepairCompany = G_objService.SB_MyTrim(objRecordTmp.Fields("RepairCompany").Value)
		strExpatriateStaff = G_objService.SB_MyTrim(objRecordTmp.Fields("ExpatriateStaff").Value)
		lDispatchType = G_objService.SB_MyVal(objRecordTmp.Fields("DispatchType").Value)
		lCheckFlag = G_objService.SB_MyVal(objRecordTmp.Fields("CheckFlag").Value)
		strCheckPerson = G_objService.SB_MyTrim(objRecordTmp.Fields("CheckPerson").Value)
		dtCheckDate = G_objService.DB_MyDate(objRecordTmp.Fields("CheckDate").Value)
		lOrderBillID = G_objService.SB_MyVal(objRecordTmp.Fields("OrderBillID").Value)
		cBasePrice = G_objService.SB_MyVal(objRecordTmp.Fields("BasePrice").Value)
		strObjectNo = G_objService.SB_MyTrim(objRecordTmp.Fields("ObjectNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(objRecordTmp.Fields("DepartmentNo").Value)
		cTotalWorkerCount = G_objService.SB_MyVal(objRecordTmp.Fields("TotalWorkerCount").Value)
		objRecordTmp.Close()

		Exit Function
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset may be unassigned or already closed when the error came from the select or
		' from the close, hence the check before closing it.
		If Not objRecordTmp Is Nothing AndAlso objRecordTmp.State = ADODB.ObjectStateEnum.adStateOpen Then objRecordTmp.Close()
		Return False
	End Function
	''' <summary>
	''' Builds an UPDATE that writes all 33 data columns from the fields for the row with key
	''' lWorkerID. Text goes through SB_FormatSQLString inside single quotes, dates are written as
	''' yyyy-MM-dd HH:mm:ss text, and numbers are concatenated as they are.
	''' </summary>
	Friend Function GetUpdateSQL() As String

        Dim strSQL As String
        Dim pp As String
        pp = ","


        strSQL = "Update WMSUseWorker Set "

		strSQL = strSQL & "WKInnerType=" & lWKInnerType & pp
		strSQL = strSQL & "WKMainID=" & lWKMainID & pp
		strSQL = strSQL & "WKSubID=" & lWKSubID & pp
		strSQL = strSQL & "WorkerType=" & lWorkerType & pp
		strSQL = strSQL & "WorkerNo='" & G_objService.SB_FormatSQLString(strWorkerNo) & "'" & pp
		strSQL = strSQL & "WorkerCount=" & cWorkerCount & pp
		strSQL = strSQL & "WorkerNote='" & G_objService.SB_FormatSQLString(strWorkerNote) & "'" & pp
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'" & pp
		strSQL = strSQL & "OverFlag=" & lOverFlag & pp
		strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'" & pp
		strSQL = strSQL & "UnitType=" & lUnitType & pp
		strSQL = strSQL & "RepairNo='" & G_objService.SB_FormatSQLString(strRepairNo) & "'" & pp
		strSQL = strSQL & "RepairNameC='" & G_objService.SB_FormatSQLString(strRepairNameC) & "'" & pp
		strSQL = strSQL & "RepairCode='" & G_objService.SB_FormatSQLString(strRepairCode) & "'" & pp
		strSQL = strSQL & "RepairHour=" & cRepairHour & pp
		strSQL = strSQL & "RepairHourTrue=" & cRepairHourTrue & pp
		strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp

		strSQL = strSQL & "WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "'" & pp
		strSQL = strSQL & "UnitPrice=" & cUnitPrice & pp
		strSQL = strSQL & "TotalAmount=" & cTotalAmount & pp
		strSQL = strSQL & "RepairCompany='" & G_objService.SB_FormatSQLString(strRepairCompany) & "'" & pp
		strSQL = strSQL & "ExpatriateStaff='" & G_objService.SB_FormatSQLString(strExpatriateStaff) & "'" & pp
		strSQL = strSQL & "DispatchType=" & lDispatchType & pp
		strSQL = strSQL & "CheckFlag=" & lCheckFlag & pp
		strSQL = strSQL & "CheckPerson='" & G_objService.SB_FormatSQLString(strCheckPerson) & "'" & pp
		strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "OrderBillID=" & lOrderBillID & pp
		strSQL = strSQL & "BasePrice=" & cBasePrice & pp
		strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "'" & pp
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'" & pp
		' The last column has no trailing comma before the WHERE clause, so a new column must go
		' before it or this line must gain a comma.
		strSQL = strSQL & "TotalWorkerCount=" & cTotalWorkerCount & ""

        ' Inserted keys are above 0, so with lWorkerID at -1 this WHERE clause matches no inserted
        ' row and the statement changes nothing.
        strSQL = strSQL & " Where WorkerID=" & lWorkerID
        GetUpdateSQL = strSQL

    End Function
    ''' <summary>
    ''' Builds an INSERT with the same 33 columns and the same value formatting as GetUpdateSQL.
    ''' WorkerID is left out; SaveToDB takes it from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String

        Dim strSQL As String
        Dim pp As String
        pp = ","

        strSQL = "Insert Into WMSUseWorker ("
		strSQL = strSQL & "WKInnerType" & pp
		strSQL = strSQL & "WKMainID" & pp
		strSQL = strSQL & "WKSubID" & pp
		strSQL = strSQL & "WorkerType" & pp
		strSQL = strSQL & "WorkerNo" & pp
		strSQL = strSQL & "WorkerCount" & pp
		strSQL = strSQL & "WorkerNote" & pp
		strSQL = strSQL & "MakingDate" & pp
		strSQL = strSQL & "MakingPersonNo" & pp
		strSQL = strSQL & "OverFlag" & pp
		strSQL = strSQL & "OverDate" & pp
		strSQL = strSQL & "OverPersonNo" & pp
		strSQL = strSQL & "UnitType" & pp
		strSQL = strSQL & "RepairNo" & pp
		strSQL = strSQL & "RepairNameC" & pp
		strSQL = strSQL & "RepairCode" & pp
		strSQL = strSQL & "RepairHour" & pp
		strSQL = strSQL & "RepairHourTrue" & pp
		strSQL = strSQL & "BeginDate" & pp
		strSQL = strSQL & "WorkGroup" & pp
		strSQL = strSQL & "UnitPrice" & pp
		strSQL = strSQL & "TotalAmount" & pp
		strSQL = strSQL & "RepairCompany" & pp
		strSQL = strSQL & "ExpatriateStaff" & pp
		strSQL = strSQL & "DispatchType" & pp
		strSQL = strSQL & "CheckFlag" & pp
		strSQL = strSQL & "CheckPerson" & pp
		strSQL = strSQL & "CheckDate" & pp
		strSQL = strSQL & "OrderBillID" & pp
		strSQL = strSQL & "BasePrice" & pp
		strSQL = strSQL & "ObjectNo" & pp
		strSQL = strSQL & "DepartmentNo" & pp
		strSQL = strSQL & "TotalWorkerCount" & ""
		' The value list below must follow the column order above exactly, so adding a column
		' means adding it to both lists at the same position.
		strSQL = strSQL & ") Values("

		strSQL = strSQL & lWKInnerType & pp
		strSQL = strSQL & lWKMainID & pp
		strSQL = strSQL & lWKSubID & pp
		strSQL = strSQL & lWorkerType & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerNo) & "'" & pp
		strSQL = strSQL & cWorkerCount & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerNote) & "'" & pp
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'" & pp
		strSQL = strSQL & lOverFlag & pp
		strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'" & pp
		strSQL = strSQL & lUnitType & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairNo) & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairNameC) & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairCode) & "'" & pp
		strSQL = strSQL & cRepairHour & pp
		strSQL = strSQL & cRepairHourTrue & pp
		strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkGroup) & "'" & pp
		strSQL = strSQL & cUnitPrice & pp
		strSQL = strSQL & cTotalAmount & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairCompany) & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpatriateStaff) & "'" & pp
		strSQL = strSQL & lDispatchType & pp
		strSQL = strSQL & lCheckFlag & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPerson) & "'" & pp
		strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'" & pp
		strSQL = strSQL & lOrderBillID & pp
		strSQL = strSQL & cBasePrice & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "'" & pp
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'" & pp
		strSQL = strSQL & cTotalWorkerCount & ""
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL

    End Function
    ''' <summary>
    ''' Resets every field to its empty default: -1 for the row key and for the WKMainID, WKSubID
    ''' and OrderBillID links, 0 for numbers, empty text, and 1900-01-01 for dates. It also sets the
    ''' status to NONE.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		lObjStatus = SysObjStatusConstants.STATUS_NONE
		lWorkerID = -1
		lWKInnerType = 0
		lWKMainID = -1
		lWKSubID = -1
		lWorkerType = 0
		strWorkerNo = ""
		cWorkerCount = 0
		strWorkerNote = ""
		' The string is turned into a Date by implicit conversion. This is the value GetInsertSQL
		' writes for any date that was never set.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		lOverFlag = 0
		dtOverDate = "1900-01-01"
		strOverPersonNo = ""
		lUnitType = 0
		strRepairNo = ""
		strRepairNameC = ""
		strRepairCode = ""
		cRepairHour = 0
		cRepairHourTrue = 0
		dtBeginDate = "1900-01-01"
		strWorkGroup = ""
		cUnitPrice = 0
		cTotalAmount = 0
		strRepairCompany = ""
		strExpatriateStaff = ""
		lDispatchType = 0
		lCheckFlag = 0
		strCheckPerson = ""
		dtCheckDate = "1900-01-01"
		lOrderBillID = -1
		cBasePrice = 0
		strObjectNo = ""
		strDepartmentNo = ""
		cTotalWorkerCount = 0
	End Sub

	#Region "¶ÓÓÑÓÐÐÞžÄ"

    ''' <summary>
    ''' Spreads cWorkerMainCount over every row with this object's WorkGroup and the given
    ''' lWKMainID, and writes each row's share to its TotalWorkerCount column. The parameter and the
    ''' locals shadow the fields of the same names, so only strWorkGroup is read from the object and
    ''' no field changes.
    ''' </summary>
    Public Function MakePersonWorkerCount(ByVal lWKMainID As Integer, ByVal cWorkerMainCount As Decimal, ByVal lDistributeType As Integer) As Boolean
		Dim cRateTemp As Decimal
		Dim cTotalHour As Decimal
		Dim cTotalTemp As Decimal
		Dim lTypeCount As Integer
		Dim cRepairHour As Decimal
		Dim cWorkerCount As Decimal
		Dim lWorkerType As Integer
		Dim i As Integer, lCounts As Integer
		Dim lWorkerID As Integer

		Dim rs As Recordset
		Dim rsSum As Recordset

        rs = G_objService.DB_ExecSelectSQL("Select * From WMSUseWorker Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & lWKMainID, False)
        ' When no row matches the group and main id, the function returns False without writing
        ' anything.
        If rs.EOF = False Then
            ' lCounts becomes the number of rows and cTotalTemp the sum of their WorkerCount; if
            ' this query returns no row, both stay 0.
            rsSum = G_objService.DB_ExecSelectSQL("Select  COUNT(*),SUM(WorkerCount) From WMSUseWorker Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & lWKMainID, False)
            If rsSum.EOF = False Then
                lCounts = G_objService.SB_MyVal(rsSum.Fields(0).Value)
                cTotalTemp = G_objService.SB_MyVal(rsSum.Fields(1).Value)
            End If
            ' cTotalHour becomes the sum of RepairHour times WorkerCount over the group and is the
            ' base for type 5. For example, rows of (4 hours, 2 workers) and (2 hours, 1 worker)
            ' give 4*2 + 2*1 = 10.
            rsSum = G_objService.DB_ExecSelectSQL("Select RepairHour,WorkerCount From WMSUseWorker Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & lWKMainID, False)
            ' Both loops rely on RecordCount giving the number of rows in the recordset.
            For i = 0 To rsSum.RecordCount - 1
                cRepairHour = G_objService.SB_MyVal(rsSum.Fields("RepairHour").Value)
                cWorkerCount = G_objService.SB_MyVal(rsSum.Fields("WorkerCount").Value)
                cTotalHour = cTotalHour + (cRepairHour * cWorkerCount)
                rsSum.MoveNext()
            Next
            For i = 0 To rs.RecordCount - 1
                lWorkerID = G_objService.SB_MyVal(rs.Fields("WorkerID").Value)
                cWorkerCount = G_objService.SB_MyVal(rs.Fields("WorkerCount").Value)
                lWorkerType = G_objService.SB_MyVal(rs.Fields("WorkerType").Value)
                cRepairHour = G_objService.SB_MyVal(rs.Fields("RepairHour").Value)

                ' Type 1 gives every row the same share; for example, 9 over 3 rows is 3 each.
                If lDistributeType = 1 Then
                    cRateTemp = cWorkerMainCount / lCounts '平均分摊
                ElseIf lDistributeType = 2 Then
                    ' Type 2 weights by WorkerCount: 10 over rows of 2 and 3 workers (sum 5) gives
                    ' 4 and 6. A sum of 0 makes this Decimal division raise, and with no error
                    ' handler in this function the exception reaches the caller.
                    cRateTemp = (cWorkerCount * cWorkerMainCount) / cTotalTemp  '按人数分摊
                ElseIf lDistributeType = 3 Then
                    ' Type 3 divides only by the number of rows of the same WorkerType, so each
                    ' type receives the whole count. For example, 6 over two type-A rows and one
                    ' type-B row gives 3, 3 and 6.
                    rsSum = G_objService.DB_ExecSelectSQL("Select COUNT(*) From WMSUseWorker Where WorkerType=" & lWorkerType & " and WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & lWKMainID, False)
                    If rsSum.EOF = False Then
                        lTypeCount = G_objService.SB_MyVal(rsSum.Fields(0).Value)
                    Else
                        lTypeCount = 1
                    End If
                    cRateTemp = cWorkerMainCount / lTypeCount '按类分摊
                ElseIf lDistributeType = 4 Then
                    ' Type 4 computes the same share as type 1.
                    cRateTemp = cWorkerMainCount / lCounts '按窝工
                ElseIf lDistributeType = 5 Then
                    ' Type 5 weights by hours times workers. With the two rows above and a count
                    ' of 10, the shares are 4*2*10/10 = 8 and 2*1*10/10 = 2.
                    cRateTemp = (cRepairHour * cWorkerCount * cWorkerMainCount) / cTotalHour '按工时分摊
                End If

                ' For any other lDistributeType no branch runs, so cRateTemp keeps the previous
                ' row's value (0 for the first row), and that value is written. Each row is
                ' updated by its own WorkerID.
                G_objService.DB_ExecUpdateSQL("Update WMSUseWorker Set TotalWorkerCount=" & cRateTemp & " Where  WorkerID=" & lWorkerID, False)
                rs.MoveNext()
            Next
        Else
            Return False
        End If

        Return True
    End Function

	#End Region

	#Region "¹²ÓÃº¯Êý"
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
    ''' <summary>
    ''' Moves only a SAVED object to ALTERED. NONE, NEW, ALTERED and DISCARD are left as they are,
    ''' so a NEW object is still inserted after edits and a NONE object remains unsaveable.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.STATUS_NONE
            Case SysObjStatusConstants.STATUS_ALTERED
            Case SysObjStatusConstants.STATUS_SAVED
                lObjStatus = SysObjStatusConstants.STATUS_ALTERED
            Case SysObjStatusConstants.STATUS_DISCARD
        End Select
    End Sub
    #End Region
End Class
