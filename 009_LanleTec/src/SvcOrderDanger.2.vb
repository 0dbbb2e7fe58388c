' Keeps one row of the SvcOrderDanger table in private fields and moves it to and from the
' database through G_objService, which SetService replaces only when the given service reports a
' live connection. LoadFromDB and Delete read a row by OrderDangerID through LoadDataFromDB, and
' SaveToDB writes it back with SQL text built by GetInsertSQL or GetUpdateSQL. A status value
' decides what saving does. ClearData makes it NEW, a successful load or save makes it LOADED, and
' a property setter that really changes a value turns LOADED into CHANGED through ChangeObjStatus.
' SaveToDB then inserts for NEW, updates for CHANGED and does nothing for LOADED, and most
' failures leave a reason in ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Public Class SvcOrderDanger
	Inherits CalvoBex.SysBaseCargo
	'===============================================================================
	' 正本数据库对象 SvcOrderDanger: SvcOrderDanger 
	' 生成日期 2014-03-10 20:47:12
	'===============================================================================

    Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Some failure points assign a fixed text here, and each ErrorHandler then appends
	''' ErrorToString. No method clears it on success, so a later successful call leaves an older
	''' message in ErrorMessage.
	''' </summary>
	Private strErrorMsg As String
	'状态量
	
	Private lOrderDangerID As Integer
	''' <summary>
	''' Each field below mirrors the column of the same name. LoadDataFromDB fills them directly and
	''' bypasses the setters, so loading a row never marks the object as changed.
	''' </summary>
	Private strIMDGCode As String
	Private strClassCode As String
	Private strUNCode As String
	Private strDeclareCode As String
	Private dtCustomDate As Date
	Private strCustomPersonNo As String
	Private strCarrierAgentNo As String
	Private strFlashPoint As String
	Private strPackage As String
	Private strEMS As String
	Private strMFAGCode As String
	Private strDangerNote As String
	Private strProperShpName As String
	Private strMarinePollute As String
	Private strProperShpNameC As String
	Private strPackBinCode As String
	Private strVessleNameC As String
	Private strVoyageC As String
	Private strSubsidiaryRisk As String
	Private strLoadAddress As String
	Private strDgrShipper As String
	''' <summary>
	''' The numeric fields hold -1 after ClearData, except DgrWeight, which becomes 0. GetInsertSQL
	''' writes those values as they are if no setter ran first.
	''' </summary>
	Private lDgrQuantity As Integer
	Private cDgrWeight As Decimal
	Private lDangerDocIndex As Integer
	Private lOrderBillID As Integer
	Private lHBillID As Integer
	
	''' <summary>
	''' Starts every instance in the NEW state with OrderDangerID -1 and blank fields, so SaveToDB
	''' right after setting properties inserts a row.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	'设置本对象使用的数据库服务
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		' When the service is not connected, the previous G_objService is kept and False is
		' returned. Otherwise the argument becomes the object used by every later database call in
		' this class.
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
    ''' <summary>
    ''' Lets a caller force the status that SaveToDB branches on. For example, setting CHANGED on a
    ''' loaded object makes the next save issue an UPDATE even though no field changed.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        '记载当前对象的状态量
        Get
            '取得对象状态
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        '只读属性，记载前一次发生的错误记录
        Get
            '返回错误信息
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, changing the key does not mark the object CHANGED. GetUpdateSQL
    ''' uses this value in its WHERE clause, so a new key set on a loaded and then edited object
    ''' sends the next update to that other row.
    ''' </summary>
    Public Property OrderDangerID() As Integer
        '序号
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal Value As Integer)
            lOrderDangerID = Value
        End Set
    End Property

    Public Property IMDGCode() As String
        'IMDGCode
        Get
            IMDGCode = strIMDGCode
        End Get
        Set(ByVal Value As String)
            ' Only a value that actually differs calls ChangeObjStatus, so assigning the same text
            ' again keeps a LOADED object LOADED and SaveToDB skips the write. Every setter below
            ' follows this pattern.
            If strIMDGCode <> Value Then
                strIMDGCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassCode() As String
        'ClassCode
        Get
            ClassCode = strClassCode
        End Get
        Set(ByVal Value As String)
            If strClassCode <> Value Then
                strClassCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UNCode() As String
        'UNCode
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal Value As String)
            If strUNCode <> Value Then
                strUNCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeclareCode() As String
        'DeclareCode
        Get
            DeclareCode = strDeclareCode
        End Get
        Set(ByVal Value As String)
            If strDeclareCode <> Value Then
                strDeclareCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomDate() As Date
        'CustomDate
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by value, so reassigning the loaded date leaves the status unchanged.
            If dtCustomDate <> Value Then
                dtCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomPersonNo() As String
        'CustomPersonNo
        Get
            CustomPersonNo = strCustomPersonNo
        End Get
        Set(ByVal Value As String)
            If strCustomPersonNo <> Value Then
                strCustomPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierAgentNo() As String
        'CarrierAgentNo
        Get
            CarrierAgentNo = strCarrierAgentNo
        End Get
        Set(ByVal Value As String)
            If strCarrierAgentNo <> Value Then
                strCarrierAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FlashPoint() As String
        'FlashPoint
        Get
            FlashPoint = strFlashPoint
        End Get
        Set(ByVal Value As String)
            If strFlashPoint <> Value Then
                strFlashPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Package() As String
        'Package
        Get
            Package = strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMS() As String
        'EMS
        Get
            EMS = strEMS
        End Get
        Set(ByVal Value As String)
            If strEMS <> Value Then
                strEMS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MFAGCode() As String
        'MFAGCode
        Get
            MFAGCode = strMFAGCode
        End Get
        Set(ByVal Value As String)
            If strMFAGCode <> Value Then
                strMFAGCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerNote() As String
        'DangerNote
        Get
            DangerNote = strDangerNote
        End Get
        Set(ByVal Value As String)
            If strDangerNote <> Value Then
                strDangerNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProperShpName() As String
        'ProperShpName
        Get
            ProperShpName = strProperShpName
        End Get
        Set(ByVal Value As String)
            If strProperShpName <> Value Then
                strProperShpName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MarinePollute() As String
        'MarinePollute
        Get
            MarinePollute = strMarinePollute
        End Get
        Set(ByVal Value As String)
            If strMarinePollute <> Value Then
                strMarinePollute = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProperShpNameC() As String
        'ProperShpNameC
        Get
            ProperShpNameC = strProperShpNameC
        End Get
        Set(ByVal Value As String)
            If strProperShpNameC <> Value Then
                strProperShpNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackBinCode() As String
        'PackBinCode
        Get
            PackBinCode = strPackBinCode
        End Get
        Set(ByVal Value As String)
            If strPackBinCode <> Value Then
                strPackBinCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        'VessleNameC
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageC() As String
        'VoyageC
        Get
            VoyageC = strVoyageC
        End Get
        Set(ByVal Value As String)
            If strVoyageC <> Value Then
                strVoyageC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubsidiaryRisk() As String
        'SubsidiaryRisk
        Get
            SubsidiaryRisk = strSubsidiaryRisk
        End Get
        Set(ByVal Value As String)
            If strSubsidiaryRisk <> Value Then
                strSubsidiaryRisk = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadAddress() As String
        'LoadAddress
        Get
            LoadAddress = strLoadAddress
        End Get
        Set(ByVal Value As String)
            If strLoadAddress <> Value Then
                strLoadAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DgrShipper() As String
        'DgrShipper
        Get
            DgrShipper = strDgrShipper
        End Get
        Set(ByVal Value As String)
            If strDgrShipper <> Value Then
                strDgrShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DgrQuantity() As Integer
        'DgrQuantity
        Get
            DgrQuantity = lDgrQuantity
        End Get
        Set(ByVal Value As Integer)
            If lDgrQuantity <> Value Then
                lDgrQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DgrWeight() As Decimal
        'DgrWeight
        Get
            DgrWeight = cDgrWeight
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros, so setting 2.50 on a loaded 2.5 does not
            ' count as a change and the object stays LOADED.
            If cDgrWeight <> Value Then
                cDgrWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerDocIndex() As Integer
        'DangerDocIndex
        Get
            DangerDocIndex = lDangerDocIndex
        End Get
        Set(ByVal Value As Integer)
            If lDangerDocIndex <> Value Then
                lDangerDocIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        'OrderBillID
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        'HBillID
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '函数名称：LoadFromDB
        '功能描述：从数据库中装入指定编号的对象
        '调用参数：指定的编号
        '返回变量：成功时返回真实
        '          失败时返回假，并且strErrorMsg设置错误信息
        '修改日期：2002.3.18
     
		On Error GoTo ErrorHandler
		'是否指定了键值
		If lKey < 0 Then
			' A missing or negative argument falls back to the current key. If that is also
			' negative, such as -1 after ClearData, the function returns False without touching
			' the fields or the message.
			lKey = lOrderDangerID
		End If
		If lKey < 0 Then
			Exit Function
		End If
		Dim bRtnCode As Boolean
        bRtnCode = False
		'如果已经连接了数据库
		If G_objService.DB_IsConnect() Then
			' LoadDataFromDB overwrites the fields only when the row exists, and a missing row
			' jumps to ErrorHandler. On success the status is set to LOADED after the fields are
			' filled, so a later setter call moves it to CHANGED.
			If LoadDataFromDB(lKey) Then
				lOrderDangerID = lKey
				bRtnCode = True
			Else
				GoTo ErrorHandler
			End If
			'因为装入缺省设置，所以先设置状态量
            lObjStatus = SysConst.SysObjStatusConstants.LOADED_CONST
			
			LoadFromDB = bRtnCode
			Exit Function
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
ErrorHandler: 
		' Every failure path clears the object, so after a failed load the instance is NEW with
		' key -1 and empty fields rather than a mix of old and new values.
		ClearData()
		' When this is reached by GoTo instead of a runtime error, ErrorToString adds the text for
		' the current Err number to whatever message was set before the jump.
		strErrorMsg = strErrorMsg & ErrorToString
        LoadFromDB = False
	End Function
	
	''' <summary>
	''' Loads a row and turns it into an unsaved duplicate: with the key -1 and the status NEW, the
	''' next SaveToDB inserts a new row. For example, CopyFromDB(12) followed by SaveToDB leaves row
	''' 12 untouched, and the object then holds the new key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'函数名称：CopyFromDB
		'功能描述：从数据库中装入指定编号的对象，序号自动设置为空
		'调用参数：指定的编号
		'返回变量：成功时返回真实，并且序号=-1
		'          失败时返回假
		'其它说明：同一对象，不会反复Copy
		'修改日期：2002.3.18
		
		'是否指定了键值
		If lKey < 0 Then
			lKey = lOrderDangerID
		End If
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		'是否已经载入了，就不需要再次载入
		If lKey = lOrderDangerID And lObjStatus = SysConst.SysObjStatusConstants.LOADED_CONST Then
			' If the same row is already loaded and unchanged, the fields in memory are reused
			' without a query. A CHANGED object with the same key is reloaded instead, which
			' discards its unsaved edits.
			lOrderDangerID = -1
            lObjStatus = SysConst.SysObjStatusConstants.NEW_CONST
			CopyFromDB = True
			Exit Function
		End If
		
		' On failure LoadFromDB has already cleared the object and recorded the error, so only the
		' result is passed on.
		If LoadFromDB(lKey) Then
			'修改主键为-1
			lOrderDangerID = -1
			lObjStatus = SysConst.SysObjStatusConstants.NEW_CONST
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	''' <summary>
	''' Branches on the status alone, not on the key. A NEW object is inserted even if OrderDangerID
	''' holds a value, and a CHANGED object is updated by its current OrderDangerID.
	''' </summary>
	Public Function SaveToDB() As Boolean
		'函数名称：SaveToDB
		'功能描述：将当前对象保存到数据库中
		'返回变量：成功时返回真实
		'          对于新增加的数据，Id自动设置
		'          失败时返回假，并且strErrorMsg设置错误信息
		'修改日期：2005.7.23
		
		On Error GoTo ErrorHandler
		'如果已经连接了数据库
		If G_objService.DB_IsConnect() Then
			Dim strSQL As String
			Dim bResult As Boolean
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.NEW_CONST
					strSQL = GetInsertSQL()
					' The key column is absent from the INSERT, and the id returned by
					' DB_GetInsertID becomes the object's key. Zero or a negative value counts as
					' failure, which leaves that value in OrderDangerID and the status NEW.
					lOrderDangerID = G_objService.DB_GetInsertID(strSQL, False)
					If lOrderDangerID <= 0 Then
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandler
					Else
                        lObjStatus = SysConst.SysObjStatusConstants.LOADED_CONST
						bResult = True
					End If
				Case SysConst.SysObjStatusConstants.CHANGED_CONST  '如果只是修改过的
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.LOADED_CONST
						bResult = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandler
					End If
				Case SysConst.SysObjStatusConstants.LOADED_CONST   '如果已经保存过，则直接返回
					' An unchanged loaded object needs no statement and counts as saved.
					bResult = True
				' Any other status, including DELETED, is refused without touching the database.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHandler
			End Select
			SaveToDB = bResult
			Exit Function
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
ErrorHandler: 
		' Unlike LoadFromDB, a failed save keeps the field values and the status, so SaveToDB can
		' be called again once the cause is dealt with.
		strErrorMsg = strErrorMsg & ErrorToString
        SaveToDB = False
	End Function
	
	''' <summary>
	''' Reads the row before deleting, so a missing key fails with a message instead of running a
	''' DELETE. That read replaces the current fields with the stored ones.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		'函数名称：Delete
		'功能描述：删除指定编号的数据对象
		'调用参数：指定的编号
		'返回变量：成功时返回真实
		'失败时返回假，并且strErrorMsg设置错误信息
		
		On Error GoTo ErrorHandler
		'是否指定了键值
		If lKey < 0 Then
			lKey = lOrderDangerID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		'取回指定数据，用于保证数据的存在
		If LoadDataFromDB(lKey) = False Then
			strErrorMsg = "LoadDataFromDB错误!"
			Delete = False
			Exit Function
		End If
		' The key of the row just read becomes the object's key before the DELETE runs.
		lOrderDangerID = lKey
		Dim bResult As Boolean
		
		'如果已经连接了数据库，删除
		If G_objService.DB_IsConnect() Then
			'===============================================================================
			Dim strSQL As String = "Delete From SvcOrderDanger Where OrderDangerID= " & lKey
			'===============================================================================
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful DELETE the object is NEW, and ClearData below blanks every
                ' field and sets the key to -1. A SaveToDB afterwards would therefore insert a new
                ' row.
                lObjStatus = SysConst.SysObjStatusConstants.NEW_CONST
				bResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo ErrorHandler
			End If
			bResult = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		'清除本记录内容
		ClearData()
		Delete = bResult
		Exit Function
ErrorHandler: 
		' A failed delete does not clear the object, so it keeps the fields just read and the key
		' lKey.
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = False
	End Function
	
	''' <summary>
	''' Shared by LoadFromDB and Delete, it selects by OrderDangerID and copies the first returned
	''' row into the fields. It uses SB_MyTrim for text, DB_MyDate for the date and SB_MyVal for
	''' numbers.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		'函数名称：LoadDataFromDB
		'功能描述：从数据库中装入指定编号的数据
		'调用参数：指定的编号
		'返回变量：成功时返回真实
		'失败时返回假，并且strErrorMsg设置错误信息
		
		On Error GoTo ErrorHandler
		Dim rsData As Recordset
		Dim bResult As Boolean
		
		'在这里产生SQL
		'==================================================================
		rsData = G_objService.DB_ExecSelectSQL("Select * From SvcOrderDanger Where OrderDangerID= " & lKey, False)
		'==================================================================
		With rsData
            ' An empty result returns False after closing the recordset, with no message set and
            ' the fields unchanged.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If
			' The result becomes True only once a row is known to exist; an error while copying
			' the columns still ends in ErrorHandler with False.
			bResult = True
			strIMDGCode = G_objService.SB_MyTrim(.Fields("IMDGCode").Value)
			strClassCode = G_objService.SB_MyTrim(.Fields("ClassCode").Value)
			strUNCode = G_objService.SB_MyTrim(.Fields("UNCode").Value)
			strDeclareCode = G_objService.SB_MyTrim(.Fields("DeclareCode").Value)
			dtCustomDate = G_objService.DB_MyDate(.Fields("CustomDate").Value)
			strCustomPersonNo = G_objService.SB_MyTrim(.Fields("CustomPersonNo").Value)
			strCarrierAgentNo = G_objService.SB_MyTrim(.Fields("CarrierAgentNo").Value)
			strFlashPoint = G_objService.SB_MyTrim(.Fields("FlashPoint").Value)
			strPackage = G_objService.SB_MyTrim(.Fields("Package").Value)
			strEMS = G_objService.SB_MyTrim(.Fields("EMS").Value)
			strMFAGCode = G_objService.SB_MyTrim(.Fields("MFAGCode").Value)
			strDangerNote = G_objService.SB_MyTrim(.Fields("DangerNote").Value)
			strProperShpName = G_objService.SB_MyTrim(.Fields("ProperShpName").Value)
			strMarinePollute = G_objService.SB_MyTrim(.Fields("MarinePollute").Value)
			strProperShpNameC = G_objService.SB_MyTrim(.Fields("ProperShpNameC").Value)
			strPackBinCode = G_objService.SB_MyTrim(.Fields("PackBinCode").Value)
			strVessleNameC = G_objService.SB_MyTrim(.Fields("VessleNameC").Value)
			strVoyageC = G_objService.SB_MyTrim(.Fields("VoyageC").Value)
			strSubsidiaryRisk = G_objService.SB_MyTrim(.Fields("SubsidiaryRisk").Value)
			strLoadAddress = G_objService.SB_MyTrim(.Fields("LoadAddress").Value)
			strDgrShipper = G_objService.SB_MyTrim(.Fields("DgrShipper").Value)
			' SB_MyVal results are stored into the Integer and Decimal fields through the implicit
			' conversion that Option Strict Off allows.
			lDgrQuantity = G_objService.SB_MyVal(.Fields("DgrQuantity").Value)
			cDgrWeight = G_objService.SB_MyVal(.Fields("DgrWeight").Value)
			lDangerDocIndex = G_objService.SB_MyVal(.Fields("DangerDocIndex").Value)
			lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
			lHBillID = G_objService.SB_MyVal(.Fields("HBillID").Value)
			.Close()
		End With
		LoadDataFromDB = bResult
		Exit Function
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString
        LoadDataFromDB = False
		' The recordset is closed here only if it exists and is still open, since the error may
		' arise before the query returns or after Close.
		If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
	End Function
	
	''' <summary>
	''' Builds one UPDATE that rewrites all 26 data columns from the fields, whether or not each one
	''' changed, and targets the row by lOrderDangerID.
	''' </summary>
	Private Function GetUpdateSQL() As String
		'函数名称：GetUpdateSQL
		'功能描述：产生更新数据的SQL语句
		'调用参数：无
		'返回变量：SQL语句
		'修改日期：2005.7.23
		'=====================================================================================
		
		Dim strSQL As String
		strSQL = "Update SvcOrderDanger Set "
		' Text values pass through SB_FormatSQLString and are wrapped in single quotes. The date
		' is written as yyyy-MM-dd HH:mm:ss, so the cleared default becomes '1900-01-01 00:00:00'.
		strSQL = strSQL & "IMDGCode ='" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
		strSQL = strSQL & "ClassCode ='" & G_objService.SB_FormatSQLString(strClassCode) & "',"
		strSQL = strSQL & "UNCode ='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
		strSQL = strSQL & "DeclareCode ='" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
		strSQL = strSQL & "CustomDate ='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CustomPersonNo ='" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
		strSQL = strSQL & "CarrierAgentNo ='" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
		strSQL = strSQL & "FlashPoint ='" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
		strSQL = strSQL & "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
		strSQL = strSQL & "EMS ='" & G_objService.SB_FormatSQLString(strEMS) & "',"
		strSQL = strSQL & "MFAGCode ='" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
		strSQL = strSQL & "DangerNote ='" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
		strSQL = strSQL & "ProperShpName ='" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
		strSQL = strSQL & "MarinePollute ='" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
		strSQL = strSQL & "ProperShpNameC ='" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
		strSQL = strSQL & "PackBinCode ='" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
		strSQL = strSQL & "VessleNameC ='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
		strSQL = strSQL & "VoyageC ='" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
		strSQL = strSQL & "SubsidiaryRisk ='" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
		strSQL = strSQL & "LoadAddress ='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
		strSQL = strSQL & "DgrShipper ='" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
		' Numbers are appended unquoted in their string form. For example, a quantity of 3 and a
		' weight of 12.5 give DgrQuantity =3,DgrWeight =12.5,.
		strSQL = strSQL & "DgrQuantity =" & lDgrQuantity & ","
		strSQL = strSQL & "DgrWeight =" & cDgrWeight & ","
		strSQL = strSQL & "DangerDocIndex =" & lDangerDocIndex & ","
		strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
		' The last column has no trailing comma, so a column added after it needs a comma here.
		strSQL = strSQL & "HBillID =" & lHBillID & ""
		
		strSQL = strSQL & " Where OrderDangerID =" & lOrderDangerID
		GetUpdateSQL = strSQL
		'=====================================================================================
	End Function
	
	''' <summary>
	''' Lists 26 columns and then 26 values in the same order, leaving out OrderDangerID so the
	''' database supplies it. A new column must be added at the same position in both lists.
	''' </summary>
	Private Function GetInsertSQL() As String
		'函数名称：GetInsertSQL
		'功能描述：产生新增SQL语句
		'调用参数：无
		'返回变量：SQL语句
		'修改日期：2005.7.23
		'=====================================================================================
		Dim strSQL As String
		strSQL = "Insert Into SvcOrderDanger ("
		strSQL = strSQL & "IMDGCode,"
		strSQL = strSQL & "ClassCode,"
		strSQL = strSQL & "UNCode,"
		strSQL = strSQL & "DeclareCode,"
		strSQL = strSQL & "CustomDate,"
		strSQL = strSQL & "CustomPersonNo,"
		strSQL = strSQL & "CarrierAgentNo,"
		strSQL = strSQL & "FlashPoint,"
		strSQL = strSQL & "Package,"
		strSQL = strSQL & "EMS,"
		strSQL = strSQL & "MFAGCode,"
		strSQL = strSQL & "DangerNote,"
		strSQL = strSQL & "ProperShpName,"
		strSQL = strSQL & "MarinePollute,"
		strSQL = strSQL & "ProperShpNameC,"
		strSQL = strSQL & "PackBinCode,"
		strSQL = strSQL & "VessleNameC,"
		strSQL = strSQL & "VoyageC,"
		strSQL = strSQL & "SubsidiaryRisk,"
		strSQL = strSQL & "LoadAddress,"
		strSQL = strSQL & "DgrShipper,"
		strSQL = strSQL & "DgrQuantity,"
		strSQL = strSQL & "DgrWeight,"
		strSQL = strSQL & "DangerDocIndex,"
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "HBillID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
		' The date uses the same format as GetUpdateSQL, so an unset date is inserted as
		' 1900-01-01 00:00:00.
		strSQL = strSQL & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMS) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
		' Unset numeric fields go in as their ClearData defaults: -1, or 0 for the weight.
		strSQL = strSQL & lDgrQuantity & ","
		strSQL = strSQL & cDgrWeight & ","
		strSQL = strSQL & lDangerDocIndex & ","
		strSQL = strSQL & lOrderBillID & ","
		strSQL = strSQL & lHBillID & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
		'=====================================================================================
	End Function
	
	''' <summary>
	''' Resets the object to an unsaved blank record: status NEW, key -1, empty strings, numbers -1
	''' and weight 0, so the next SaveToDB inserts. It runs from the constructor, after a successful
	''' Delete and on every LoadFromDB failure.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		'函数名称：ClearData
		'功能描述：将当前对象初始化
		'修改日期：                1999.3.18
		
        lObjStatus = SysConst.SysObjStatusConstants.NEW_CONST
        lOrderDangerID = -1   '序号
        strIMDGCode = ""   'IMDGCode
        strClassCode = ""   'ClassCode
        strUNCode = ""   'UNCode
        strDeclareCode = ""   'DeclareCode
        ' The text becomes a Date through implicit conversion under Option Strict Off, giving
        ' midnight on that day.
        dtCustomDate = "1900-01-01"   'CustomDate
        strCustomPersonNo = ""   'CustomPersonNo
        strCarrierAgentNo = ""   'CarrierAgentNo
        strFlashPoint = ""   'FlashPoint
        strPackage = ""   'Package
        strEMS = ""   'EMS
        strMFAGCode = ""   'MFAGCode
        strDangerNote = ""   'DangerNote
        strProperShpName = ""   'ProperShpName
        strMarinePollute = ""   'MarinePollute
        strProperShpNameC = ""   'ProperShpNameC
        strPackBinCode = ""   'PackBinCode
        strVessleNameC = ""   'VessleNameC
        strVoyageC = ""   'VoyageC
        strSubsidiaryRisk = ""   'SubsidiaryRisk
        strLoadAddress = ""   'LoadAddress
        strDgrShipper = ""   'DgrShipper
        lDgrQuantity = -1   'DgrQuantity
        ' Assigning Nothing to a Decimal yields 0, so DgrWeight is the one numeric field that does
        ' not default to -1.
        cDgrWeight = Nothing   'DgrWeight
        lDangerDocIndex = -1   'DangerDocIndex
        lOrderBillID = -1   'OrderBillID
        lHBillID = -1   'HBillID
		
	End Sub
	
	''' <summary>
	''' The constructor's only step. It delegates to ClearData, so a new instance and a cleared one
	''' start from identical values.
	''' </summary>
	Private Sub SetDefaultNew()
		'函数名称：SetDefaultNew()
		'功能描述：设置缺省的新数据
		'修改日期：          2002.3.22
		ClearData()
	End Sub
	
	''' <summary>
	''' Only LOADED moves to CHANGED. NEW stays NEW, so an edited unsaved object is still inserted,
	''' CHANGED stays CHANGED, and DELETED stays DELETED, so SaveToDB keeps refusing it.
	''' </summary>
	Private Sub ChangeObjStatus()
		'函数名称：ChangeObjStatus()
		'功能描述：设置是否修改过
		Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NEW_CONST   '如果已经是新增加的，就不需要再改变了
			Case SysConst.SysObjStatusConstants.CHANGED_CONST  '如果只是修改过的
            Case SysConst.SysObjStatusConstants.LOADED_CONST '如果已经保存过，则修改放置为已修改
                lObjStatus = SysConst.SysObjStatusConstants.CHANGED_CONST
			Case SysConst.SysObjStatusConstants.DELETED_CONST   '如果已经删除
		End Select
	End Sub

End Class
