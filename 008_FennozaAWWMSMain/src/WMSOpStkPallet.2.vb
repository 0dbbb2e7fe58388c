' Maps one row of the WMSOpStkPallet table to an object and keeps a status that decides how the
' row is written back. LoadFromDB fills the fields through LoadDataFromDB and marks the object
' Normal. Each property setter that sees a changed value moves Normal to Dirty via
' ChangeObjStatus. SaveToDB then issues an INSERT for New, an UPDATE for Dirty and nothing for
' Normal, while CopyFromDB and ClearData return the object to New so the next save inserts a fresh
' row. SetService must supply a connected service first, and MakeStkPallet uses a second instance
' to write one daily pallet-count row per customer, warehouse and location class.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Public Class WMSOpStkPallet
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' Drives SaveToDB: New inserts, Dirty updates, Normal skips, and any other value, such as
	''' Deleted, makes the save fail.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.Sys_ObjStatusNew
	
	''' <summary>
	''' Failure texts are appended to this field and it is never reset in this class, so
	''' ErrorMessage can hold messages from several earlier failures.
	''' </summary>
	Private strErrorMsg As String = ""
	'------------------------------------------------------------------------------------
	
	'Property-Variables
	
	
	Private lStkPalletID As Integer
	Private lPalletID As Integer
	Private strLocationNo As String
	Private cPalletStkCount As Decimal
	Private cPalletInCount As Decimal
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtBizDate As Date
	Private lPalletDtlID As Integer
	Private strCargoNo As String
	Private strCustomerNo As String
	Private lStkPalletType As Integer
	Private strStkPalletNote As String
	Private strWareHouseNo As String
	Private lLocationStatus As Integer
	
	''' <summary>
	''' ClearData runs here, so a new object starts with status New, StkPalletID -1 and the other
	''' defaults set there.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the service only when it reports a live connection; on False G_objService is left as
	''' it was, and every load, save and delete in this class reads that field.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
			
		End If
	End Function
	
	'------------------------------------------------------------------------------------
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Assigning here bypasses ChangeObjStatus, so any status can be forced; MakeStkPallet
			' relies on this to turn a saved Normal object back into New.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property StkPalletID() As Integer
		Get
			' Unlike the other setters, changing StkPalletID does not mark the object Dirty, and
			' GetUpdateSQL uses this value as the WHERE key.
			StkPalletID = lStkPalletID
		End Get
		Set(ByVal Value As Integer)
			'NOTE: PRIMARY KEY OR INDEX .CAN'T CHANGE
			lStkPalletID = Value
		End Set
	End Property 'StkPalletID
	
	
	Public Property PalletID() As Integer
		Get
			PalletID = lPalletID
		End Get
		
		Set(ByVal Value As Integer)
			' Every setter below follows this pattern: only a real change calls ChangeObjStatus,
			' so setting the same value on a Normal object leaves it Normal and SaveToDB then does
			' nothing.
			If lPalletID <> Value Then
				lPalletID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'PalletID
	
	
	Public Property LocationNo() As String
		Get
			LocationNo = strLocationNo
		End Get
		
		Set(ByVal Value As String)
			If strLocationNo <> Value Then
				strLocationNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'LocationNo
	
	
    Public Property PalletStkCount() As Decimal
		Get
			PalletStkCount = cPalletStkCount
		End Get
		
		Set(ByVal Value As Decimal)
			If cPalletStkCount <> Value Then
				cPalletStkCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'PalletStkCount
	
	
    Public Property PalletInCount() As Decimal
		Get
			PalletInCount = cPalletInCount
		End Get
		
		Set(ByVal Value As Decimal)
			If cPalletInCount <> Value Then
				cPalletInCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'PalletInCount
	
	
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		
		Set(ByVal Value As Date)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'MakingDate
	
	
	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'MakingPersonNo
	
	
	Public Property BizDate() As Date
		Get
			BizDate = dtBizDate
		End Get
		
		Set(ByVal Value As Date)
			If dtBizDate <> Value Then
				dtBizDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'BizDate
	
	
	Public Property PalletDtlID() As Integer
		Get
			PalletDtlID = lPalletDtlID
		End Get
		
		Set(ByVal Value As Integer)
			If lPalletDtlID <> Value Then
				lPalletDtlID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property 'PalletDtlID
	
	'------------------------------------------------------------------------------------
	Public Property CargoNo() As String
		Get
			CargoNo = strCargoNo
		End Get
		Set(ByVal Value As String)
			If strCargoNo <> Value Then
				strCargoNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property CustomerNo() As String
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(ByVal Value As String)
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property StkPalletType() As Integer
		Get
			StkPalletType = lStkPalletType
		End Get
		Set(ByVal Value As Integer)
			If lStkPalletType <> Value Then
				lStkPalletType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property StkPalletNote() As String
		Get
			StkPalletNote = strStkPalletNote
		End Get
		Set(ByVal Value As String)
			If strStkPalletNote <> Value Then
				strStkPalletNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property WareHouseNo() As String
		Get
			WareHouseNo = strWareHouseNo
		End Get
		Set(ByVal Value As String)
			If strWareHouseNo <> Value Then
				strWareHouseNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Property LocationStatus() As Integer
		Get
			LocationStatus = lLocationStatus
		End Get
		Set(ByVal Value As Integer)
			If lLocationStatus <> Value Then
				lLocationStatus = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'------------------------------------------------------------------------------------
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		' An omitted key falls back to the current StkPalletID; on a fresh object that is -1, so
		' LoadFromDB() returns False without touching the database.
		If lKey < 0 Then lKey = lStkPalletID
		If lKey < 0 Then Return False
		
		LoadFromDB = False
		
		' A missing row and a lost connection both jump to L1, which clears every field and resets
		' status to New, so a failed load never leaves data from a previously loaded row.
		If G_objService.DB_IsConnect Then
			If Not LoadDataFromDB((lKey)) Then GoTo L1
			lStkPalletID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' The fields were written without the setters, so the object is marked Normal here to
		' state that it now matches the stored row.
		lObjStatus = SysObjStatusConstants.Sys_ObjStatusNormal
		Exit Function
L1: 
		Call ClearData()
		' ErrorToString() adds the text of the current runtime error to any message set above.
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	'------------------------------------------------------------------------------------
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lStkPalletID
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf (lKey = lStkPalletID) And (lObjStatus = SysObjStatusConstants.Sys_ObjStatusNormal) Then 
			lStkPalletID = -1
			lObjStatus = SysObjStatusConstants.Sys_ObjStatusNew
			CopyFromDB = True
		ElseIf LoadFromDB((lKey)) Then 
			lStkPalletID = -1
			lObjStatus = SysObjStatusConstants.Sys_ObjStatusNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	'------------------------------------------------------------------------------------
	Public Function SaveToDB() As Boolean
		On Error GoTo L2
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			' The UPDATE branch is keyed on StkPalletID, so a Dirty object must have been loaded
			' or inserted before it is saved.
			Select Case lObjStatus
				Case SysObjStatusConstants.Sys_ObjStatusNew
					strSQL = GetInsertSQL()
					' The insert omits StkPalletID and the value returned by DB_GetInsertID
					' becomes the key; only a positive value counts as success, and on failure
					' that non-positive value stays in StkPalletID with status still New.
					lStkPalletID = G_objService.DB_GetInsertID((strSQL), False)
					If lStkPalletID > 0 Then
						lObjStatus = SysObjStatusConstants.Sys_ObjStatusNormal
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.Sys_ObjStatusDirty
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.Sys_ObjStatusNormal
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.Sys_ObjStatusNormal
					SaveToDB = True
				' Deleted or any other status is rejected with an error message and False.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
		
		Exit Function
L2: 
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	
	'------------------------------------------------------------------------------------
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		Dim strSQL As String
		
		' Without an argument the object's own row is deleted; an explicit lKey deletes that row
		' instead, but this object's fields are still cleared afterwards.
		If lKey < 0 Then lKey = lStkPalletID
		
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
			Delete = False
			Exit Function
		Else
			Delete = False
			
			If G_objService.DB_IsConnect Then
				strSQL = "Delete From WMSOpStkPallet Where StkPalletID= " & lKey
				
				If G_objService.DB_ExecUpdateSQL((strSQL), False) Then
					lObjStatus = SysObjStatusConstants.Sys_ObjStatusDeleted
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
			
			' ClearData resets status to New, so the Deleted status set above does not last; a
			' later SaveToDB on this object inserts a fresh row of default values.
			Call ClearData()
		End If
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	'------------------------------------------------------------------------------------
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		
		Dim RecSource As ADODB.Recordset
		
		' Select * reads all columns and fields are picked by name below, so column order in the
		' table does not matter.
		RecSource = G_objService.DB_ExecSelectSQL(("Select * From WMSOpStkPallet Where StkPalletID = " & lKey), False)
		With RecSource
            ' No matching row returns False with the recordset closed, which LoadFromDB treats as
            ' a failed load.
            If .EOF Then LoadDataFromDB = False : RecSource.Close() : Exit Function
			LoadDataFromDB = True
			' Values go straight into the backing fields, not through the properties, so ObjStatus
			' is not changed while loading.
			lStkPalletID = G_objService.SB_MyVal(.Fields("StkPalletID").Value)
			lPalletID = G_objService.SB_MyVal(.Fields("PalletID").Value)
			strLocationNo = G_objService.SB_MyTrim(.Fields("LocationNo").Value)
            cPalletStkCount = G_objService.SB_MyVal(.Fields("PalletStkCount").Value)
            cPalletInCount = G_objService.SB_MyVal(.Fields("PalletInCount").Value)
			dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
			strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
			dtBizDate = G_objService.DB_MyDate(.Fields("BizDate").Value)
			lPalletDtlID = G_objService.SB_MyVal(.Fields("PalletDtlID").Value)
			strCargoNo = G_objService.SB_MyTrim(.Fields("CargoNo").Value)
			strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
			lStkPalletType = G_objService.SB_MyVal(.Fields("StkPalletType").Value)
			strStkPalletNote = G_objService.SB_MyTrim(.Fields("StkPalletNote").Value)
			strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)
			lLocationStatus = G_objService.SB_MyVal(.Fields("LocationStatus").Value)
		End With
		RecSource.Close()
		Exit Function
L0: 
		' The recordset may be Nothing if the query call itself raised the error, hence the check
		' before closing.
		If Not RecSource Is Nothing AndAlso RecSource.State = ADODB.ObjectStateEnum.adStateOpen Then RecSource.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	'------------------------------------------------------------------------------------
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update WMSOpStkPallet Set "
		
		' Strings pass through SB_FormatSQLString, dates are written as yyyy-MM-dd HH:mm:ss text,
		' and numbers are concatenated as they are; StkPalletID is never in the SET list and only
		' keys the WHERE clause.
		strSQL = strSQL & "PalletID=" & lPalletID & ","
		strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "PalletStkCount=" & (cPalletStkCount) & ","
        strSQL = strSQL & "PalletInCount=" & (cPalletInCount) & ","
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "BizDate='" & Format(dtBizDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
		strSQL = strSQL & "CargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "StkPalletType=" & lStkPalletType & ","
		strSQL = strSQL & "StkPalletNote='" & G_objService.SB_FormatSQLString(strStkPalletNote) & "',"
		strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & "LocationStatus=" & lLocationStatus & ""
		
		strSQL = strSQL & " Where StkPalletID=" & lStkPalletID
		
		GetUpdateSQL = strSQL
	End Function
	
	'------------------------------------------------------------------------------------
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		
		' The column list and the value list must stay in the same order, fourteen entries each,
		' so adding a column means adding it in both places.
		strSQL = "Insert Into WMSOpStkPallet ("
		
		strSQL = strSQL & "PalletID,"
		strSQL = strSQL & "LocationNo,"
		strSQL = strSQL & "PalletStkCount,"
		strSQL = strSQL & "PalletInCount,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "BizDate,"
		strSQL = strSQL & "PalletDtlID,"
		strSQL = strSQL & "CargoNo,"
		strSQL = strSQL & "CustomerNo,"
		strSQL = strSQL & "StkPalletType,"
		strSQL = strSQL & "StkPalletNote,"
		strSQL = strSQL & "WareHouseNo,"
		strSQL = strSQL & "LocationStatus"
		
		strSQL = strSQL & ") Values("
		
		strSQL = strSQL & lPalletID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
		strSQL = strSQL & cPalletStkCount & ","
		strSQL = strSQL & cPalletInCount & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtBizDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lPalletDtlID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & lStkPalletType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkPalletNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & lLocationStatus & ""
		
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
	End Function
	
	'------------------------------------------------------------------------------------
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' IDs are reset to -1 and dates to 1900-01-01, and these are the values written if a
		' cleared object is saved without setting them.
		lObjStatus = SysObjStatusConstants.Sys_ObjStatusNew
		lStkPalletID = -1
		lPalletID = -1
		strLocationNo = ""
		cPalletStkCount = 0
		cPalletInCount = 0
        dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
        dtBizDate = CDate("1900-01-01")
		lPalletDtlID = -1
        strCargoNo = ""
        strCustomerNo = ""
        lStkPalletType = 0
        strStkPalletNote = ""
        strWareHouseNo = ""
        lLocationStatus = 0
	End Sub
	
	'------------------------------------------------------------------------------------
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	'------------------------------------------------------------------------------------
	Private Sub ChangeObjStatus()
		' Only Normal becomes Dirty; a New object stays New so it is still inserted, and Dirty or
		' Deleted are left alone.
		Select Case lObjStatus
			Case SysObjStatusConstants.Sys_ObjStatusNew
			Case SysObjStatusConstants.Sys_ObjStatusDirty
			Case SysObjStatusConstants.Sys_ObjStatusNormal
				lObjStatus = SysObjStatusConstants.Sys_ObjStatusDirty
			Case SysObjStatusConstants.Sys_ObjStatusDeleted
		End Select
	End Sub
    '------------------------------------------------------------------------------------
    Public Function MakeStkPallet() As Boolean
        Dim emResult As Boolean
        Dim strSQL As String
        Dim recPallet As ADODB.Recordset
        Dim i As Integer
        Dim lLocationClass As Integer
        ' One instance is reused for every group; fields not set in the loop, such as PalletID,
        ' PalletDtlID and PalletInCount, keep the defaults from ClearData (-1, -1, 0).
        Dim objOpStkPallet As New WMSOpStkPallet
        Dim strCustNo As String
        Dim strWareHouseNo As String
        Dim strSQL1 As String
        Dim recPallet1 As ADODB.Recordset
        Dim lPalletInCkeck As Integer
        emResult = True
        objOpStkPallet.SetService(G_objService)

        '找出库存托盘数
        strSQL = ""
        ' Counts distinct pallets that still hold stock, meaning palletinCount minus OutPcsQty
        ' above zero on some detail line, per customer, warehouse and location class. Example: two
        ' customers in one warehouse across two location classes give up to four groups and so up
        ' to four new rows.
        strSQL = strSQL & "select Count(Distinct WMSPalletDtl.PalletID) AS PalletCount,InCustomerNo,WMSInMain.WareHouseNo,LocationClass from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain,MTLocation where WMSPalletDtl.PalletID=WMSPallet.PalletID "
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=WMSInMain.InItemID And WMSPallet.LocationNo=MTLocation.LocationNo "
        strSQL = strSQL & " And (WMSPalletDtl.palletinCount-WMSPalletDtl.OutPcsQty)>0"
        strSQL = strSQL & " Group by InCustomerNo,WMSInMain.WareHouseNo,LocationClass"
        recPallet = G_objService.DB_ExecSelectSQL(strSQL, False)
        If recPallet.EOF = False Then
            ' The loop walks RecordCount rows and advances with MoveNext at the end of each pass.
            For i = 1 To recPallet.RecordCount
                strCustNo = G_objService.SB_MyTrim(recPallet.Fields("InCustomerNo").Value)
                strWareHouseNo = G_objService.SB_MyTrim(recPallet.Fields("WareHouseNo").Value)
                lLocationClass = G_objService.SB_MyVal(recPallet.Fields("LocationClass").Value)
                objOpStkPallet.PalletStkCount = G_objService.SB_MyVal(recPallet.Fields("PalletCount").Value)
                objOpStkPallet.CustomerNo = strCustNo
                objOpStkPallet.WareHouseNo = strWareHouseNo
                objOpStkPallet.LocationStatus = lLocationClass
                objOpStkPallet.MakingPersonNo = "admin"
                ' MakingDate and BizDate are today's date at midnight, which is the value the next
                ' day's run matches when it updates PalletInCount.
                objOpStkPallet.MakingDate = Now.Date
                objOpStkPallet.BizDate = Now.Date
                ' Forcing New is required: after the previous pass's SaveToDB the object is Normal
                ' and the setters above made it Dirty, so without this the next save would update
                ' the row just inserted instead of adding one.
                objOpStkPallet.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_ObjStatusNew
                If objOpStkPallet.SaveToDB Then
                    '更新上日托盘数

                    strSQL1 = ""
                    strSQL1 = strSQL1 & "select Count(distinct WMSPalletDtl.PalletID) from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain,MTLocation where WMSPalletDtl.PalletID=WMSPallet.PalletID "
                    strSQL1 = strSQL1 & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=WMSInMain.InItemID And WMSPallet.LocationNo=MTLocation.LocationNo "
                    ' This second count has no remaining-stock filter; it counts pallets in the
                    ' same group whose making date is later than midnight at the start of
                    ' yesterday.
                    strSQL1 = strSQL1 & " And LocationClass=" & lLocationClass & " And InCustomerNo='" & G_objService.SB_FormatSQLString(strCustNo) & "' And WMSInMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "' And WMSPallet.makingdate >'" & Format(Now.Date.AddDays(-1), "yyyy-MM-dd HH:mm:ss") & "'"
                    recPallet1 = G_objService.DB_ExecSelectSQL(strSQL1, False)
                    If recPallet1.EOF = False Then
                        ' Fields(0) is the unnamed count column. Example: a run today stores this
                        ' count into PalletInCount of the rows dated yesterday for this class,
                        ' customer and warehouse, while today's own row keeps PalletInCount 0
                        ' until tomorrow's run.
                        lPalletInCkeck = G_objService.SB_MyVal(recPallet1.Fields(0).Value)
                        ' Yesterday's rows are matched by class, customer, warehouse and
                        ' MakingDate. The result of the update is not checked, so a failure does
                        ' not stop the loop.
                        G_objService.DB_ExecUpdateSQL("update WMSOpStkPallet set PalletInCount=" & lPalletInCkeck & " where  LocationStatus=" & lLocationClass & " And  MakingDate='" & Format(Now.Date.AddDays(-1), "yyyy-MM-dd HH:mm:ss") & "' And CustomerNo='" & G_objService.SB_FormatSQLString(strCustNo) & "' And WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'", False)
                    End If
                Else
                    ' The first failed insert ends the method with False; rows already inserted in
                    ' earlier passes stay in the table.
                    G_objService.Sys_WriteDebug("WMSOpStkPallet", "新增每日托盘库存数失败原因是：" & objOpStkPallet.ErrorMessage)
                    Return False
                End If
                recPallet.MoveNext()
            Next
        End If
        ' True also covers the case where no group has stock and nothing is written.
        Return True
    End Function
End Class
