Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysServer

''' <summary>
''' Holds one row of the MMSInPreMain table in private fields and moves it to and from the database
''' through G_objService. lObjStatus records whether the row is new, unchanged since it was loaded
''' or saved, or edited, and SaveToDB chooses INSERT, UPDATE or nothing from it. The usual order of
''' calls is SetService, then LoadFromDB or property edits, then SaveToDB.
''' </summary>
Public Class MMSInPreMain
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Starts as New through the constructor's ClearData. LoadFromDB and a successful save set it
	''' to View, the data setters move View to Modify, and Delete, ClearData and CopyFromDB set it
	''' back to New.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' This class only assigns or appends to it and never empties it. After several failures it
	''' holds their messages one after another, so read it right after the call that returned False.
	''' </summary>
	Private strErrorMsg As String

	'//表结构属性
    Private lInPreMainID As Integer
	''' <summary>
	''' Empty on a new object. SetFlowNo fills it from the flow-number generator only if it is still
	''' empty when the record is inserted.
	''' </summary>
	Private strInPreMainFlowNo As String
	Private strInPreMainCode As String
	''' <summary>
	''' ClearData sets the date fields to 1900-01-01, not Nothing, so a date that was never set is
	''' written to the database as that value.
	''' </summary>
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lInPreMainQty As Integer
    Private strInPreMainNote As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' This and the other link IDs (lOrderBillID, lInMainID, lOut1ID to lOut3ID) are -1 after
    ''' ClearData, and that -1 is written as it is by the INSERT and UPDATE text.
    ''' </summary>
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private strWareHouseNo As String
    Private lInMainID As Integer
    Private lInPreMainPkgQty As Integer
    Private strPreVenderNo As String
    ''' <summary>
    ''' The commit and confirm flags are plain integers that start at 0. This class puts no other
    ''' rule on their values.
    ''' </summary>
    Private lPreCommitFlag As Integer
    Private dtPreCommitDate As Date
    Private strPreCommitPersonNo As String
    Private lPreConfirmFlag As Integer
    Private dtPreConfirmDate As Date
    Private strPreConfirmPersonNo As String
    Private strInPreCustomerNo As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private strCustomerCode As String
    ''' <summary>
    ''' Weight, volume and amount are Decimal, and their values are joined straight into the SQL
    ''' text without quotes.
    ''' </summary>
    Private cInPreMainWT As Decimal
    Private cInPreMainVol As Decimal
    Private cInPreMainAmount As Decimal
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer

    ''' <summary>
    ''' Leaves the object as an empty New record with ID -1. It does not touch G_objService.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a live connection. Otherwise it returns
    ''' False and leaves G_objService as it was.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '//--对象操作属性--
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly skips ChangeObjStatus, so a caller can force any state.
            ' For example, Modify makes SaveToDB run an UPDATE with no field changed, and New
            ' makes it insert the current values as another row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the text built up by the failing methods. It is only read here, and ClearData leaves
    ''' it as it is.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '//对象数据属性
	Public Property InPreMainID() As Integer
		Get
			Return lInPreMainID
		End Get
		Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key
            ' on a viewed object leaves it in View, so SaveToDB writes nothing; on an object in
            ' Modify, the UPDATE then targets the new key.
            lInPreMainID= Value
        End Set
	End Property

	Public Property InPreMainFlowNo() As String
		Get
			Return strInPreMainFlowNo
		End Get
		Set(ByVal Value As String)
			' Every data setter below follows this pattern: only a real change calls
			' ChangeObjStatus. Assigning the same value keeps a viewed object in View, and
			' SaveToDB then skips the database.
			If strInPreMainFlowNo<>Value Then
				strInPreMainFlowNo = Value 
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreMainCode() As String
		Get
			Return strInPreMainCode
		End Get
		Set(ByVal Value As String)
			If strInPreMainCode<>Value Then
				strInPreMainCode = Value 
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set(ByVal Value As Date)
			If dtMakingDate<>Value Then
				dtMakingDate = Value 
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo<>Value Then
				strMakingPersonNo = Value 
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreMainQty() As Integer
		Get
			Return lInPreMainQty
		End Get
		Set(ByVal Value As Integer)
			If lInPreMainQty<>Value Then
				lInPreMainQty = Value 
				Call ChangeObjStatus()
			End If
		End Set
	End Property
    Public Property InPreMainAmount() As Decimal
        Get
            Return cInPreMainAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreMainAmount <> Value Then
                cInPreMainAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreMainNote() As String
		Get
            Return strInPreMainNote
		End Get
        Set(ByVal Value As String)
            If strInPreMainNote <> Value Then
                strInPreMainNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DepartmentNo() As String
		Get
            Return strDepartmentNo
		End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property HBillID() As Integer
		Get
            Return lHBillID
		End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderBillID() As Integer
		Get
            Return lOrderBillID
		End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WareHouseNo() As String
		Get
            Return strWareHouseNo
		End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InMainID() As Integer
		Get
            Return lInMainID
		End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreMainPkgQty() As Integer
		Get
            Return lInPreMainPkgQty
		End Get
        Set(ByVal Value As Integer)
            If lInPreMainPkgQty <> Value Then
                lInPreMainPkgQty = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreVenderNo() As String
		Get
            Return strPreVenderNo
		End Get
        Set(ByVal Value As String)
            If strPreVenderNo <> Value Then
                strPreVenderNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreCommitFlag() As Integer
		Get
            Return lPreCommitFlag
		End Get
        Set(ByVal Value As Integer)
            If lPreCommitFlag <> Value Then
                lPreCommitFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreCommitDate() As Date
		Get
            Return dtPreCommitDate
		End Get
        Set(ByVal Value As Date)
            If dtPreCommitDate <> Value Then
                dtPreCommitDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreCommitPersonNo() As String
		Get
            Return strPreCommitPersonNo
		End Get
        Set(ByVal Value As String)
            If strPreCommitPersonNo <> Value Then
                strPreCommitPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreConfirmFlag() As Integer
		Get
            Return lPreConfirmFlag
		End Get
        Set(ByVal Value As Integer)
            If lPreConfirmFlag <> Value Then
                lPreConfirmFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreConfirmDate() As Date
		Get
            Return dtPreConfirmDate
		End Get
        Set(ByVal Value As Date)
            If dtPreConfirmDate <> Value Then
                dtPreConfirmDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PreConfirmPersonNo() As String
		Get
            Return strPreConfirmPersonNo
		End Get
        Set(ByVal Value As String)
            If strPreConfirmPersonNo <> Value Then
                strPreConfirmPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreCustomerNo() As String
		Get
            Return strInPreCustomerNo
		End Get
        Set(ByVal Value As String)
            If strInPreCustomerNo <> Value Then
                strInPreCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerContactor() As String
		Get
            Return strCustomerContactor
		End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerTel() As String
		Get
            Return strCustomerTel
		End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerFax() As String
		Get
            Return strCustomerFax
		End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerEmail() As String
		Get
            Return strCustomerEmail
		End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerCode() As String
		Get
            Return strCustomerCode
		End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreMainWT() As Decimal
		Get
            Return cInPreMainWT
		End Get
        Set(ByVal Value As Decimal)
            If cInPreMainWT <> Value Then
                cInPreMainWT = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InPreMainVol() As Decimal
		Get
            Return cInPreMainVol
		End Get
        Set(ByVal Value As Decimal)
            If cInPreMainVol <> Value Then
                cInPreMainVol = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out1ID() As Integer
		Get
            Return lOut1ID
		End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out2ID() As Integer
		Get
            Return lOut2ID
		End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out3ID() As Integer
		Get
            Return lOut3ID
		End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

    ''' <summary>
    ''' Key -1, the default, means reload the current InPreMainID. If the key is still below 0, the
    ''' method returns False at once without touching the fields or the message. Key 0 is accepted
    ''' and queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bReturn As Boolean

        On Error GoTo ErrorHandle
        If lKey < 0 Then
            lKey = lInPreMainID
        End If
        If lKey < 0 Then
            Return False
        End If

        bReturn = False
        ' Goes through the connection check first, so a lost connection also ends in ClearData
        ' through the handler.
        If G_objService.DB_IsConnect Then
            ' On success the requested key becomes this object's ID. Pending edits are
            ' overwritten, because LoadDataFromDB writes the fields directly and bypasses the
            ' setters.
            If LoadDataFromDB(lKey) Then
                lInPreMainID = lKey
                bReturn = True
            Else
                ' A missing row also ends up here. So a failed load always resets the object
                ' through ClearData to an empty New record with ID -1, and whatever it held before
                ' is lost.
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = SysObjStatusConstants.SysObjViewStatus

        Return bReturn

ErrorHandle:
        Call ClearData(False)
        ' ErrorToString() with no argument gives the text of the current Err. It is appended to
        ' any message set above.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored record into an unsaved New one, so the next SaveToDB inserts it as a fresh
    ''' row. Trace: with row 42 in View, CopyFromDB(42) sets the ID to -1 and the state to New
    ''' without a second read; CopyFromDB(57) loads row 57, then sets the ID to -1 and the state to New. In both
    ''' cases the source row's flow number is kept.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bReturn As Boolean

        bReturn = (lKey < 0)
        If bReturn Then
            lKey = lInPreMainID
        End If
        ' Same rule as LoadFromDB: -1 means the current ID, and a key still negative returns
        ' False.
        bReturn = (lKey < 0)
        If bReturn Then
            Return False
        End If


        ' The shortcut needs both a matching key and View state. With pending edits (Modify), the
        ' else branch reloads from the database, and the edits are replaced by the stored values.
        bReturn = (lKey = lInPreMainID And lObjStatus = SysObjStatusConstants.SysObjViewStatus)
        If bReturn Then
            lInPreMainID = -1
            lObjStatus = SysObjStatusConstants.SysObjNewStatus
            Return True
        Else
            ' A failed load leaves the object cleared by LoadFromDB's handler and returns False
            ' with ErrorMessage set.
            bReturn = LoadFromDB(lKey)
            If bReturn Then
                lInPreMainID = -1
                lObjStatus = SysObjStatusConstants.SysObjNewStatus
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the work from lObjStatus. New fills the flow number, inserts, and takes the returned
    ''' identity as the ID. Modify runs the UPDATE keyed on InPreMainID. View has nothing to write
    ''' and returns True. Any other state fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bReturn As Boolean, strSQL As String

        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjNewStatus
                    ' Must run before GetInsertSQL, which reads strInPreMainFlowNo when it builds
                    ' the VALUES list.
                    SetFlowNo()
                    strSQL = Me.GetInsertSQL()
                    ' The INSERT column list has no InPreMainID, so the ID held in memory (such as
                    ' 42 kept by CopyFromDB) has no effect. It is replaced by the value that
                    ' DB_GetInsertID returns.
                    lInPreMainID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A result of 0 or less counts as failure. The object stays New with that
                    ' value in lInPreMainID, so calling SaveToDB again tries another insert.
                    If lInPreMainID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjViewStatus
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.SysObjModifyStatus
                    strSQL = Me.GetUpdateSQL()
                    ' On failure the state stays Modify, so a later SaveToDB retries the same
                    ' update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjViewStatus
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' Nothing has changed since the last load or save, so the database is not
                ' contacted beyond the connection check.
                Case SysObjStatusConstants.SysObjViewStatus
                    bReturn = True

                ' Reached for SysObjNullStatus, which ChangeObjStatus never leaves, so such an
                ' object can only be saved after ClearData or the ObjStatus setter changes its
                ' state.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Return bReturn

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a row of MMSInPreMain by key; the default -1 means the current InPreMainID. On
    ''' success the object is emptied through ClearData even when the key names a different row. For
    ''' example, Delete(7) on an object showing row 42 removes row 7 from the database and clears
    ''' row 42's data from memory.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bReturn As Boolean, strSQL As String

        On Error GoTo ErrorHandle

        If lKey < 0 Then
            lKey = lInPreMainID
        End If
        ' A negative key replaces the message instead of appending to it, and returns False with
        ' no database call.
        If lKey < 0 Then
            bReturn = False
            strErrorMsg = "请输入编号!"
            Return bReturn
        End If

        bReturn = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From MMSInPreMain Where InPreMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjNewStatus
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Runs only on the success path. When the delete fails, the object keeps its fields and
        ' its state.
        Call ClearData(False)

        Return bReturn

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields, writing them directly so that no setter runs and the
    ''' state is left for the caller to set. When the query finds no row, it returns False without a
    ''' message of its own.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rs As Recordset = Nothing, bReturn As Boolean, strSQL As String

        On Error GoTo ErrorHandle

        strSQL = "Select * From MMSInPreMain Where InPreMainID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rs.EOF Then
            bReturn = False
            rs.Close()
            Return bReturn
        Else
            bReturn = True
        End If

        '//读取表字段值
        strInPreMainFlowNo = G_objService.SB_MyTrim(rs.Fields("InPreMainFlowNo").Value)
        ' Text columns go through SB_MyTrim, dates through DB_MyDate and numbers through SB_MyVal.
        ' Under Option Strict Off, SB_MyVal's result is converted implicitly to Integer or Decimal
        ' by each assignment.
        strInPreMainCode = G_objService.SB_MyTrim(rs.Fields("InPreMainCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        lInPreMainQty = G_objService.SB_MyVal(rs.Fields("InPreMainQty").Value)
        cInPreMainAmount = G_objService.SB_MyVal(rs.Fields("InPreMainAmount").Value)
        strInPreMainNote = G_objService.SB_MyTrim(rs.Fields("InPreMainNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
        lHBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value)
        lInMainID = G_objService.SB_MyVal(rs.Fields("InMainID").Value)
        lInPreMainPkgQty = G_objService.SB_MyVal(rs.Fields("InPreMainPkgQty").Value)
        strPreVenderNo = G_objService.SB_MyTrim(rs.Fields("PreVenderNo").Value)
        lPreCommitFlag = G_objService.SB_MyVal(rs.Fields("PreCommitFlag").Value)
        dtPreCommitDate = G_objService.DB_MyDate(rs.Fields("PreCommitDate").Value)
        strPreCommitPersonNo = G_objService.SB_MyTrim(rs.Fields("PreCommitPersonNo").Value)
        lPreConfirmFlag = G_objService.SB_MyVal(rs.Fields("PreConfirmFlag").Value)
        dtPreConfirmDate = G_objService.DB_MyDate(rs.Fields("PreConfirmDate").Value)
        strPreConfirmPersonNo = G_objService.SB_MyTrim(rs.Fields("PreConfirmPersonNo").Value)
        strInPreCustomerNo = G_objService.SB_MyTrim(rs.Fields("InPreCustomerNo").Value)
        strCustomerContactor = G_objService.SB_MyTrim(rs.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(rs.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(rs.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(rs.Fields("CustomerEmail").Value)
        strCustomerCode = G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value)
        cInPreMainWT = G_objService.SB_MyVal(rs.Fields("InPreMainWT").Value)
        cInPreMainVol = G_objService.SB_MyVal(rs.Fields("InPreMainVol").Value)
        lOut1ID = G_objService.SB_MyVal(rs.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rs.Fields("Out2ID").Value)
        ' When a column is added, the field list here, in GetUpdateSQL, in GetInsertSQL and in
        ' ClearData must all be changed together. A field missing from this list would keep its
        ' previous value in memory after a load.
        lOut3ID = G_objService.SB_MyVal(rs.Fields("Out3ID").Value)
        rs.Close()

        Return bReturn

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column except InPreMainID from the current fields,
    ''' keyed on lInPreMainID. Text goes through SB_FormatSQLString inside single quotes, dates are
    ''' formatted as yyyy-MM-dd HH:mm:ss inside quotes, and numbers are joined bare.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MMSInPreMain Set "
        strSQL = strSQL & "InPreMainFlowNo='" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        strSQL = strSQL & "InPreMainCode='" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        ' Example: a MakingDate of 1900-01-01 from ClearData is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPreMainQty=" & lInPreMainQty & ","
        strSQL = strSQL & "InPreMainAmount=" & cInPreMainAmount & ","
        strSQL = strSQL & "InPreMainNote='" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "InPreMainPkgQty=" & lInPreMainPkgQty & ","
        strSQL = strSQL & "PreVenderNo='" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "PreCommitFlag=" & lPreCommitFlag & ","
        strSQL = strSQL & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "PreConfirmFlag=" & lPreConfirmFlag & ","
        strSQL = strSQL & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "InPreCustomerNo='" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "InPreMainWT=" & cInPreMainWT & ","
        strSQL = strSQL & "InPreMainVol=" & cInPreMainVol & ","
        strSQL = strSQL & "Out1ID=" & lOut1ID & ","
        strSQL = strSQL & "Out2ID=" & lOut2ID & ","
        ' The last column has no comma before the WHERE clause; reordering the columns must keep
        ' it that way.
        strSQL = strSQL & "Out3ID=" & lOut3ID & ""
        strSQL = strSQL & " Where InPreMainID=" & lInPreMainID

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT with 31 columns and 31 values in the same order. The two lists are matched
    ''' only by position, so a column added to one must be added to the other at the same place.
    ''' InPreMainID is left out so the database assigns it.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MMSInPreMain ("
        strSQL = strSQL & "InPreMainFlowNo,"
        strSQL = strSQL & "InPreMainCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPreMainQty,"
        strSQL = strSQL & "InPreMainAmount,"
        strSQL = strSQL & "InPreMainNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "InPreMainPkgQty,"
        strSQL = strSQL & "PreVenderNo,"
        strSQL = strSQL & "PreCommitFlag,"
        strSQL = strSQL & "PreCommitDate,"
        strSQL = strSQL & "PreCommitPersonNo,"
        strSQL = strSQL & "PreConfirmFlag,"
        strSQL = strSQL & "PreConfirmDate,"
        strSQL = strSQL & "PreConfirmPersonNo,"
        strSQL = strSQL & "InPreCustomerNo,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "InPreMainWT,"
        strSQL = strSQL & "InPreMainVol,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID"
        strSQL = strSQL & ") Values("
        ' The first value belongs to InPreMainFlowNo, so SaveToDB's call to SetFlowNo must come
        ' before this text is built.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "" & lInPreMainQty & ","
        strSQL = strSQL & "" & cInPreMainAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "" & lHBillID & ","
        strSQL = strSQL & "" & lOrderBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "" & lInMainID & ","
        strSQL = strSQL & "" & lInPreMainPkgQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "" & lPreCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "" & lPreConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "" & cInPreMainWT & ","
        strSQL = strSQL & "" & cInPreMainVol & ","
        strSQL = strSQL & "" & lOut1ID & ","
        strSQL = strSQL & "" & lOut2ID & ","
        strSQL = strSQL & "" & lOut3ID & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the state to New: ID -1, text empty, counts and
    ''' amounts 0, link IDs -1, dates 1900-01-01. ErrorMessage is not cleared. It is used by the
    ''' constructor, by Delete and after a failed load.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjNewStatus

        lInPreMainID = -1
        strInPreMainFlowNo = ""
        strInPreMainCode = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lInPreMainQty = 0
        cInPreMainAmount=0
        strInPreMainNote = ""
        strDepartmentNo = ""
        lHBillID = -1
        lOrderBillID = -1
        strWareHouseNo = ""
        lInMainID = -1
        lInPreMainPkgQty = 0
        strPreVenderNo = ""
        lPreCommitFlag = 0
        dtPreCommitDate = CDate("1900-01-01")
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = CDate("1900-01-01")
        strPreConfirmPersonNo = ""
        strInPreCustomerNo = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strCustomerCode = ""
        cInPreMainWT = 0
        cInPreMainVol = 0
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
    End Sub

    ''' <summary>
    ''' Only calls ClearData, so a new object and a cleared one start from the same values.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' The only automatic change of state is View to Modify when a data setter changes a value. New
    ''' stays New, so an edited record that was never saved still inserts. Modify stays Modify, and
    ''' Null stays Null.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNewStatus

            Case SysObjStatusConstants.SysObjModifyStatus

            Case SysObjStatusConstants.SysObjViewStatus
                lObjStatus = SysObjStatusConstants.SysObjModifyStatus

            Case SysObjStatusConstants.SysObjNullStatus

        End Select
    End Sub
    ''' <summary>
    ''' Called only by SaveToDB on the insert path. It asks FL_GenerateFlowNo for a number only when
    ''' none is set, so a flow number set by the caller or kept by CopyFromDB is saved unchanged.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String
        If strInPreMainFlowNo = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(1255, "")
            ' If the generator returns an empty string, the flow number stays empty and the insert
            ' still goes ahead.
            If strFlowNo <> "" Then
                strInPreMainFlowNo = strFlowNo
            End If
        End If
    End Sub
End Class
