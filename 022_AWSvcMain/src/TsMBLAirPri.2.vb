'**********************************************************************************
'Class Name : AWSvcMain.TsMBLAirPri
'
'Function List :
' Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
' Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
' Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
' Public Function SaveToDB() As Boolean
' Public Function Delete(Optional lKey As Integer = -1) As Boolean
' Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
' Private Function GetUpdateSQL() As String
' Private Function GetInsertSQL() As String
' Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
' Private Sub SetDefaultNew()
' Private Sub ChangeObjStatus()
'
'
'---------------------------------------------------------------------------------
'   Create Date   : 2003/01/01 00:00:01
'   Update Date   : 2003/01/01 00:00:01
'
' Class Variable List :
'    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
'    Private strErrorMsg As String
'
'   Private lMBLAirPriIndex As Integer
'   Private strFeeGroupCode As String
'   Private strLinerNo As String
'   Private strLoadingPortNo As String
'   Private strDischargePortNo As String
'   Private strDeliveryPortNo As String
'   Private strAllDelPortNos As String
'   Private cWeiMinCount As Decimal
'   Private cWeiLess45Count As Decimal
'   Private cWeiLess100Count As Decimal
'   Private cWeiLess300Count As Decimal
'   Private cWeiLess500Count As Decimal
'   Private cWeiLess1000Count As Decimal
'   Private cWeiLess2000Count As Decimal
'   Private cWeiMore2000Count As Decimal
'   Private strMBLAirPriNote As String
'
' Public Object Property List :
'    SvcMain.TsMBLAirPri Operation Property : ObjStatus
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Property : ErrorMessage
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'
'	Public Data Access Object Property : MBLAirPriIndex
'	Public Data Access Object Property : FeeGroupCode
'	Public Data Access Object Property : LinerNo
'	Public Data Access Object Property : LoadingPortNo
'	Public Data Access Object Property : DischargePortNo
'	Public Data Access Object Property : DeliveryPortNo
'	Public Data Access Object Property : AllDelPortNos
'	Public Data Access Object Property : WeiMinCount
'	Public Data Access Object Property : WeiLess45Count
'	Public Data Access Object Property : WeiLess100Count
'	Public Data Access Object Property : WeiLess300Count
'	Public Data Access Object Property : WeiLess500Count
'	Public Data Access Object Property : WeiLess1000Count
'	Public Data Access Object Property : WeiLess2000Count
'	Public Data Access Object Property : WeiMore2000Count
'	Public Data Access Object Property : MBLAirPriNote
' Public Object Method List :
'    SvcMain.TsMBLAirPri Operation Method : LoadFromDB
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Method : CopyFromDB
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Method : SaveToDB
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Method : Delete
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Method : SetService
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'    SvcMain.TsMBLAirPri Operation Method : ClearData
'      Work Flow : SvcMain.TsMBLAirPri Operation Process.
'      Data Flow : None
'      Attribute : None
'**********************************************************************************
''' <summary>
''' Holds one air-freight master bill price row: weight-bracket charges keyed by MBLAirPriIndex,
''' with change state tracked in lObjStatus.
''' </summary>
Public Class TsMBLAirPri
Inherits CalvoBex.SysBaseCargo
	'Class Variable define Area
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants          'Refer to CalvoBex.SysConst.SysObjStatusConstants
	Private strErrorMsg As String

	Private lMBLAirPriIndex As Integer
	Private strFeeGroupCode As String
	Private strLinerNo As String
	Private strLoadingPortNo As String
	Private strDischargePortNo As String
	Private strDeliveryPortNo As String
	Private strAllDelPortNos As String
	Private cWeiMinCount As Decimal
	Private cWeiLess45Count As Decimal
	Private cWeiLess100Count As Decimal
	Private cWeiLess300Count As Decimal
	Private cWeiLess500Count As Decimal
	Private cWeiLess1000Count As Decimal
	Private cWeiLess2000Count As Decimal
	Private cWeiMore2000Count As Decimal
	Private strMBLAirPriNote As String

  '  '' Class Function Area
	Public Sub New()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' Returns False and leaves the object untouched when the service has no open connection.
	''' System defaults are applied only on success.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			' Must be assigned before SetSystemDefault, which reads its parameter through
			' G_objService.
			G_objService = objSvc
			'' Setting System Default

			SetService = True
			SetSystemDefault()
		Else
			SetService = False
		End If
	End Function

		''' <summary>
		''' Setting this to Temp also wipes every field through SetDefaultNew, so the record starts
		''' over as a new, empty one.
		''' </summary>
		Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
				Get
						ObjStatus = lObjStatus
				End Get
				Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
						If lObjStatus <> Value Then
								ChangeObjStatus()
								lObjStatus = Value
								If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp Then
										SetDefaultNew()
								End If
						End If
				End Set
		End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

	Public ReadOnly Property MBLAirPriIndex() As Integer
		Get
			MBLAirPriIndex = lMBLAirPriIndex
		End Get
	End Property
	Public Property FeeGroupCode() As String
		Get
			FeeGroupCode = strFeeGroupCode
		End Get
		Set(ByVal Value As String)
			' Only a real change marks the object, so re-assigning the same value keeps a Normal
			' record Normal. VB string <> treats Nothing and "" as equal.
			If strFeeGroupCode <> Value Then
				strFeeGroupCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property LinerNo() As String
		Get
			LinerNo = strLinerNo
		End Get
		Set(ByVal Value As String)
			If strLinerNo <> Value Then
				strLinerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property LoadingPortNo() As String
		Get
			LoadingPortNo = strLoadingPortNo
		End Get
		Set(ByVal Value As String)
			If strLoadingPortNo <> Value Then
				strLoadingPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DischargePortNo() As String
		Get
			DischargePortNo = strDischargePortNo
		End Get
		Set(ByVal Value As String)
			If strDischargePortNo <> Value Then
				strDischargePortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DeliveryPortNo() As String
		Get
			DeliveryPortNo = strDeliveryPortNo
		End Get
		Set(ByVal Value As String)
			If strDeliveryPortNo <> Value Then
				strDeliveryPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiMinCount() As Decimal
		Get
			WeiMinCount = cWeiMinCount
		End Get
		Set(ByVal Value As Decimal)
			If cWeiMinCount <> Value Then
				cWeiMinCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess45Count() As Decimal
		Get
			WeiLess45Count = cWeiLess45Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess45Count <> Value Then
				cWeiLess45Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess100Count() As Decimal
		Get
			WeiLess100Count = cWeiLess100Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess100Count <> Value Then
				cWeiLess100Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess300Count() As Decimal
		Get
			WeiLess300Count = cWeiLess300Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess300Count <> Value Then
				cWeiLess300Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess500Count() As Decimal
		Get
			WeiLess500Count = cWeiLess500Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess500Count <> Value Then
				cWeiLess500Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess1000Count() As Decimal
		Get
			WeiLess1000Count = cWeiLess1000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess1000Count <> Value Then
				cWeiLess1000Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiLess2000Count() As Decimal
		Get
			WeiLess2000Count = cWeiLess2000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess2000Count <> Value Then
				cWeiLess2000Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WeiMore2000Count() As Decimal
		Get
			WeiMore2000Count = cWeiMore2000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiMore2000Count <> Value Then
				cWeiMore2000Count = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MBLAirPriNote() As String
		Get
			MBLAirPriNote = strMBLAirPriNote
		End Get
		Set(ByVal Value As String)
			If strMBLAirPriNote <> Value Then
				strMBLAirPriNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AllDelPortNos() As String
		Get
			AllDelPortNos = strAllDelPortNos
		End Get
		Set(ByVal Value As String)
			If strAllDelPortNos <> Value Then
				strAllDelPortNos = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

    ''' <summary>
    ''' Reads the row for lKey into this object and marks it Normal. On any failure all fields are
    ''' cleared and False is returned.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        '----------------------------
        If lKey < 0 Then lKey = lMBLAirPriIndex
        ' A negative argument falls back to the current index. ClearData sets the index to 0, not
        ' -1, so after a clear the default call looks up key 0.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) Then
                lMBLAirPriIndex = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Written to the field directly, so ChangeObjStatus does not run and the freshly loaded
        ' record is not marked Changed.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
        Exit Function
ErrorHandler:
        ' Leaves no half-loaded row behind. The object also drops back to Temp, so a later
        ' SaveToDB inserts.
        Call ClearData()
        ' strErrorMsg is appended to and never reset here, so messages pile up across failed
        ' calls.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

	''' <summary>
	''' Turns this object into an unsaved copy of row lKey. The next SaveToDB inserts it under a new
	''' index.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lMBLAirPriIndex
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		' If row 57 is already loaded and unchanged, CopyFromDB(57) skips the read, drops the
		' index 57 and flips to Temp.
		If lKey = lMBLAirPriIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal Then
			'' Copy Self.
			lMBLAirPriIndex = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
			CopyFromDB = True
			Exit Function
		End If
		'' Load Data From DB
		CopyFromDB = LoadFromDB(lKey)
		If CopyFromDB Then
			' For a copy of a different row, such as 12, the loaded key is dropped so the copy
			' cannot be mistaken for row 12.
			lMBLAirPriIndex = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
		End If
	End Function
    ''' <summary>
    ''' Inserts when Temp, updates when Changed, and does nothing when Normal. Any other state
    ''' fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
                    ' The index is taken and stored before the insert runs, so it is overwritten
                    ' even if the insert fails. Val yields 0 for non-numeric text.
                    lMBLAirPriIndex = CInt(Val(G_objService.SB_GetNextIndex("TsMBLAirPri", "MBLAirPriIndex", "", "")))
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                    '' Normal Status, Do nothing return True
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
	''' <summary>
	''' Deletes row lKey, falling back to the current index when lKey is negative.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        '--------------------------------
        If lKey < 0 Then
            lKey = lMBLAirPriIndex
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
		If G_objService.DB_IsConnect Then
			Dim strSQL As String
			' The row removed is lKey, yet on success this object is cleared whether or not it
			' held that row.
			strSQL = "Delete From TsMBLAirPri Where MBLAirPriIndex= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
				Delete = True
			Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
			End If
			''  Delete is Successful but not process correctlly
			Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Resets the object to an empty Temp record with index 0.
        Call ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills the fields without touching lObjStatus or lMBLAirPriIndex. The caller sets both.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRS As ADODB.Recordset
        On Error GoTo ErrorHandler
        '----------------------------
        LoadDataFromDB = False
        objRS = G_objService.DB_ExecSelectSQL("Select * From TsMBLAirPri Where MBLAirPriIndex = " & lKey, False)
        ' A missing row returns False without setting a message.
        If objRS.EOF Then
            objRS.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True

        strFeeGroupCode = G_objService.SB_MyTrim(objRS.Fields("FeeGroupCode").Value)
        strLinerNo = G_objService.SB_MyTrim(objRS.Fields("LinerNo").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(objRS.Fields("LoadingPortNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(objRS.Fields("DischargePortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(objRS.Fields("DeliveryPortNo").Value)
        cWeiMinCount = G_objService.SB_MyVal(objRS.Fields("WeiMinCount").Value)
        cWeiLess45Count = G_objService.SB_MyVal(objRS.Fields("WeiLess45Count").Value)
        cWeiLess100Count = G_objService.SB_MyVal(objRS.Fields("WeiLess100Count").Value)
        cWeiLess300Count = G_objService.SB_MyVal(objRS.Fields("WeiLess300Count").Value)
        cWeiLess500Count = G_objService.SB_MyVal(objRS.Fields("WeiLess500Count").Value)
        cWeiLess1000Count = G_objService.SB_MyVal(objRS.Fields("WeiLess1000Count").Value)
        cWeiLess2000Count = G_objService.SB_MyVal(objRS.Fields("WeiLess2000Count").Value)
        cWeiMore2000Count = G_objService.SB_MyVal(objRS.Fields("WeiMore2000Count").Value)
        strMBLAirPriNote = G_objService.SB_MyTrim(objRS.Fields("MBLAirPriNote").Value)
        strAllDelPortNos = G_objService.SB_MyTrim(objRS.Fields("AllDelPortNos").Value)
        objRS.Close()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRS Is Nothing AndAlso objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then objRS.Close()
        LoadDataFromDB = False
    End Function
	''' <summary>
	''' The key is only used in the Where clause and is never part of the Set list. Text values pass
	''' through SB_FormatSQLString before quoting.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strTemp As String
		strTemp = "Update TsMBLAirPri Set "
		strTemp = strTemp & "FeeGroupCode='" & G_objService.SB_FormatSQLString(strFeeGroupCode) & "',"
		strTemp = strTemp & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		strTemp = strTemp & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strTemp = strTemp & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
		strTemp = strTemp & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strTemp = strTemp & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
		strTemp = strTemp & "WeiMinCount=" & cWeiMinCount & ","
		strTemp = strTemp & "WeiLess45Count=" & cWeiLess45Count & ","
		strTemp = strTemp & "WeiLess100Count=" & cWeiLess100Count & ","
		strTemp = strTemp & "WeiLess300Count=" & cWeiLess300Count & ","
		strTemp = strTemp & "WeiLess500Count=" & cWeiLess500Count & ","
		strTemp = strTemp & "WeiLess1000Count=" & cWeiLess1000Count & ","
		strTemp = strTemp & "WeiLess2000Count=" & cWeiLess2000Count & ","
		strTemp = strTemp & "WeiMore2000Count=" & cWeiMore2000Count & ","
		strTemp = strTemp & "MBLAirPriNote='" & G_objService.SB_FormatSQLString(strMBLAirPriNote) & "'"
		strTemp = strTemp & " Where MBLAirPriIndex=" & lMBLAirPriIndex
		GetUpdateSQL = strTemp
	End Function
	''' <summary>
	''' The column list and the Values list must stay in the same order, 16 entries each. A shift
	''' puts values into the wrong columns.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strTemp As String
		strTemp = "Insert Into TsMBLAirPri ("
		strTemp = strTemp & "MBLAirPriIndex,"
		strTemp = strTemp & "FeeGroupCode,"
		strTemp = strTemp & "LinerNo,"
		strTemp = strTemp & "LoadingPortNo,"
		strTemp = strTemp & "DischargePortNo,"
		strTemp = strTemp & "DeliveryPortNo,"
		strTemp = strTemp & "AllDelPortNos,"
		strTemp = strTemp & "WeiMinCount,"
		strTemp = strTemp & "WeiLess45Count,"
		strTemp = strTemp & "WeiLess100Count,"
		strTemp = strTemp & "WeiLess300Count,"
		strTemp = strTemp & "WeiLess500Count,"
		strTemp = strTemp & "WeiLess1000Count,"
		strTemp = strTemp & "WeiLess2000Count,"
		strTemp = strTemp & "WeiMore2000Count,"
		strTemp = strTemp & "MBLAirPriNote"
		strTemp = strTemp & ") Values("
		strTemp = strTemp & lMBLAirPriIndex & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strFeeGroupCode) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
		strTemp = strTemp & cWeiMinCount & ","
		strTemp = strTemp & cWeiLess45Count & ","
		strTemp = strTemp & cWeiLess100Count & ","
		strTemp = strTemp & cWeiLess300Count & ","
		strTemp = strTemp & cWeiLess500Count & ","
		strTemp = strTemp & cWeiLess1000Count & ","
		strTemp = strTemp & cWeiLess2000Count & ","
		strTemp = strTemp & cWeiMore2000Count & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strMBLAirPriNote) & "'"
		strTemp = strTemp & ")"
		GetInsertSQL = strTemp
	End Function
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
		lMBLAirPriIndex = 0
		strFeeGroupCode = ""
		strLinerNo = ""
		strLoadingPortNo = ""
		strDischargePortNo = ""
		strDeliveryPortNo = ""
		strAllDelPortNos = ""
		cWeiMinCount = 0
		cWeiLess45Count = 0
		cWeiLess100Count = 0
		cWeiLess300Count = 0
		cWeiLess500Count = 0
		cWeiLess1000Count = 0
		cWeiLess2000Count = 0
		cWeiMore2000Count = 0
		strMBLAirPriNote = ""
	End Sub
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	''' <summary>
	''' Normal becomes Changed on the first edit. Temp stays Temp, so an edited new record still
	''' inserts rather than updates.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusTemp
				'' <-  此状态保持与变更
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
				'' <-  此状态保持
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFuture
				'' <-  此状态根据对象属性定义
		End Select
	End Sub
	''' <summary>
	''' Writes the fields directly, so the defaults do not mark the record as changed. AllDelPortNos
	''' copies DeliveryPortNo only while it is still empty.
	''' </summary>
	Private Sub SetSystemDefault()
		'' Setting Objects System default
		If strLoadingPortNo = "" Then
			strLoadingPortNo = G_objService.LG_GetParaStr(102)
		End If
		If strAllDelPortNos.Length = 0 Then strAllDelPortNos = strDeliveryPortNo
	End Sub
End Class
