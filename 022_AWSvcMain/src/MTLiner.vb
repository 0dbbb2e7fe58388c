' Holds one row of the MTLiner table as private fields, plus a status that tells SaveToDB whether
' to insert, update or do nothing. LoadFromDB or CopyFromDB fills the fields from the database.
' Property setters mark a loaded object as changed only when the value really differs. SaveToDB
' then writes the row, and Delete removes it and resets the fields. Every database step goes
' through G_objService, so SetService must succeed first; failures return False and leave text in
' ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Public Class MTLiner
	Inherits SysBaseCargo
	
	''' <summary>
	''' Drives SaveToDB: Load after a successful load or save, New after ClearData, Delete or
	''' CopyFromDB, and Changed once ChangeObjStatus sees an edit to a loaded object.
	''' </summary>
	Dim lObjStatus As SysObjStatusConstants
	
	''' <summary>
	''' Error handlers append ErrorToString to this text; ClearData does not reset it.
	''' </summary>
	Dim strErrorMsg As String
	
	''' <summary>
	''' Primary key of the row; when it is empty at insert time, SaveToDB generates one.
	''' </summary>
	Dim strLinerNo As String
	Dim strLinerNameC As String
	Dim strLinerNameE As String
	Dim strRemberCode As String
	Dim lValidFlag As Integer
	Dim lDeleteFlag As Integer
	Dim strNote As String
	Dim lSubLevel As Integer
	Dim strFatherNo As String
	Dim strStandarCode As String
	Dim strLinerFeeGrpNo As String
	Dim strSectionNo As String
	Dim strDepartmentNo As String
	''' <summary>
	''' Starts at 1900-01-01 from ClearData, and the MakingDate setter refuses earlier years.
	''' </summary>
	Dim dtMakingDate As Date
	Dim strMakingPersonNo As String
	Dim strClassNo As String
	Dim lLinerType As Integer
	
    Public Sub New()
        SetDefaultNew()
    End Sub
	
    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise returns False and keeps
    ''' whatever service was stored before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
	
    ''' <summary>
    ''' Lets callers force a status directly, without the equality checks the data setters apply.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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
    ''' Unlike the other setters this one does not call ChangeObjStatus. The key is only the WHERE
    ''' target of GetUpdateSQL and the value inserted for a new row.
    ''' </summary>
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            strLinerNo = Value
        End Set
    End Property
	
    Public Property LinerNameC() As String
        Get
            LinerNameC = strLinerNameC
        End Get
        Set(ByVal Value As String)
            ' StrComp uses its default binary comparison, so only an exact difference counts;
            ' assigning the same text keeps a loaded object in Load, and SaveToDB then writes
            ' nothing.
            If StrComp(strLinerNameC, Value) <> 0 Then
                strLinerNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property LinerNameE() As String
        Get
            LinerNameE = strLinerNameE
        End Get
        Set(ByVal Value As String)
            If StrComp(strLinerNameE, Value) <> 0 Then
                strLinerNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If StrComp(strRemberCode, Value) <> 0 Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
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
	
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If StrComp(strNote, Value) <> 0 Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strFatherNo, Value) <> 0 Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If StrComp(strStandarCode, Value) <> 0 Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property LinerFeeGrpNo() As String
        Get
            LinerFeeGrpNo = strLinerFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strLinerFeeGrpNo, Value) <> 0 Then
                strLinerFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' A value whose year is before 1900 is dropped without error, and the status stays
                ' as it was; for example, a date in 1899 leaves the field unchanged.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property
	
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strDepartmentNo, Value) <> 0 Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strSectionNo, Value) <> 0 Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strMakingPersonNo, Value) <> 0 Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If StrComp(strClassNo, Value) <> 0 Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property LinerType() As Integer
        Get
            LinerType = lLinerType
        End Get
        Set(ByVal Value As Integer)
            If lLinerType <> Value Then
                lLinerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
	''' <summary>
	''' Falls back to LinerNo when no key is given; with both empty it returns False without
	''' touching the fields or the error text. Any failure, including a missing row, runs ClearData,
	''' which wipes every field including the key and resets the status to New.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
		
		
		On Error GoTo L1
		
		Dim bFlag As Boolean
		If strKey = "" Then
			strKey = strLinerNo
		End If
		If strKey = "" Then
			Exit Function
		End If
		
		bFlag = False
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(strKey) Then
				' LoadDataFromDB already set the key; this repeats it so the key is certain to
				' match the one requested.
				strLinerNo = strKey
				bFlag = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' Reached only on success, so a freshly loaded object saves as a no-op until a setter
		' marks it changed.
		lObjStatus = SysObjStatusConstants.SysObjStatusLoad
		
		LoadFromDB = bFlag
		
		Exit Function
L1: 
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString
		LoadFromDB = False
		
	End Function
	
	''' <summary>
	''' Loads a row and then marks the object New, so the next SaveToDB inserts instead of updating.
	''' If the object is already loaded with the same key, it skips the database read. The key stays
	''' the same, so SaveToDB will report the record as existing unless the caller first sets
	''' LinerNo to a new value or to an empty string, which makes a new key be generated.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
		Dim bFlag As Boolean
		
		If strKey = "" Then
			strKey = strLinerNo
		End If
		
		If strKey = "" Then
			CopyFromDB = False
			Exit Function
		End If
		
		If strKey = strLinerNo And lObjStatus = SysObjStatusConstants.SysObjStatusLoad Then
			lObjStatus = SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
			Exit Function
		End If
		
		bFlag = LoadFromDB(strKey)
		If bFlag Then
			lObjStatus = SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	''' <summary>
	''' New inserts, Changed updates and Load does nothing but still returns True; any other status
	''' fails. After a successful insert or update the status becomes Load, so calling SaveToDB
	''' twice writes only once.
	''' </summary>
	Public Function SaveToDB() As Boolean
		
		Dim strSql As String
		On Error GoTo L1
		
		If G_objService.DB_IsConnect Then
			
			Select Case lObjStatus
				Case SysObjStatusConstants.SysObjStatusNew
					If strLinerNo.Length = 0 Then
						' Asks the service for the next key, using the liner table's key and index
						' field names from MT_GetMaintainFieldName.
						strLinerNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_LINER, MaintainFieldConstants.MT_PkField), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_LINER, MaintainFieldConstants.MT_IndexField), "", "001")
					End If
					
					' Runs after key generation, so both a supplied key and a generated one are
					' checked. On a duplicate the status stays New and nothing is written.
					If CheckKeyExist(strLinerNo) Then
						SaveToDB = False
						strErrorMsg = "保存失败: 当前编号的记录已经存在!"
						Exit Function
					End If
					
					If strClassNo.Length = 0 Then
						' Defaults are filled in before GetInsertSQL builds the statement, so they
						' are inserted and also remain in the fields afterwards.
						strClassNo = G_objService.LG_GetParaStr(106)
					End If
					
					If strLinerFeeGrpNo.Length = 0 Then
						' For example, key 003 gives the fee group LINER003.
						strLinerFeeGrpNo = "LINER" & strLinerNo
					End If
					
					
					strSql = GetInsertSQL
					If G_objService.DB_ExecUpdateSQL(strSql, False) Then
						lObjStatus = SysObjStatusConstants.SysObjStatusLoad
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
					
				Case SysObjStatusConstants.SysObjStatusChanged 
					strSql = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSql, False) Then
			            lObjStatus = SysObjStatusConstants.SysObjStatusLoad
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				Case SysObjStatusConstants.SysObjStatusLoad
					SaveToDB = True
					
				' Covers SysObjStatusNewConsult and any other value, which are treated as an error
				' rather than saved.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString
		SaveToDB = False
		
	End Function
	
	''' <summary>
	''' Deletes by the given key, or by LinerNo when none is given, and fails with a message when
	''' both are empty. On success ClearData wipes this object's fields even when the key passed in
	''' belongs to another row.
	''' </summary>
	Public Function Delete(Optional ByVal strKey As String = "") As Boolean
		
		Dim strSql As String
		Dim bFlag As Boolean
		strSql = ""
		On Error GoTo L1
		
		If strKey.Length = 0 Then
			strKey = strLinerNo
		End If
		
		If strKey.Length = 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		bFlag = False
		If G_objService.DB_IsConnect Then
			
			' The key passes through SB_FormatSQLString before being placed between the quotes, as
			' in every statement this class builds.
			strSql = strSql & "Delete MTLiner Where LinerNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
			
			If G_objService.DB_ExecUpdateSQL(strSql, False) Then
				lObjStatus = SysObjStatusConstants.SysObjStatusNew
				bFlag = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			bFlag = True
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		ClearData
		
		Delete = bFlag
		
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = False
		
	End Function
	
	''' <summary>
	''' Runs one select by key. With no row it returns False without adding error text. Otherwise it
	''' copies every column, text through SB_MyTrim, integers through SB_MyVal and the date through
	''' DB_MyDate. Fields are set directly rather than through the setters, so the status is
	''' untouched here and LoadFromDB sets it.
	''' </summary>
	Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
		
		On Error GoTo L0
		
		Dim bFlag As Boolean
		Dim rsFind As Recordset
		
		rsFind = G_objService.DB_ExecSelectSQL("Select * From MTLiner Where LinerNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
		If rsFind.EOF Then
			LoadDataFromDB = False
			rsFind.Close()
			Exit Function
		End If
		
		bFlag = True
		
		strLinerNo = strKey
		strLinerNameC = G_objService.SB_MyTrim(rsFind.Fields("LinerNameC").Value)
		strLinerNameE = G_objService.SB_MyTrim(rsFind.Fields("LinerNameE").Value)
		strRemberCode = G_objService.SB_MyTrim(rsFind.Fields("RemberCode").Value)
		lValidFlag = G_objService.SB_MyVal(rsFind.Fields("ValidFlag").Value)
		lDeleteFlag = G_objService.SB_MyVal(rsFind.Fields("DeleteFlag").Value)
		strNote = G_objService.SB_MyTrim(rsFind.Fields("Note").Value)
		lSubLevel = G_objService.SB_MyVal(rsFind.Fields("SubLevel").Value)
		strFatherNo = G_objService.SB_MyTrim(rsFind.Fields("FatherNo").Value)
		strStandarCode = G_objService.SB_MyTrim(rsFind.Fields("StandarCode").Value)
		strLinerFeeGrpNo = G_objService.SB_MyTrim(rsFind.Fields("LinerFeeGrpNo").Value)
		strSectionNo = G_objService.SB_MyTrim(rsFind.Fields("SectionNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsFind.Fields("DepartmentNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rsFind.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsFind.Fields("MakingPersonNo").Value)
		strClassNo = G_objService.SB_MyTrim(rsFind.Fields("ClassNo").Value)
		lLinerType = G_objService.SB_MyVal(rsFind.Fields("LinerType").Value)
		
		LoadDataFromDB = bFlag
		rsFind.Close()
		
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString
		LoadDataFromDB = False
		' The failure can happen before the recordset is assigned or after it is closed, so it is
		' closed only when it exists and is still open.
		If Not rsFind Is Nothing AndAlso rsFind.State = ObjectStateEnum.adStateOpen Then rsFind.Close()
		
	End Function
	
	''' <summary>
	''' Writes every column except LinerNo, which selects the row in the WHERE clause. Numbers are
	''' unquoted and the date is written as text; for example, the default date becomes 1900-01-01
	''' 00:00:00.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSql As String
		
		strSql = "Update MTLiner Set "
		
		strSql = strSql & "LinerNameC='" & G_objService.SB_FormatSQLString(strLinerNameC) & "',"
		strSql = strSql & "LinerNameE='" & G_objService.SB_FormatSQLString(strLinerNameE) & "',"
		strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		strSql = strSql & "ValidFlag=" & lValidFlag & ","
		strSql = strSql & "DeleteFlag=" & lDeleteFlag & ","
		strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSql = strSql & "SubLevel=" & lSubLevel & ","
		strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strSql = strSql & "LinerFeeGrpNo='" & G_objService.SB_FormatSQLString(strLinerFeeGrpNo) & "',"
		strSql = strSql & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "LinerType=" & lLinerType & ""
		
		strSql = strSql & " Where LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "'"
		
		GetUpdateSQL = strSql
		
	End Function
	
	''' <summary>
	''' The column list and the value list are built in the same order; MakingDate, ClassNo and
	''' MakingPersonNo follow a different order here than in GetUpdateSQL, so any new column must be
	''' added at the same position in both lists.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSql As String
		
		strSql = "Insert Into MTLiner ("
		strSql = strSql & "LinerNo,"
		strSql = strSql & "LinerNameC,"
		strSql = strSql & "LinerNameE,"
		strSql = strSql & "RemberCode,"
		strSql = strSql & "ValidFlag,"
		strSql = strSql & "DeleteFlag,"
		strSql = strSql & "Note,"
		strSql = strSql & "SubLevel,"
		strSql = strSql & "FatherNo,"
		strSql = strSql & "StandarCode,"
		strSql = strSql & "LinerFeeGrpNo,"
		strSql = strSql & "SectionNo,"
		strSql = strSql & "DepartmentNo,"
		strSql = strSql & "MakingDate,"
		strSql = strSql & "ClassNo,"
		strSql = strSql & "MakingPersonNo,"
		strSql = strSql & "LinerType"
		strSql = strSql & ") Values("
		
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerNameC) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerNameE) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		strSql = strSql & lValidFlag & ","
		strSql = strSql & lDeleteFlag & ","
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSql = strSql & lSubLevel & ","
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinerFeeGrpNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSql = strSql & lLinerType & ""
		
		strSql = strSql & ")"
		
		GetInsertSQL = strSql
		
	End Function
	
    ''' <summary>
    ''' Resets every field to its default: empty strings, ValidFlag 1, DeleteFlag 0, SubLevel and
    ''' LinerType 0, and status New. The date is set from a string, which Option Strict Off allows
    ''' to convert to Date.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        strLinerNo = ""
        strLinerNameC = ""
        strLinerNameE = ""
        strRemberCode = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strLinerFeeGrpNo = ""

        strSectionNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"

        strClassNo = ""
        lLinerType = 0
    End Sub
	
    ''' <summary>
    ''' The constructor's only step, so a new object starts exactly as ClearData leaves it.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
	
	''' <summary>
	''' Only Load becomes Changed. New stays New, so edits to an unsaved object still lead to an
	''' insert. Changed and SysObjStatusNewConsult are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case SysObjStatusConstants.SysObjStatusNew
			Case SysObjStatusConstants.SysObjStatusChanged
			Case SysObjStatusConstants.SysObjStatusLoad
				lObjStatus = SysObjStatusConstants.SysObjStatusChanged
			Case SysObjStatusConstants.SysObjStatusNewConsult
		End Select
		
	End Sub
	
	''' <summary>
	''' Returns True when a row with this key already exists. It has no error handler of its own, so
	''' a database error here goes to SaveToDB's handler.
	''' </summary>
	Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsFind As Recordset
		
		rsFind = G_objService.DB_ExecSelectSQL("Select LinerNo From MTLiner Where LinerNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
		
		If rsFind.EOF Then
			CheckKeyExist = False
		Else
			CheckKeyExist = True
		End If
		rsFind.Close()
		
	End Function
End Class
