' Maps one row of the MySaleTask table onto an object that tracks its own edit state and reads and
' writes that row through G_objService. Scalar properties and an array of numbered task slots hold
' the column values. Every setter except MySaleTaskID and ObjStatus calls ChangeObjStatus when the
' value changes, which turns a READONLY object into MODIFIED. LoadFromDB fills the fields and
' marks the object READONLY. CopyFromDB does the same but drops the ID and marks the object NEW,
' and SaveToDB then picks an insert or an update from that status. A connected service must be
' stored through SetService before the task slots can be sized or any query can run, while
' OverTaskOperate updates one slot in the table directly, outside this state tracking.
Option Strict Off
Option Explicit On 
Imports CalvoBex.SysConst
Imports CalvoBex.CMyField
Public Class MySaleTask
	
	''' <summary>
	''' Edit state that drives SaveToDB. ClearData sets NEW, a successful load or save sets
	''' READONLY, and ChangeObjStatus moves READONLY to MODIFIED.
	''' </summary>
	Dim lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Failing methods set a message here and then append ErrorToString. No method resets it on
	''' success, so it can still hold text from an earlier failure.
	''' </summary>
	Dim strErrorMsg As String

	Dim lMySaleTaskID As Integer
	Dim lSaleBaseID As Integer
	Dim strMakingPersonNo As String
	Dim dtMakingDate As Date
	Dim strDepartmentNo As String
	Dim strTaskDesc As String
	''' <summary>
	''' Backs the TaskStatus property and the TaskStatus column.
	''' </summary>
	Dim lTaskStauts As Integer
	Dim lTaskType As Integer
	Dim lTaskResource As Integer
	Dim strSaleNo As String
	Dim lCheckFlag As Integer
	Dim strCheckPersonNo As String
	Dim dtCheckDate As Date
	Dim strCheckNote As String
    Dim strLinerNo As String
    Dim lContainerCount As Integer
    ''' <summary>
    ''' The three Decimal totals are written into SQL with the invariant culture, so their decimal
    ''' separator is a period whatever the machine locale.
    ''' </summary>
    Dim cWeightCount As Decimal
    Dim cVolumnCount As Decimal
    Dim cBusinessCount As Decimal
    Dim lWholePartType As Integer
    Dim lAirSeaType As Integer
    Dim lImExType As Integer
    Dim lCustomType As Integer
	''' <summary>
	''' One task slot. Slot n maps to the columns Task{n}Flag, Task{n}PersonNo, Task{n}Date and
	''' Task{n}Note.
	''' </summary>
	Private Structure TPMyOP
		Dim lTaskFlag As Integer
		Dim strTaskPersonNo As String
		Dim dtTaskDate As Date
		Dim strTaskNote As String
	End Structure
	''' <summary>
	''' Sized by CheckArray. Only entries 0 to lArrayCount-1 are used, one per slot.
	''' </summary>
	Dim ArrayItem() As TPMyOP
	''' <summary>
	''' Number of task slots, read from system value 930. While it is 0 or less, CheckArray keeps
	''' trying to size the array.
	''' </summary>
	Dim lArrayCount As Integer
	
	''' <summary>
	''' ClearData runs before CheckArray. CheckArray only sizes the slots if G_objService is already
	''' set, so an object built before SetService gets its slots on the first load or SQL build.
	''' </summary>
	Public Sub New()
		
		lArrayCount = 0
		Call SetDefaultNew()
		Call CheckArray()
		
	End Sub
	
	''' <summary>
	''' Stores the service only when it reports a live connection. Otherwise it returns False and
	''' leaves the current G_objService in place.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			SetService = True
        Else
            Return False
		End If
		
	End Function
	
	''' <summary>
	''' The setter writes the status directly and skips ChangeObjStatus, so callers can force any
	''' state, including one that SaveToDB rejects.
	''' </summary>
	Public Property ObjStatus() As SysObjStatusConstants
		
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
	''' Unlike the other setters, this one does not call ChangeObjStatus. Setting the ID alone never
	''' marks the object MODIFIED.
	''' </summary>
	Public Property MySaleTaskID() As Integer
		
        Get
            MySaleTaskID = lMySaleTaskID
        End Get
        Set(ByVal Value As Integer)
            lMySaleTaskID = Value
        End Set
		
	End Property
	
	''' <summary>
	''' The setters share one pattern: store the value and mark the object only when the value
	''' differs. Assigning an equal value leaves a READONLY object READONLY.
	''' </summary>
	Public Property SaleBaseID() As Integer
		
        Get
            SaleBaseID = lSaleBaseID
        End Get
        Set(ByVal Value As Integer)
            If lSaleBaseID <> Value Then
                lSaleBaseID = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property MakingPersonNo() As String
		
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal. Assigning Nothing to an empty
            ' field therefore changes nothing and does not mark the object.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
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
		
	End Property
	
	Public Property DepartmentNo() As String
		
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property TaskDesc() As String
		
        Get
            TaskDesc = strTaskDesc
        End Get
        Set(ByVal Value As String)
            If strTaskDesc <> Value Then
                strTaskDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property TaskStatus() As Integer
		
        Get
            TaskStatus = lTaskStauts
        End Get
        Set(ByVal Value As Integer)
            If lTaskStauts <> Value Then
                lTaskStauts = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property TaskType() As Integer
		
        Get
            TaskType = lTaskType
        End Get
        Set(ByVal Value As Integer)
            If lTaskType <> Value Then
                lTaskType = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property TaskResource() As Integer
		
        Get
            TaskResource = lTaskResource
        End Get
        Set(ByVal Value As Integer)
            If lTaskResource <> Value Then
                lTaskResource = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property SaleNo() As String
		
        Get
            SaleNo = strSaleNo
        End Get
        Set(ByVal Value As String)
            If strSaleNo <> Value Then
                strSaleNo = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property CheckFlag() As Integer
		
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property CheckPersonNo() As String
		
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property CheckDate() As Date
		
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property CheckNote() As String
		
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property ContainerCount() As Integer
		
        Get
            ContainerCount = lContainerCount
        End Get
        Set(ByVal Value As Integer)
            If lContainerCount <> Value Then
                lContainerCount = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property WeightCount() As Decimal
		
        Get
            WeightCount = cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros. Setting 1.00 when the field holds 1.0
            ' does not mark the object modified.
            If cWeightCount <> Value Then
                cWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property VolumnCount() As Decimal
		
        Get
            VolumnCount = cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property BusinessCount() As Decimal
		
        Get
            BusinessCount = cBusinessCount
        End Get
        Set(ByVal Value As Decimal)
            If cBusinessCount <> Value Then
                cBusinessCount = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property WholePartType() As Integer
		
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property AirSeaType() As Integer
		
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	Public Property ImExType() As Integer
		
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
		
	End Property
	
	''' <summary>
	''' Default indexed property over the task slots. Indices are 1-based, so index 1 reads
	''' ArrayItem(0).
	''' </summary>
	Default Public Property TaskFlag(ByVal lIdx As Integer) As Integer
		
		Get
			' For example, with lArrayCount = 3, indices 1 to 3 are read. Index 0 or 4 falls
			' through and the getter returns Integer's default of 0.
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				TaskFlag = ArrayItem(lIdx - 1).lTaskFlag
			End If
			
		End Get
		Set(ByVal Value As Integer)
			' An out-of-range index on set is ignored with no error and no message.
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				If ArrayItem(lIdx - 1).lTaskFlag <> Value Then
					ArrayItem(lIdx - 1).lTaskFlag = Value
					Call ChangeObjStatus()
				End If
			End If
			
		End Set
		
	End Property
	
	Public Property TaskPersonNo(ByVal lIdx As Integer) As String
		
		Get
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				' Out of range, this getter returns Nothing rather than "".
				TaskPersonNo = ArrayItem(lIdx - 1).strTaskPersonNo
			End If
			
		End Get
		Set(ByVal Value As String)
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				If ArrayItem(lIdx - 1).strTaskPersonNo <> Value Then
					ArrayItem(lIdx - 1).strTaskPersonNo = Value
					Call ChangeObjStatus()
				End If
			End If
			
		End Set
		
	End Property
	
	Public Property TaskDate(ByVal lIdx As Integer) As Date
		
		Get
			' Out of range, this returns Date's default value, not the 1900-01-01 value that
			' ClearData and CheckArray use for empty dates.
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				TaskDate = ArrayItem(lIdx - 1).dtTaskDate
			End If
			
		End Get
		Set(ByVal Value As Date)
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				If ArrayItem(lIdx - 1).dtTaskDate <> Value Then
					ArrayItem(lIdx - 1).dtTaskDate = Value
					Call ChangeObjStatus()
				End If
			End If
			
		End Set
		
	End Property
	
	Public Property TaskNote(ByVal lIdx As Integer) As String
		
		Get
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				TaskNote = ArrayItem(lIdx - 1).strTaskNote
			End If
			
		End Get
		Set(ByVal Value As String)
			If (lIdx > 0) And (lIdx <= lArrayCount) Then
				If ArrayItem(lIdx - 1).strTaskNote <> Value Then
					ArrayItem(lIdx - 1).strTaskNote = Value
					Call ChangeObjStatus()
				End If
			End If
			
		End Set
		
	End Property
	
	Public Property CustomType() As Integer
		
		Get
			CustomType = lCustomType
		End Get
		Set(ByVal Value As Integer)
			If lCustomType <> Value Then
				lCustomType = Value
				Call ChangeObjStatus()
			End If
			
		End Set
		
	End Property
	
	''' <summary>
	''' Reads a row by key into this object. On success the key becomes the object's ID and the
	''' status becomes READONLY.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
        On Error GoTo L1

        ' The default of -1 means "use my own ID". A freshly cleared object has ID -1, so it
        ' returns False here without setting any message.
        If lKey < 0 Then lKey = lMySaleTaskID

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

		LoadFromDB = False
		
		' If G_objService is Nothing, this line raises, and On Error sends control to L1.
		If G_objService.DB_IsConnect = True Then
			If LoadDataFromDB(lKey) Then
				' The ID is assigned only after a successful read, because LoadDataFromDB never
				' sets lMySaleTaskID itself.
				lMySaleTaskID = lKey
				LoadFromDB = True
			Else
				GoTo L1
			End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
		End If
		
		' Marking the object READONLY here is what lets later setters switch it to MODIFIED.
		lObjStatus = SysObjStatusConstants.SB_READONLY
		Exit Function

L1: 

		' Resets all scalar fields, the ID to -1 and the status to NEW, which discards a partial
		' load. The task slots keep whatever LoadDataFromDB had already written.
		Call ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString
		LoadFromDB = False
		
	End Function
	
	''' <summary>
	''' Loads a row as a template for a new record. Afterwards the object holds the row's values
	''' with ID -1 and status NEW.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
		If lKey < 0 Then lKey = lMySaleTaskID
		
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		
		' If the same record is loaded and unchanged, its ID is reset and it is switched to NEW
		' without reading again. A MODIFIED object with the same key is read again instead, which
		' drops its edits.
		If (lKey = lMySaleTaskID) And (lObjStatus = SysObjStatusConstants.SB_READONLY) Then
			lMySaleTaskID = - 1
			lObjStatus = SysObjStatusConstants.SB_NEW
			CopyFromDB = True
			Exit Function
		End If
		
		' If the load succeeds, clearing the ID and setting NEW makes the next SaveToDB insert a
		' new row with the copied values. If it fails, LoadFromDB has already cleared the object.
		If LoadFromDB(lKey) = True Then
			lMySaleTaskID = - 1
			lObjStatus = SysObjStatusConstants.SB_NEW
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	''' <summary>
	''' Writes the object according to lObjStatus. NEW inserts, MODIFIED updates and READONLY is a
	''' no-op; any other state fails with a message.
	''' </summary>
	Public Function SaveToDB() As Boolean
		
        On Error GoTo L1

        If G_objService.DB_IsConnect Then

            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SB_NEW
                    strSQL = GetInsertSQL()

                    ' The returned key is stored before it is checked. A result of 0 or less
                    ' leaves that value as the ID and keeps the status NEW, so calling SaveToDB
                    ' again tries another insert.
                    lMySaleTaskID = G_objService.DB_GetInsertID(strSQL, False)

                    If lMySaleTaskID > 0 Then
                        lObjStatus = SysObjStatusConstants.SB_READONLY

                        ' ExecProcedure gets 0 here, 1 after an update and 2 in Delete. If it
                        ' raises, control goes to L1 and SaveToDB returns False even though the
                        ' row is written and the status is already READONLY.
                        ExecProcedure(100, 0, lMySaleTaskID, -1, "", "")

                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SB_MODIFIED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Here ExecProcedure runs before the status changes. If it raises, the
                        ' object stays MODIFIED although the update succeeded, and a retry
                        ' rewrites the same values.
                        ExecProcedure(100, 1, lMySaleTaskID, -1, "", "")

                        lObjStatus = SysObjStatusConstants.SB_READONLY
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so there is nothing to write
                ' and the call reports success.
                Case SysObjStatusConstants.SB_READONLY
                    SaveToDB = True
                    Exit Function
                ' Reached for DELETED or any unknown status, including one forced through the
                ' ObjStatus setter.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        SaveToDB = False
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
	
	''' <summary>
	''' Deletes a row by key, or by this object's own ID when no key is given. Deleting another key
	''' leaves this object's fields untouched.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = - 1) As Boolean
		
        On Error GoTo L1

        If lKey < 0 Then lKey = lMySaleTaskID
		
		Dim bDeleted As Boolean
		
		' A cleared object has ID -1. Without an explicit key it stops here with a message.
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
			Delete = False
			Exit Function
		End If
		
		bDeleted = False
		If G_objService.DB_IsConnect Then
			
			' Runs while the row still exists, before the DELETE statement. It has already run if
			' the DELETE then fails.
			Call ExecProcedure(100, 2, lKey, -1, "", "")
			
			Dim strSQL As String
			strSQL = "Delete From MySaleTask " & "Where MySaleTaskID= " & CStr(lKey)

			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				
				If lKey = lMySaleTaskID Then lObjStatus = SysObjStatusConstants.SB_DELETED
				bDeleted = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			
			bDeleted = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' Resets this object's fields only when lKey named its own row. The DELETED status set
		' above is replaced by NEW here, and the ID becomes -1.
		If lKey = lMySaleTaskID Then Call ClearData(False)
		Delete = bDeleted
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	''' <summary>
	''' Reads every column of one row into the fields, bypassing the setters so lObjStatus is not
	''' touched here. It returns False if no row matches or any read raises.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		
		On Error GoTo L0
		
		Dim bLoad As Boolean
		
		Dim rsTemp As ADODB.Recordset
		rsTemp = G_objService.DB_ExecSelectSQL("Select * From MySaleTask " & "Where MySaleTaskID = " & CStr(lKey), False)
		
		' No row for this key. The call returns False with no message, and LoadFromDB then clears
		' the object.
		If rsTemp.EOF Then
			bLoad = False
			rsTemp.Close()
			LoadDataFromDB = bLoad
			Exit Function
		Else
			bLoad = True
		End If
		
		
		' The service's conversion helpers turn column values into numbers, trimmed strings and
		' dates.
		lSaleBaseID = G_objService.SB_MyVal(rsTemp.Fields("SaleBaseID").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
		strTaskDesc = G_objService.SB_MyTrim(rsTemp.Fields("TaskDesc").Value)
		lTaskStauts = G_objService.SB_MyVal(rsTemp.Fields("TaskStatus").Value)
		lTaskType = G_objService.SB_MyVal(rsTemp.Fields("TaskType").Value)
		lTaskResource = G_objService.SB_MyVal(rsTemp.Fields("TaskResource").Value)
		strSaleNo = G_objService.SB_MyTrim(rsTemp.Fields("SaleNo").Value)
		lCheckFlag = G_objService.SB_MyVal(rsTemp.Fields("CheckFlag").Value)
		strCheckPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("CheckPersonNo").Value)
		dtCheckDate = G_objService.DB_MyDate(rsTemp.Fields("CheckDate").Value)
		strCheckNote = G_objService.SB_MyTrim(rsTemp.Fields("CheckNote").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTemp.Fields("LinerNo").Value)
        lContainerCount = G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value)
        cWeightCount = G_objService.SB_MyVal(rsTemp.Fields("WeightCount").Value)
        cVolumnCount = G_objService.SB_MyVal(rsTemp.Fields("VolumnCount").Value)
        cBusinessCount = G_objService.SB_MyVal(rsTemp.Fields("BusinessCount").Value)
        lWholePartType = G_objService.SB_MyVal(rsTemp.Fields("WholePartType").Value)
        lAirSeaType = G_objService.SB_MyVal(rsTemp.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsTemp.Fields("ImExType").Value)
		lCustomType = G_objService.SB_MyVal(rsTemp.Fields("CustomType").Value)
		Dim I As Integer
		
		' Sizes the slots now if the constructor ran before a service was set. Otherwise the loop
		' below would run zero times.
		CheckArray()
		
		' Column names are built from the slot number. With lArrayCount = 2 the loop reads
		' Task1Flag, Task1PersonNo, Task1Date, Task1Note, then Task2Flag through Task2Note. A
		' missing column raises and goes to L0.
		For I = 1 To lArrayCount
			ArrayItem(I - 1).lTaskFlag = G_objService.SB_MyVal(rsTemp.Fields("Task" & CStr(I) & "Flag").Value)
			ArrayItem(I - 1).strTaskPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("Task" & CStr(I) & "PersonNo").Value)
			ArrayItem(I - 1).dtTaskDate = G_objService.DB_MyDate(rsTemp.Fields("Task" & CStr(I) & "Date").Value)
			ArrayItem(I - 1).strTaskNote = G_objService.SB_MyTrim(rsTemp.Fields("Task" & CStr(I) & "Note").Value)
		Next I
		
		rsTemp.Close()
		LoadDataFromDB = bLoad
		Exit Function
L0: 
		' Closes the recordset only if it was opened before the error, so the handler does not
		' raise again.
		If Not rsTemp Is Nothing Then
			If rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
		End If
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds an UPDATE for the current ID. Strings pass through SB_FormatSQLString inside quotes,
	''' dates use yyyy-MM-dd HH:mm:ss, and integers use CStr.
	''' </summary>
	Private Function GetUpdateSQL() As String
		
		Dim I As Integer
		
		GetUpdateSQL = "Update MySaleTask Set "
		GetUpdateSQL = GetUpdateSQL & "SaleBaseID=" & CStr(lSaleBaseID) & ","
		GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "TaskDesc='" & G_objService.SB_FormatSQLString(strTaskDesc) & "',"
		GetUpdateSQL = GetUpdateSQL & "TaskStatus=" & CStr(lTaskStauts) & ","
		GetUpdateSQL = GetUpdateSQL & "TaskType=" & CStr(lTaskType) & ","
		GetUpdateSQL = GetUpdateSQL & "TaskResource=" & CStr(lTaskResource) & ","
		GetUpdateSQL = GetUpdateSQL & "SaleNo='" & G_objService.SB_FormatSQLString(strSaleNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "CheckFlag=" & CStr(lCheckFlag) & ","
		GetUpdateSQL = GetUpdateSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
		GetUpdateSQL = GetUpdateSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "ContainerCount=" & CStr(lContainerCount) & ","
		' With the invariant culture, a value of 12.5 is written as 12.5 even where the locale
		' would give 12,5, which SQL would read as two values.
		GetUpdateSQL = GetUpdateSQL & "WeightCount=" & cWeightCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
		GetUpdateSQL = GetUpdateSQL & "VolumnCount=" & cVolumnCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
		GetUpdateSQL = GetUpdateSQL & "BusinessCount=" & cBusinessCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
		GetUpdateSQL = GetUpdateSQL & "WholePartType=" & CStr(lWholePartType) & ","
		GetUpdateSQL = GetUpdateSQL & "AirSeaType=" & CStr(lAirSeaType) & ","
		GetUpdateSQL = GetUpdateSQL & "ImExType=" & CStr(lImExType) & ","
		GetUpdateSQL = GetUpdateSQL & "CustomType=" & CStr(lCustomType)
		
		Call CheckArray()
		
		' Each slot adds four assignments, each with a leading comma. That is why the CustomType
		' line above has no trailing comma.
		For I = 1 To lArrayCount
			GetUpdateSQL = GetUpdateSQL & "," & "Task" & CStr(I) & "Flag=" & CStr(ArrayItem(I - 1).lTaskFlag)
			GetUpdateSQL = GetUpdateSQL & "," & "Task" & CStr(I) & "Date='" & Format(ArrayItem(I - 1).dtTaskDate, "yyyy-MM-dd HH:mm:ss") & "'"
			GetUpdateSQL = GetUpdateSQL & "," & "Task" & CStr(I) & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(I - 1).strTaskPersonNo) & "'"
			GetUpdateSQL = GetUpdateSQL & "," & "Task" & CStr(I) & "Note='" & G_objService.SB_FormatSQLString(ArrayItem(I - 1).strTaskNote) & "'"
		Next I
		
		GetUpdateSQL = GetUpdateSQL & " Where MySaleTaskID=" & CStr(lMySaleTaskID)
		
	End Function
	
	''' <summary>
	''' Builds an INSERT without the ID column, so the database supplies the key that DB_GetInsertID
	''' returns.
	''' </summary>
	Private Function GetInsertSQL() As String
		
		Dim I As Integer
		Dim strField As String
		Dim strValue As String
		
		Call CheckArray()
		
		' Both lists start each entry with a comma, so they can be appended right after CustomType
		' and its value and still line up column for column.
		For I = 1 To lArrayCount
			' 系统已经定义了的明细
			strField = strField & "," & "Task" & CStr(I) & "Flag" & "," & "Task" & CStr(I) & "PersonNo" & "," & "Task" & CStr(I) & "Date" & "," & "Task" & CStr(I) & "Note"
			' Values follow the same order as strField (Flag, PersonNo, Date, Note). Reordering
			' one list without the other puts values into the wrong columns.
			strValue = strValue & "," & ArrayItem(I - 1).lTaskFlag & ",'" & G_objService.SB_FormatSQLString(ArrayItem(I - 1).strTaskPersonNo) & "','" & Format(ArrayItem(I - 1).dtTaskDate, "yyyy-MM-dd HH:mm:ss") & "','" & G_objService.SB_FormatSQLString(ArrayItem(I - 1).strTaskNote) & "'"
		Next I
		
		GetInsertSQL = "Insert Into MySaleTask ("
		GetInsertSQL = GetInsertSQL & "SaleBaseID,"
		GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
		GetInsertSQL = GetInsertSQL & "MakingDate,"
		GetInsertSQL = GetInsertSQL & "DepartmentNo,"
		GetInsertSQL = GetInsertSQL & "TaskDesc,"
		GetInsertSQL = GetInsertSQL & "TaskStatus,"
		GetInsertSQL = GetInsertSQL & "TaskType,"
		GetInsertSQL = GetInsertSQL & "TaskResource,"
		GetInsertSQL = GetInsertSQL & "SaleNo,"
		GetInsertSQL = GetInsertSQL & "CheckFlag,"
		GetInsertSQL = GetInsertSQL & "CheckPersonNo,"
		GetInsertSQL = GetInsertSQL & "CheckDate,"
		GetInsertSQL = GetInsertSQL & "CheckNote,"
		GetInsertSQL = GetInsertSQL & "LinerNo,"
        GetInsertSQL = GetInsertSQL & "ContainerCount,"
        GetInsertSQL = GetInsertSQL & "WeightCount,"
        GetInsertSQL = GetInsertSQL & "VolumnCount,"
        GetInsertSQL = GetInsertSQL & "BusinessCount,"
        GetInsertSQL = GetInsertSQL & "WholePartType,"
        GetInsertSQL = GetInsertSQL & "AirSeaType,"
        GetInsertSQL = GetInsertSQL & "ImExType,"
		' With lArrayCount at 0, strField and strValue are still Nothing. Nothing concatenates as
		' an empty string, so only the fixed columns are listed.
		GetInsertSQL = GetInsertSQL & "CustomType" & strField
		GetInsertSQL = GetInsertSQL & ") Values("
		
		GetInsertSQL = GetInsertSQL & CStr(lSaleBaseID) & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strTaskDesc) & "',"
		GetInsertSQL = GetInsertSQL & CStr(lTaskStauts) & ","
		GetInsertSQL = GetInsertSQL & CStr(lTaskType) & ","
		GetInsertSQL = GetInsertSQL & CStr(lTaskResource) & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSaleNo) & "',"
		GetInsertSQL = GetInsertSQL & CStr(lCheckFlag) & ","
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        GetInsertSQL = GetInsertSQL & CStr(lContainerCount) & ","
        GetInsertSQL = GetInsertSQL & cWeightCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        GetInsertSQL = GetInsertSQL & cVolumnCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        GetInsertSQL = GetInsertSQL & cBusinessCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        GetInsertSQL = GetInsertSQL & CStr(lWholePartType) & ","
        GetInsertSQL = GetInsertSQL & CStr(lAirSeaType) & ","
        GetInsertSQL = GetInsertSQL & CStr(lImExType) & ","
		GetInsertSQL = GetInsertSQL & CStr(lCustomType) & strValue
		GetInsertSQL = GetInsertSQL & ")"
		
	End Function
	
	''' <summary>
	''' Resets the object to an unsaved state. Every scalar field gets its empty value, but the task
	''' slots in ArrayItem are not touched.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = SysObjStatusConstants.SB_NEW
		
		lMySaleTaskID = - 1
		' SaleBaseID resets to -1, unlike the other integer fields, which reset to 0.
		lSaleBaseID = - 1
		strMakingPersonNo = ""
		' 1900-01-01 serves as the empty date throughout, here, in CheckArray and in
		' OverTaskOperate.
		dtMakingDate = CDate("1900-01-01")
		strDepartmentNo = ""
		strTaskDesc = ""
		lTaskStauts = 0
		lTaskType = 0
		lTaskResource = 0
		strSaleNo = ""
        lCheckFlag = 0
        strCheckPersonNo = ""
		dtCheckDate = CDate("1900-01-01")
		strCheckNote = ""
        strLinerNo = ""
        lContainerCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        cBusinessCount = 0
        lWholePartType = 0
        lAirSeaType = 0
        lImExType = 0
		lCustomType = 0
		
	End Sub
	
	Private Sub SetDefaultNew()
		Call ClearData(False)
	End Sub
	
	''' <summary>
	''' Only READONLY changes, becoming MODIFIED. NEW stays NEW so an edited new object is still
	''' inserted, and MODIFIED and DELETED stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case SysObjStatusConstants.SB_NEW
			Case SysObjStatusConstants.SB_MODIFIED
			Case SysObjStatusConstants.SB_READONLY
				lObjStatus = SysObjStatusConstants.SB_MODIFIED
			Case SysObjStatusConstants.SB_DELETED
		End Select
		
	End Sub
	
	''' <summary>
	''' Sets or resets one task slot directly in the table for the row lKey. It does not change this
	''' object's slots or lObjStatus, so a loaded object stays stale until it is reloaded.
	''' </summary>
	Public Function OverTaskOperate(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal lOver As Integer = 1, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
		
		Dim strSQL As String
		Dim strWhere As String
		
		' Keys below 1 are rejected before any SQL is built.
		If lKey < 1 Then
            Return False
		End If
		
		' A positive lOver marks the slot done. Missing person and date values are filled from
		' LG_GetParaStr(101) and the service's current time.
		If lOver > 0 Then
			If strOpPersonNo = "" Then
                strOpPersonNo = G_objService.LG_GetParaStr(101)
			End If
			If strOpDate = "" Then
                strOpDate = G_objService.SB_GetTimeNow()
			End If
		Else
			' Zero or a negative lOver resets the slot: flag 0, no person and the 1900-01-01 date.
			lOver = 0
			strOpPersonNo = ""
			strOpDate = "1900-01-01"
		End If
		
		strSQL = "Update MySaleTask Set "
		' lIndex picks the columns by name, so 2 gives Task2Flag and the like. It is not compared
		' with lArrayCount, so it must name a slot that exists as a column.
		strSQL = strSQL & "Task" & CStr(lIndex) & "Flag=" & CStr(lOver) & ","
		strSQL = strSQL & "Task" & CStr(lIndex) & "PersonNo='" & G_objService.SB_FormatSQLString(strOpPersonNo) & "',"
		strSQL = strSQL & "Task" & CStr(lIndex) & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		' The date goes in as the given string after SB_FormatSQLString, not through Format, so
		' the caller's text must already be in a form the database accepts.
		strSQL = strSQL & "Task" & CStr(lIndex) & "Date='" & G_objService.SB_FormatSQLString(strOpDate) & "'"
		strSQL = strSQL & " Where MySaleTaskID=" & CStr(lKey) & strWhere
		
		OverTaskOperate = G_objService.DB_ExecUpdateSQL(strSQL, False)
		
	End Function
	
	''' <summary>
	''' Sizes and clears the task slots once, the first time a service is available.
	''' </summary>
	Private Sub CheckArray()
		
		Dim I As Integer
		
		' Once lArrayCount is positive, later calls do nothing. If system value 930 yields 0 or
		' less, every call retries the lookup.
		If (lArrayCount <= 0) And (Not G_objService Is Nothing) Then
			lArrayCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(930))
			' ReDim takes an upper bound, so a count of 4 creates entries 0 to 4. Only 0 to 3 are
			' used as slots.
			ReDim ArrayItem(lArrayCount)
			With G_objService
				For I = 1 To lArrayCount
					ArrayItem(I - 1).lTaskFlag = 0
					ArrayItem(I - 1).strTaskPersonNo = ""
					' New slots start with the same empty date that ClearData uses for the scalar
					' date fields.
					ArrayItem(I - 1).dtTaskDate = CDate("1900-01-01")
					ArrayItem(I - 1).strTaskNote = ""
				Next I
			End With
		End If
		
	End Sub
End Class
