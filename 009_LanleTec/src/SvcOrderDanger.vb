' Keeps one row of the SvcOrderDanger table in memory, with one private field and one property per
' column, and moves it to and from the database through the service handed in by SetService. A
' status value drives persistence: the constructor and ClearData start at NEW with key -1, a
' successful LoadFromDB or save sets READ, and most property setters move READ to CHANGED through
' ChangeObjStatus. SaveToDB then picks an INSERT for NEW, an UPDATE for CHANGED and no database
' work for READ, building the statement with GetInsertSQL or GetUpdateSQL. CopyFromDB and Delete
' both go through LoadFromDB, so SetService has to be called before any of these methods.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class SvcOrderDanger
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Current persistence state. SaveToDB reads it to choose between insert, update and doing
    ''' nothing; the load, save, copy, delete and clear methods, ChangeObjStatus and the ObjStatus
    ''' setter all change it.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only failing SaveToDB and Delete calls fill this, and nothing resets it, so after a
    ''' successful call it can still hold the message from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String '错误信息

	''' <summary>
	''' Primary key of the row. The value -1 means no database row and is set by ClearData and
	''' CopyFromDB; an insert in SaveToDB replaces it with the ID that DB_GetInsertID returns.
	''' </summary>
	Private lOrderDangerID as Integer
	Private strIMDGCode as String
	Private strClassCode as String
	Private strUNCode as String
	Private strDeclareCode as String
	Private dtCustomDate as Date
	Private strCustomPersonNo as String
	Private strCarrierAgentNo as String
	Private strFlashPoint as String
	Private strPackage as String
	Private strEMS as String
	Private strMFAGCode as String
	Private strDangerNote as String
	Private strProperShpName as String
	''' <summary>
	''' Holds an Integer despite its prefix, and like the other numeric fields it is written into
	''' SQL without quotes.
	''' </summary>
	Private strMarinePollute as Integer
	Private strProperShpNameC as String
	Private strPackBinCode as String
	Private strVessleNameC as String
	Private strVoyageC as String
	Private strSubsidiaryRisk as String
	Private strLoadAddress as String
	Private strDgrShipper as String
	Private lDgrQuantity as Integer
	Private cDgrWeight as Decimal
	Private lDangerDocIndex as Integer
	Private lOrderBillID as Integer
	Private lHBillID as Integer
	

    ''' <summary>
    ''' Every instance starts through ClearData, so a fresh object has key -1, status NEW and empty
    ''' or zero field values.
    ''' </summary>
    Public Sub New()
        '错误变量初始化
        '设置类的缺省值
        SetDefaultNew()

    End Sub   'New

    ''' <summary>
    ''' Attaches the database service that every load, save and delete method uses. When the service
    ''' reports no connection, the method returns False and does not replace the service the object
    ''' already holds.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        '设置类的数据库连接服务

        '检查该目标类的数据库接口服务,如未连接则返回False
        If Not objSvc.DB_IsConnect Then
            Return False
        End If
        G_objService = objSvc
        Return True

    End Function

    '对象状态属性
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysConst.SysObjStatusConstants)
            ' The setter only stores the value. Unlike ChangeObjStatus it allows any transition,
            ' so a caller can force DROP, for example, after which SaveToDB fails with a state
            ' error.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    '类错误信息
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property


    '其它属性
	Public Property OrderDangerID() As Integer
		Get
			Return lOrderDangerID 
		End Get
		Set(ByVal lValue As Integer)
			' Unlike the other setters, assigning the key does not call ChangeObjStatus and leaves
			' the status alone. LoadFromDB, CopyFromDB and Delete use this value as their default
			' key, and GetUpdateSQL uses it in its WHERE clause.
			lOrderDangerID  = lValue
		End Set
	End Property
		
	''' <summary>
	''' Every setter below follows this pattern: it stores the value and marks the object only when
	''' the value differs. Assigning an equal value to a loaded object therefore keeps it READ, and
	''' a later SaveToDB does nothing.
	''' </summary>
	Public Property IMDGCode() As String
		Get
			Return strIMDGCode 
		End Get
		Set(ByVal strValue As String)
			If strIMDGCode <> strValue Then
				strIMDGCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property ClassCode() As String
		Get
			Return strClassCode 
		End Get
		Set(ByVal strValue As String)
			If strClassCode <> strValue Then
				strClassCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property UNCode() As String
		Get
			Return strUNCode 
		End Get
		Set(ByVal strValue As String)
			If strUNCode <> strValue Then
				strUNCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DeclareCode() As String
		Get
			Return strDeclareCode 
		End Get
		Set(ByVal strValue As String)
			If strDeclareCode <> strValue Then
				strDeclareCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	''' <summary>
	''' GetInsertSQL and GetUpdateSQL format this value as yyyy-MM-dd HH:mm:ss, so the 1900-01-01
	''' default from ClearData is saved as 1900-01-01 00:00:00.
	''' </summary>
	Public Property CustomDate() As Date
		Get
			Return dtCustomDate 
		End Get
		Set(ByVal strValue As Date)
			If dtCustomDate <> strValue Then
				dtCustomDate = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property CustomPersonNo() As String
		Get
			Return strCustomPersonNo 
		End Get
		Set(ByVal strValue As String)
			If strCustomPersonNo <> strValue Then
				strCustomPersonNo = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property CarrierAgentNo() As String
		Get
			Return strCarrierAgentNo 
		End Get
		Set(ByVal strValue As String)
			If strCarrierAgentNo <> strValue Then
				strCarrierAgentNo = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property FlashPoint() As String
		Get
			Return strFlashPoint 
		End Get
		Set(ByVal strValue As String)
			If strFlashPoint <> strValue Then
				strFlashPoint = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property Package() As String
		Get
			Return strPackage 
		End Get
		Set(ByVal strValue As String)
			If strPackage <> strValue Then
				strPackage = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property EMS() As String
		Get
			Return strEMS 
		End Get
		Set(ByVal strValue As String)
			If strEMS <> strValue Then
				strEMS = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property MFAGCode() As String
		Get
			Return strMFAGCode 
		End Get
		Set(ByVal strValue As String)
			If strMFAGCode <> strValue Then
				strMFAGCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DangerNote() As String
		Get
			Return strDangerNote 
		End Get
		Set(ByVal strValue As String)
			If strDangerNote <> strValue Then
				strDangerNote = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property ProperShpName() As String
		Get
			Return strProperShpName 
		End Get
		Set(ByVal strValue As String)
			If strProperShpName <> strValue Then
				strProperShpName = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property MarinePollute() As Integer
		Get
			Return strMarinePollute 
		End Get
		Set(ByVal strValue As Integer)
			If strMarinePollute <> strValue Then
				strMarinePollute = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property ProperShpNameC() As String
		Get
			Return strProperShpNameC 
		End Get
		Set(ByVal strValue As String)
			If strProperShpNameC <> strValue Then
				strProperShpNameC = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property PackBinCode() As String
		Get
			Return strPackBinCode 
		End Get
		Set(ByVal strValue As String)
			If strPackBinCode <> strValue Then
				strPackBinCode = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property VessleNameC() As String
		Get
			Return strVessleNameC 
		End Get
		Set(ByVal strValue As String)
			If strVessleNameC <> strValue Then
				strVessleNameC = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property VoyageC() As String
		Get
			Return strVoyageC 
		End Get
		Set(ByVal strValue As String)
			If strVoyageC <> strValue Then
				strVoyageC = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property SubsidiaryRisk() As String
		Get
			Return strSubsidiaryRisk 
		End Get
		Set(ByVal strValue As String)
			If strSubsidiaryRisk <> strValue Then
				strSubsidiaryRisk = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property LoadAddress() As String
		Get
			Return strLoadAddress 
		End Get
		Set(ByVal strValue As String)
			If strLoadAddress <> strValue Then
				strLoadAddress = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DgrShipper() As String
		Get
			Return strDgrShipper 
		End Get
		Set(ByVal strValue As String)
			If strDgrShipper <> strValue Then
				strDgrShipper = strValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DgrQuantity() As Integer
		Get
			Return lDgrQuantity 
		End Get
		Set(ByVal lValue As Integer)
			If lDgrQuantity <> lValue Then
				lDgrQuantity = lValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DgrWeight() As Decimal
		Get
			Return cDgrWeight 
		End Get
		Set(ByVal lValue As Decimal)
			If cDgrWeight <> lValue Then
				cDgrWeight = lValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property DangerDocIndex() As Integer
		Get
			Return lDangerDocIndex 
		End Get
		Set(ByVal lValue As Integer)
			If lDangerDocIndex <> lValue Then
				lDangerDocIndex = lValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property OrderBillID() As Integer
		Get
			Return lOrderBillID 
		End Get
		Set(ByVal lValue As Integer)
			If lOrderBillID <> lValue Then
				lOrderBillID = lValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		
	Public Property HBillID() As Integer
		Get
			Return lHBillID 
		End Get
		Set(ByVal lValue As Integer)
			If lHBillID <> lValue Then
				lHBillID = lValue
				ChangeObjStatus()
			End If
		End Set
	End Property
		

    '对象操作方法
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '按照关键字lKey从数据库载入收费项目
        '如lkey未设置,则启用默认关键字数据value项
        If lKey < 0 Then
            ' With the default argument of -1, the key falls back to the current ID. On a new
            ' object that is still -1, so the next check returns False with no database call. A
            ' key of 0 passes the check and is queried.
            lKey = lOrderDangerID
        End If
        If lKey < 0 Then
            Return False
        End If

		' LoadDataFromDB overwrites fields one by one and can fail part way. Calling ClearData on
		' failure stops a half-filled record from being left behind, but it also drops the current
		' key and any unsaved edits.
		If LoadDataFromDB(lKey) Then
			'按照关键字装入资料成功
			'根据装入结果调整对象状态
			lOrderDangerID  = lKey
			' After a successful load the status is READ, so a SaveToDB straight after a load
			' does nothing unless a property was set.
			lObjStatus = SysConst.SysObjStatusConstants.STATUS_READ
			Return True
		Else 
			'按照关键字装入数据出现错误
			'清空所有数值
			ClearData()
			Return False
		End If

    End Function

    ''' <summary>
    ''' Loads a record as a template for a new one. After the load the key is reset to -1 and the
    ''' status to NEW, so the next SaveToDB inserts a separate row with the same column values. For
    ''' example, CopyFromDB(12) followed by SaveToDB writes a new row and sets OrderDangerID to the
    ''' ID the insert returns.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '(复制方式)按照关键字lKey从数据库载入收费项目
        '如lkey未设置,则启用默认关键字数据value项
        If lKey < 0 Then
            lKey = lOrderDangerID
        End If
        If lKey < 0 Then
            Return False
        End If

        '正常键值装入操作
        If lKey = lOrderDangerID And lObjStatus = SysConst.SysObjStatusConstants.STATUS_READ Then
            '若装载键值与当前值相同,且已经装载过,并未处于修改状态时才不进行数据库操作
            lOrderDangerID  = -1
            lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
            ' This path skips the reload; like the load path it drops the key, and SaveToDB sets
            ' the new insert ID, so the copy becomes a new row. READ is set by a successful
            ' LoadFromDB or SaveToDB, so this path applies only after a load or a save.
            Return True
        ElseIf LoadFromDB(lKey) Then
            '从数据库装入对象成功,最后设置对象状态
            lOrderDangerID  = -1
            lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
            Return True
        Else
            ' A failing LoadFromDB has already called ClearData, so the object is now empty with
            ' status NEW instead of keeping its earlier values.
            Return False
        End If

    End Function

    ''' <summary>
    ''' The outcome depends only on the status, not on whether the fields differ from the stored
    ''' row. Any exception raised by the service is caught, and its message is put into
    ''' ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String = String.Empty
        Try
            '按照不同的对象状态进行相关的操作
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.STATUS_NEW
                    '生成插入记录的SQL语句
                    strSQL = GetInsertSQL()
                    ' The new key comes from the insert call itself, and only a value above 0
                    ' counts as success. Otherwise the returned value stays in the ID and the
                    ' status stays NEW, so a retry issues another INSERT. For example, a return of
                    ' 57 sets OrderDangerID to 57 and the status to READ, so later edits lead to
                    ' an UPDATE of row 57.
                    lOrderDangerID = G_objService.DB_GetInsertID(strSQL, False)

                    If lOrderDangerID > 0 Then
                        '新增对象存盘成功,修改对象状态
                        lObjStatus = SysConst.SysObjStatusConstants.STATUS_READ
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysConst.SysObjStatusConstants.STATUS_CHANGED
                    '生成更新记录的数据库存储语句
                    strSQL = GetUpdateSQL()

                    ' The UPDATE targets the current OrderDangerID and writes every column, not
                    ' only the ones that were changed.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.STATUS_READ
                        Return True

                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                ' READ means the object was loaded or saved and no differing value has been
                ' assigned since, so nothing is sent.
                Case SysConst.SysObjStatusConstants.STATUS_READ
                    '数据对象未发生改变,直接返回存盘成功
                    Return True

                ' This branch covers DROP, which this class assigns only through the ObjStatus
                ' setter and which ChangeObjStatus never leaves.
                Case Else
                    '错误状态,返回错误结果
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes by key, using the current ID when no key is passed. A negative key fails with a
    ''' message before any database access.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '按照关键字删除对象在数据库中的记录
        '如不输入lKey值则默认使用OrderDangerID值
        Dim strSQL As String = String.Empty
        If lKey < 0 Then
            lKey = lOrderDangerID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The record is loaded into a second object first to confirm the key exists, so the
        ' current field values stay. A failed load returns False without touching the database or
        ' clearing the object.
        Dim objChk As New SvcOrderDanger
        objChk.SetService(G_objService)
        If objChk.LoadFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so it goes into the statement as a plain number, for example
        ' OrderDangerID= 12.
        strSQL = "Delete From SvcOrderDanger " & _
                     "Where OrderDangerID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData resets every field and sets the ID to -1 and the status to NEW, so
                ' after deleting its own row the object behaves as a fresh record.
                If lKey = lOrderDangerID Then
                    lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
                    ClearData()
                End If
                ' When lKey belonged to another row, this object keeps its values and status.
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the row with SELECT * and copies the columns by name into the fields. Only the first
    ''' returned row is used. It sets neither the key nor the status; LoadFromDB sets both
    ''' afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '按照关键字从数据库读取记录并装入类的属性数值
        Try
            'GET FROM DB					
			Dim dt As DataTable
            dt = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderDanger Where OrderDangerID= " & lKey, False)
            ' A missing table and an empty result both mean the key was not found, and both return
            ' False without writing a debug entry.
            If dt Is Nothing Then Return False
            If dt.Rows.Count = 0 Then Return False
            '按照关键字从数据库装入类的属性数值
			strIMDGCode = G_objService.SB_MyTrim(dt.Rows(0).Item("IMDGCode"))
			strClassCode = G_objService.SB_MyTrim(dt.Rows(0).Item("ClassCode"))
			strUNCode = G_objService.SB_MyTrim(dt.Rows(0).Item("UNCode"))
			strDeclareCode = G_objService.SB_MyTrim(dt.Rows(0).Item("DeclareCode"))
			dtCustomDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomDate"))
			strCustomPersonNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomPersonNo"))
			strCarrierAgentNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CarrierAgentNo"))
			strFlashPoint = G_objService.SB_MyTrim(dt.Rows(0).Item("FlashPoint"))
			strPackage = G_objService.SB_MyTrim(dt.Rows(0).Item("Package"))
			strEMS = G_objService.SB_MyTrim(dt.Rows(0).Item("EMS"))
			strMFAGCode = G_objService.SB_MyTrim(dt.Rows(0).Item("MFAGCode"))
			strDangerNote = G_objService.SB_MyTrim(dt.Rows(0).Item("DangerNote"))
			strProperShpName = G_objService.SB_MyTrim(dt.Rows(0).Item("ProperShpName"))
			strMarinePollute = G_objService.SB_MyVal(dt.Rows(0).Item("MarinePollute"))
			strProperShpNameC = G_objService.SB_MyTrim(dt.Rows(0).Item("ProperShpNameC"))
			strPackBinCode = G_objService.SB_MyTrim(dt.Rows(0).Item("PackBinCode"))
			strVessleNameC = G_objService.SB_MyTrim(dt.Rows(0).Item("VessleNameC"))
			strVoyageC = G_objService.SB_MyTrim(dt.Rows(0).Item("VoyageC"))
			strSubsidiaryRisk = G_objService.SB_MyTrim(dt.Rows(0).Item("SubsidiaryRisk"))
			strLoadAddress = G_objService.SB_MyTrim(dt.Rows(0).Item("LoadAddress"))
			strDgrShipper = G_objService.SB_MyTrim(dt.Rows(0).Item("DgrShipper"))
			lDgrQuantity = G_objService.SB_MyVal(dt.Rows(0).Item("DgrQuantity"))
			cDgrWeight = G_objService.SB_MyVal(dt.Rows(0).Item("DgrWeight"))
			lDangerDocIndex = G_objService.SB_MyVal(dt.Rows(0).Item("DangerDocIndex"))
			lOrderBillID = G_objService.SB_MyVal(dt.Rows(0).Item("OrderBillID"))
			lHBillID = G_objService.SB_MyVal(dt.Rows(0).Item("HBillID"))

            Return True
        Catch ex As Exception
            '使用G_objService.Sys_WriteDebug保存调试信息方便排错
            G_objService.Sys_WriteDebug("SvcOrderDanger.LoadDataFromDB", ex.Message)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a single UPDATE that writes all 26 data columns from the fields, keyed on the current
    ''' OrderDangerID. Strings are quoted after SB_FormatSQLString, while numbers and the formatted
    ''' date are written inline. SaveToDB calls it only in the CHANGED state.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        '获取存储更新数据的SQL语句
        '(排除SQL注入式攻击:)字符串中的单引号成对出现,加入转义符处理
        Dim strSQL As String = "Update SvcOrderDanger Set "
        strSQL += "IMDGCode ='" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL += "ClassCode ='" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSQL += "UNCode ='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL += "DeclareCode ='" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        strSQL += "CustomDate ='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "CustomPersonNo ='" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSQL += "CarrierAgentNo ='" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSQL += "FlashPoint ='" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL += "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL += "EMS ='" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL += "MFAGCode ='" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSQL += "DangerNote ='" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSQL += "ProperShpName ='" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        ' Numeric fields are concatenated without quotes, so their text form goes straight into
        ' the statement. For example, a DgrQuantity of 5 becomes DgrQuantity =5.
        strSQL += "MarinePollute =" & strMarinePollute & ","
        strSQL += "ProperShpNameC ='" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSQL += "PackBinCode ='" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSQL += "VessleNameC ='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL += "VoyageC ='" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSQL += "SubsidiaryRisk ='" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL += "LoadAddress ='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL += "DgrShipper ='" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        strSQL += "DgrQuantity =" & lDgrQuantity & ","
        strSQL += "DgrWeight =" & cDgrWeight & ","
        strSQL += "DangerDocIndex =" & lDangerDocIndex & ","
        strSQL += "OrderBillID =" & lOrderBillID & ","
        ' The last column has no trailing comma. When adding a column, keep a comma after every
        ' entry except the final one, both here and in GetInsertSQL.
        strSQL += "HBillID =" & lHBillID & ""

        ' On a NEW object the key is -1, so this WHERE clause matches no row.
        strSQL += " Where OrderDangerID =" & lOrderDangerID
        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT for the same 26 columns. OrderDangerID is not in the statement; SaveToDB
    ''' takes the key from what DB_GetInsertID returns. The column list and the value list are
    ''' matched only by position, so a new column must be added at the same place in both.
    ''' </summary>
    Public Function GetInsertSQL() As String
        '获取插入记录的SQL语句
        '(排除SQL注入式攻击:)字符串中的单引号成对出现,加入转义符处理
        Dim strSQL As String = "Insert Into SvcOrderDanger ("
        strSQL += "IMDGCode,"
        strSQL += "ClassCode,"
        strSQL += "UNCode,"
        strSQL += "DeclareCode,"
        strSQL += "CustomDate,"
        strSQL += "CustomPersonNo,"
        strSQL += "CarrierAgentNo,"
        strSQL += "FlashPoint,"
        strSQL += "Package,"
        strSQL += "EMS,"
        strSQL += "MFAGCode,"
        strSQL += "DangerNote,"
        strSQL += "ProperShpName,"
        strSQL += "MarinePollute,"
        strSQL += "ProperShpNameC,"
        strSQL += "PackBinCode,"
        strSQL += "VessleNameC,"
        strSQL += "VoyageC,"
        strSQL += "SubsidiaryRisk,"
        strSQL += "LoadAddress,"
        strSQL += "DgrShipper,"
        strSQL += "DgrQuantity,"
        strSQL += "DgrWeight,"
        strSQL += "DangerDocIndex,"
        strSQL += "OrderBillID,"
        strSQL += "HBillID"

        ' The values below must follow the same order as the column names above; a shift would
        ' store each value in its neighbour's column.
        strSQL += ") Values("
        strSQL += "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        strSQL += "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSQL += "" & strMarinePollute & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        strSQL += "" & lDgrQuantity & ","
        strSQL += "" & cDgrWeight & ","
        strSQL += "" & lDangerDocIndex & ","
        strSQL += "" & lOrderBillID & ","
        strSQL += "" & lHBillID & ""

        strSQL += ")"
        Return strSQL

    End Function

    ''' <summary>
    ''' Resets the object to a new one: key -1, status NEW, empty strings, numbers 0, OrderBillID
    ''' and HBillID -1, and the date set from the string "1900-01-01", a conversion that Option
    ''' Strict Off allows. It leaves ErrorMessage and the attached service unchanged.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除数值,关键字默认值设定为-1
        lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
		lOrderDangerID  = -1
		strIMDGCode = ""
		strClassCode = ""
		strUNCode = ""
		strDeclareCode = ""
		dtCustomDate = "1900-01-01"
		strCustomPersonNo = ""
		strCarrierAgentNo = ""
		strFlashPoint = ""
		strPackage = ""
		strEMS = ""
		strMFAGCode = ""
		strDangerNote = ""
		strProperShpName = ""
		strMarinePollute = 0  '整数
		strProperShpNameC = ""
		strPackBinCode = ""
		strVessleNameC = ""
		strVoyageC = ""
		strSubsidiaryRisk = ""
		strLoadAddress = ""
		strDgrShipper = ""
		lDgrQuantity = 0  '整数
		cDgrWeight = 0  '数值
		lDangerDocIndex = 0  '整数
		lOrderBillID = -1  '整数
		lHBillID = -1  '整数
    End Sub

    ''' <summary>
    ''' Only the constructor calls this, and all it does is run ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only READ moves to CHANGED. NEW stays NEW, so edits to an unsaved object still end in an
    ''' INSERT. CHANGED stays as it is, and DROP is left untouched, so edits cannot bring a dropped
    ''' object back to a savable state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '当对象属性发生变化时调用该函数修改对象状态
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.STATUS_NEW
                '如果对象原状态是新增则不进行状态的变化

            Case SysConst.SysObjStatusConstants.STATUS_READ
                lObjStatus = SysConst.SysObjStatusConstants.STATUS_CHANGED

            Case SysConst.SysObjStatusConstants.STATUS_CHANGED
                '对象已处于修改状态,不再变化

            Case SysConst.SysObjStatusConstants.STATUS_DROP
                '不能再对该对象进行修改

        End Select

    End Sub

End Class   'SvcOrderDanger
