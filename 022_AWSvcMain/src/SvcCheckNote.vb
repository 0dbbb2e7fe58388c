' Holds one row of the SvcCheckNote table in memory and moves it to and from the database through
' the shared G_objService connection, which SetService assigns. LoadFromDB reads a row by
' CheckNoteID and marks the object Normal. The property setters turn a Normal object into Modify
' when a value really changes. SaveToDB then issues an INSERT for New, an UPDATE for Modify, or
' nothing for Normal. ClearData resets every field and the status to New with ID -1; LoadFromDB
' calls it when a read fails and Delete after a successful delete. MakeAddAccount attaches
' unassigned SvcAccount rows to an existing check note by setting their CheckNoteID.
Option Strict Off
Option Explicit On

Imports System.Math
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcCheckNote
    Inherits CalvoBex.SysBaseCargo

	'对象状态:类型为SysObjStatusConstants
	Private lObjStatus As SysConst.SysObjStatusConstants
	'类初始化错误信息
	Private strErrorMsg As String

	''' <summary>
	''' One field per column of the SvcCheckNote table. lCheckNoteID is the row key, and -1, set by
	''' ClearData, marks an object with no row. The methods that take a key fall back to it when no
	''' key is passed.
	''' </summary>
	Private lCheckNoteID As Integer 'CheckNoteID
	Private strCheckNoteFlowCode As String 'CheckNoteFlowCode
	Private strCheckNoteCode As String 'CheckNoteCode
	Private lCheckNoteType As Integer 'CheckNoteType
	Private strDepartmentNo As String 'DepartmentNo
	Private strSectionNo As String 'SectionNo
	Private dtMakingDate As Date 'MakingDate
	Private strMakingPersonNo As String 'MakingPersonNo
	Private strCheckObjectNo As String 'CheckObjectNo
	Private strCheckContactNo As String 'CheckContactNo
	Private strCheckContactTel As String 'CheckContactTel
	Private strCheckContactEmail As String 'CheckContactEmail
	Private lCheckStatus As Integer 'CheckStatus
	Private strCheckNote As String 'CheckNote
	Private lCheckOverFlag As Integer 'CheckOverFlag
	Private dtCheckOverDate As Date 'CheckOverDate
	Private strCheckOverPersonNo As String 'CheckOverPersonNo
	Private lChkCurrType As Integer 'ChkCurrType
	Private cChkExchRate As Decimal 'ChkExchRate
	Private lChkCdtDbtType As Integer 'ChkCdtDbtType
	Private cChkTotalAmount As Decimal 'ChkTotalAmount
	Private cChkTotalDebitRMB As Decimal 'ChkTotalDebitRMB
	Private cChkTotalCreditRMB As Decimal 'ChkTotalCreditRMB
	Private lAirSeaType As Integer 'AirSeaType
	Private lImExType As Integer 'ImExType

	''' <summary>
	''' Puts every field at its default and the status at New, so SaveToDB inserts a fresh object
	''' rather than updating it.
	''' </summary>
	Public Sub New()
		MyBase.New()
		SetDefaultNew()
	End Sub


    ''' <summary>
    ''' Only a server that reports an open connection is accepted; otherwise G_objService keeps its
    ''' previous value and False is returned. Every database method here reads G_objService, so
    ''' those calls use whichever server was last accepted.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

	''' <summary>
	''' The setter writes the status directly, without ChangeObjStatus, so a caller can force
	''' SaveToDB's branch. Modify forces an UPDATE of the current ID, and Normal makes SaveToDB
	''' return True without writing.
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
	''' Unlike the other setters, this one neither compares nor marks the object Modify. Changing it
	''' only retargets the WHERE clause of the next UPDATE and the default key of LoadFromDB,
	''' CopyFromDB and Delete.
	''' </summary>
	Public Property CheckNoteID() As Integer
		Get
			CheckNoteID = lCheckNoteID
		End Get
		Set(ByVal Value As Integer)
			lCheckNoteID = Value
		End Set
	End Property

	''' <summary>
	''' Each setter from here on stores the value and calls ChangeObjStatus only when the value
	''' differs, so reassigning an equal value leaves a Normal object Normal. Under VB string
	''' comparison Nothing and an empty string count as equal, so swapping one for the other is not
	''' a change.
	''' </summary>
	Public Property CheckNoteFlowCode() As String
		Get
			CheckNoteFlowCode = strCheckNoteFlowCode
		End Get
		Set(ByVal Value As String)
			If strCheckNoteFlowCode <> Value Then
				strCheckNoteFlowCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckNoteCode() As String
		Get
			CheckNoteCode = strCheckNoteCode
		End Get
		Set(ByVal Value As String)
			If strCheckNoteCode <> Value Then
				strCheckNoteCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckNoteType() As Integer
		Get
			CheckNoteType = lCheckNoteType
		End Get
		Set(ByVal Value As Integer)
			If lCheckNoteType <> Value Then
				lCheckNoteType = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SectionNo() As String
		Get
			SectionNo = strSectionNo
		End Get
		Set(ByVal Value As String)
			If strSectionNo <> Value Then
				strSectionNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Dates compare by their full value, including the time of day, so a value that differs only
	''' in seconds still marks the object Modify.
	''' </summary>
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

	Public Property CheckObjectNo() As String
		Get
			CheckObjectNo = strCheckObjectNo
		End Get
		Set(ByVal Value As String)
			If strCheckObjectNo <> Value Then
				strCheckObjectNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckContactNo() As String
		Get
			CheckContactNo = strCheckContactNo
		End Get
		Set(ByVal Value As String)
			If strCheckContactNo <> Value Then
				strCheckContactNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckContactTel() As String
		Get
			CheckContactTel = strCheckContactTel
		End Get
		Set(ByVal Value As String)
			If strCheckContactTel <> Value Then
				strCheckContactTel = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckContactEmail() As String
		Get
			CheckContactEmail = strCheckContactEmail
		End Get
		Set(ByVal Value As String)
			If strCheckContactEmail <> Value Then
				strCheckContactEmail = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckStatus() As Integer
		Get
			CheckStatus = lCheckStatus
		End Get
		Set(ByVal Value As Integer)
			If lCheckStatus <> Value Then
				lCheckStatus = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckOverFlag() As Integer
		Get
			CheckOverFlag = lCheckOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lCheckOverFlag <> Value Then
				lCheckOverFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckOverDate() As Date
		Get
			CheckOverDate = dtCheckOverDate
		End Get
		Set(ByVal Value As Date)
			If dtCheckOverDate <> Value Then
				dtCheckOverDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CheckOverPersonNo() As String
		Get
			CheckOverPersonNo = strCheckOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strCheckOverPersonNo <> Value Then
				strCheckOverPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ChkCurrType() As Integer
		Get
			ChkCurrType = lChkCurrType
		End Get
		Set(ByVal Value As Integer)
			If lChkCurrType <> Value Then
				lChkCurrType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal comparison ignores trailing zeros, so setting 1.50 over a stored 1.5 counts as equal
	''' and does not mark the object Modify.
	''' </summary>
	Public Property ChkExchRate() As Decimal
		Get
			ChkExchRate = cChkExchRate
		End Get
		Set(ByVal Value As Decimal)
			If cChkExchRate <> Value Then
				cChkExchRate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ChkCdtDbtType() As Integer
		Get
			ChkCdtDbtType = lChkCdtDbtType
		End Get
		Set(ByVal Value As Integer)
			If lChkCdtDbtType <> Value Then
				lChkCdtDbtType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ChkTotalAmount() As Decimal
		Get
			ChkTotalAmount = cChkTotalAmount
		End Get
		Set(ByVal Value As Decimal)
			If cChkTotalAmount <> Value Then
				cChkTotalAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ChkTotalDebitRMB() As Decimal
		Get
			ChkTotalDebitRMB = cChkTotalDebitRMB
		End Get
		Set(ByVal Value As Decimal)
			If cChkTotalDebitRMB <> Value Then
				cChkTotalDebitRMB = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ChkTotalCreditRMB() As Decimal
		Get
			ChkTotalCreditRMB = cChkTotalCreditRMB
		End Get
		Set(ByVal Value As Decimal)
			If cChkTotalCreditRMB <> Value Then
				cChkTotalCreditRMB = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property

    ''' <summary>
    ''' Reads row lKey into the fields through LoadDataFromDB, or the object's own row when the key
    ''' is negative. With no key and ID -1, as after ClearData, it returns False at once without
    ''' touching strErrorMsg. A key of 0 passes the check and goes to the database.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRtn As Boolean

        '捕获异常
        On Error GoTo ErrorHandler

        '如果为指定索引KEY,取类内ID
        If lKey < 0 Then lKey = lCheckNoteID
        If lKey < 0 Then
            Return False
        End If

        bRtn = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lCheckNoteID = lKey
                bRtn = True
            Else
                ' A missing row also lands in ErrorHandler, which clears the whole object, so a
                ' failed load never leaves old field values paired with a new key.
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        '设定状态标识
        lObjStatus = SysObjStatusConstants.SysObjStatusNormal

        Return bRtn

' ClearData also sets the status to New and the ID to -1, so a SaveToDB after a failed load
' inserts a new row instead of updating one.
ErrorHandler:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Makes the object an unsaved copy of row lKey. The field values stay, while the ID becomes -1
    ''' and the status New, so the next SaveToDB inserts a new row with those values. It returns
    ''' False without a message when no usable key exists, and a failed load leaves the object
    ''' cleared by LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCheckNoteID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' If the key is the object already loaded and unedited, the database is not read again.
        ' The status becomes New and the ID -1, as on the reload path, until SaveToDB sets the
        ' new insert ID. A Modify object goes through the reload branch instead, so its
        ' unsaved edits are lost.
        If lKey = lCheckNoteID And lObjStatus = SysObjStatusConstants.SysObjStatusNormal Then
            lCheckNoteID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            lCheckNoteID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function


    ''' <summary>
    ''' Chooses the SQL by status. Worked case: a new object with CheckNoteCode set stays New, since
    ''' ChangeObjStatus ignores New. SaveToDB inserts it, stores the returned ID, say 57, and turns
    ''' it Normal. Setting DepartmentNo then makes it Modify, and the next call updates the row
    ''' Where CheckNoteID=57.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        '捕获异常
        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect = True Then

            '对象状态
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned insert ID is kept in lCheckNoteID even when it is not positive.
                    ' The status stays New in that case, so calling again issues a second INSERT.
                    lCheckNoteID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCheckNoteID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjStatusModify
                    strSQL = GetUpdateSQL()
                    ' Every column is rewritten, not only the changed ones. On failure the status
                    ' stays Modify, so the same update can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                ' Nothing has changed since the last load or save, so no SQL is sent.
                Case SysObjStatusConstants.SysObjStatusNormal
                    SaveToDB = True
                ' Any other status, Delete included, is refused.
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
        Return False
    End Function


    ''' <summary>
    ''' Deletes row lKey, or the object's own row when the key is negative. On success ClearData
    ''' clears the object even when lKey named another row, so it ends New with ID -1 and default
    ''' fields. A failed delete leaves fields and status untouched.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        '捕获异常
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lCheckNoteID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From SvcCheckNote Where CheckNoteID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ClearData(False)

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

	''' <summary>
	''' Copies one row into the fields only; the key and the status are left to LoadFromDB. Returns
	''' False with no message when no row matches.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim objRec As ADODB.Recordset
		Dim strSQL As String

		'捕获异常
		On Error GoTo ErrorHandler

		strSQL = "Select * From SvcCheckNote Where CheckNoteID = " & lKey
		objRec = G_objService.DB_ExecSelectSQL(strSQL, False)  '提取实时信息到记录集
		If objRec.EOF = True Then
			LoadDataFromDB = False
			objRec.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If

        ' Text columns go through SB_MyTrim, numeric ones through SB_MyVal and dates through
        ' DB_MyDate. With Option Strict Off the results convert implicitly to each field's Integer
        ' or Decimal type.
        strCheckNoteFlowCode = G_objService.SB_MyTrim(objRec.Fields("CheckNoteFlowCode").Value)
        strCheckNoteCode = G_objService.SB_MyTrim(objRec.Fields("CheckNoteCode").Value)
        lCheckNoteType = G_objService.SB_MyVal(objRec.Fields("CheckNoteType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(objRec.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        strCheckObjectNo = G_objService.SB_MyTrim(objRec.Fields("CheckObjectNo").Value)
        strCheckContactNo = G_objService.SB_MyTrim(objRec.Fields("CheckContactNo").Value)
        strCheckContactTel = G_objService.SB_MyTrim(objRec.Fields("CheckContactTel").Value)
        strCheckContactEmail = G_objService.SB_MyTrim(objRec.Fields("CheckContactEmail").Value)
        lCheckStatus = G_objService.SB_MyVal(objRec.Fields("CheckStatus").Value)
        strCheckNote = G_objService.SB_MyTrim(objRec.Fields("CheckNote").Value)
        lCheckOverFlag = G_objService.SB_MyVal(objRec.Fields("CheckOverFlag").Value)
        dtCheckOverDate = G_objService.DB_MyDate(objRec.Fields("CheckOverDate").Value)
        strCheckOverPersonNo = G_objService.SB_MyTrim(objRec.Fields("CheckOverPersonNo").Value)
        lChkCurrType = G_objService.SB_MyVal(objRec.Fields("ChkCurrType").Value)
        cChkExchRate = G_objService.SB_MyVal(objRec.Fields("ChkExchRate").Value)
        lChkCdtDbtType = G_objService.SB_MyVal(objRec.Fields("ChkCdtDbtType").Value)
        cChkTotalAmount = G_objService.SB_MyVal(objRec.Fields("ChkTotalAmount").Value)
        cChkTotalDebitRMB = G_objService.SB_MyVal(objRec.Fields("ChkTotalDebitRMB").Value)
        cChkTotalCreditRMB = G_objService.SB_MyVal(objRec.Fields("ChkTotalCreditRMB").Value)
        lAirSeaType = G_objService.SB_MyVal(objRec.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(objRec.Fields("ImExType").Value)
        objRec.Close()

        Exit Function
ErrorHandler:
        ' objRec is still Nothing if the select itself failed, so it is tested before the close.
        If Not objRec Is Nothing AndAlso objRec.State = ADODB.ObjectStateEnum.adStateOpen Then objRec.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes all 24 non-key columns from the fields and matches on
    ''' lCheckNoteID. Text goes inside quotes through SB_FormatSQLString, dates go in quotes as
    ''' yyyy-MM-dd HH:mm:ss, and numbers go in bare; for example, lCheckNoteType 2 gives
    ''' CheckNoteType=2,. With ID -1 the UPDATE matches no row.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcCheckNote Set "

        strSQL = strSQL & "CheckNoteFlowCode='" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
        strSQL = strSQL & "CheckNoteCode='" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
        strSQL = strSQL & "CheckNoteType=" & lCheckNoteType & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CheckObjectNo='" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
        strSQL = strSQL & "CheckContactNo='" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
        strSQL = strSQL & "CheckContactTel='" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
        strSQL = strSQL & "CheckContactEmail='" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
        strSQL = strSQL & "CheckStatus=" & lCheckStatus & ","
        strSQL = strSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "CheckOverFlag=" & lCheckOverFlag & ","
        strSQL = strSQL & "CheckOverDate='" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckOverPersonNo='" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
        strSQL = strSQL & "ChkCurrType=" & lChkCurrType & ","
        strSQL = strSQL & "ChkExchRate=" & cChkExchRate & ","
        strSQL = strSQL & "ChkCdtDbtType=" & lChkCdtDbtType & ","
        strSQL = strSQL & "ChkTotalAmount=" & cChkTotalAmount & ","
        strSQL = strSQL & "ChkTotalDebitRMB=" & cChkTotalDebitRMB & ","
        strSQL = strSQL & "ChkTotalCreditRMB=" & cChkTotalCreditRMB & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        ' The last column has no trailing comma, so a new column must be added before this line or
        ' the comma moved.
        strSQL = strSQL & "ImExType=" & lImExType & ""

        strSQL = strSQL & " Where CheckNoteID=" & lCheckNoteID

        GetUpdateSQL = strSQL
    End Function

	''' <summary>
	''' Lists the same 24 columns as GetUpdateSQL and leaves CheckNoteID out, since SaveToDB takes
	''' the key from DB_GetInsertID. The column names and the values below must stay in the same
	''' order and count, or values land in the wrong columns.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String

		strSQL = "Insert Into SvcCheckNote ("
		strSQL = strSQL & "CheckNoteFlowCode,"
		strSQL = strSQL & "CheckNoteCode,"
		strSQL = strSQL & "CheckNoteType,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "SectionNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "CheckObjectNo,"
		strSQL = strSQL & "CheckContactNo,"
		strSQL = strSQL & "CheckContactTel,"
		strSQL = strSQL & "CheckContactEmail,"
		strSQL = strSQL & "CheckStatus,"
		strSQL = strSQL & "CheckNote,"
		strSQL = strSQL & "CheckOverFlag,"
		strSQL = strSQL & "CheckOverDate,"
		strSQL = strSQL & "CheckOverPersonNo,"
		strSQL = strSQL & "ChkCurrType,"
		strSQL = strSQL & "ChkExchRate,"
		strSQL = strSQL & "ChkCdtDbtType,"
		strSQL = strSQL & "ChkTotalAmount,"
		strSQL = strSQL & "ChkTotalDebitRMB,"
		strSQL = strSQL & "ChkTotalCreditRMB,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType"
		strSQL = strSQL & ") Values("

		' Values follow the column order above one for one, quoted and formatted the same way as
		' in GetUpdateSQL.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
		strSQL = strSQL & lCheckNoteType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
		strSQL = strSQL & lCheckStatus & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
		strSQL = strSQL & lCheckOverFlag & ","
		strSQL = strSQL & "'" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
		strSQL = strSQL & lChkCurrType & ","
		strSQL = strSQL & cChkExchRate & ","
		strSQL = strSQL & lChkCdtDbtType & ","
		strSQL = strSQL & cChkTotalAmount & ","
		strSQL = strSQL & cChkTotalDebitRMB & ","
		strSQL = strSQL & cChkTotalCreditRMB & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ""

		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets every mapped field: text to empty, numbers to 0, both dates to one fixed default, the
	''' ID to -1 and the status to New. strErrorMsg is left as it is.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.SysObjStatusNew
		lCheckNoteID = -1 'CheckNoteID
		strCheckNoteFlowCode = "" 'CheckNoteFlowCode
		strCheckNoteCode = "" 'CheckNoteCode
		lCheckNoteType = 0 'CheckNoteType
		strDepartmentNo = "" 'DepartmentNo
		strSectionNo = "" 'SectionNo
		dtMakingDate = CDate("1900-01-01") 'MakingDate
		strMakingPersonNo = "" 'MakingPersonNo
		strCheckObjectNo = "" 'CheckObjectNo
		strCheckContactNo = "" 'CheckContactNo
		strCheckContactTel = "" 'CheckContactTel
		strCheckContactEmail = "" 'CheckContactEmail
		lCheckStatus = 0 'CheckStatus
		strCheckNote = "" 'CheckNote
		lCheckOverFlag = 0 'CheckOverFlag
		dtCheckOverDate = CDate("1900-01-01") 'CheckOverDate
		strCheckOverPersonNo = "" 'CheckOverPersonNo
		lChkCurrType = 0 'ChkCurrType
		cChkExchRate = 0 'ChkExchRate
		lChkCdtDbtType = 0 'ChkCdtDbtType
		cChkTotalAmount = 0 'ChkTotalAmount
		cChkTotalDebitRMB = 0 'ChkTotalDebitRMB
		cChkTotalCreditRMB = 0 'ChkTotalCreditRMB
		lAirSeaType = 0 'AirSeaType
		lImExType = 0 'ImExType
	End Sub

	'设定初始默认值
	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub

	''' <summary>
	''' Only Normal moves, to Modify. A New object stays New so its first save is still an INSERT,
	''' and Modify and Delete stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusConstants.SysObjStatusNew
			Case SysObjStatusConstants.SysObjStatusModify
			Case SysObjStatusConstants.SysObjStatusNormal
				lObjStatus = SysObjStatusConstants.SysObjStatusModify
			Case SysObjStatusConstants.SysObjStatusDelete
		End Select
	End Sub

    Private Sub SubCheckTotal(ByVal lMyCheckNoteID As Integer)

    End Sub

    ''' <summary>
    ''' Attaches the SvcAccount rows whose IDs are listed in strAccIDs to check note lMyCheckNoteID
    ''' by writing that ID into their CheckNoteID. The check note is read into a separate instance
    ''' only to prove it exists. When that read fails the method returns False, and the message
    ''' stays on that instance, not on this one. Only accounts with CheckNoteID below 1 are touched,
    ''' so accounts already attached elsewhere are skipped.
    ''' </summary>
    Public Function MakeAddAccount(ByVal lMyCheckNoteID As Integer, ByVal bAdd As Boolean, ByVal strAccIDs As String) As Boolean
        Dim tSvcCheckNote As SvcCheckNote

        Dim lCount As Integer
        Dim lAccountObjectID As Integer

        Dim strSQL As String
        Dim strSQLWhere As String
        Dim strSQLTemp As String = ""
        Dim objRs As ADODB.Recordset

        '获取合并账单
        tSvcCheckNote = New SvcCheckNote
        tSvcCheckNote.SetService(G_objService)
        If tSvcCheckNote.LoadFromDB(lMyCheckNoteID) Then

            '合并前，检查限制条件与必要信息
            For lCount = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                lAccountObjectID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, lCount, ","))
                If lAccountObjectID > 0 Then
                    strSQLTemp = strSQLTemp & " Or SvcAccount.AccountID=" & lAccountObjectID
                End If
            Next

            ' Right drops the first three characters, the leading " Or", so the example becomes "
            ' And ( SvcAccount.AccountID=12 Or SvcAccount.AccountID=7)". With no positive ID at
            ' all, the call ends here.
            If strSQLTemp.Length > 0 Then strSQLTemp = " And (" & Right(strSQLTemp, strSQLTemp.Length - 3) & ")"
            If strSQLTemp.Length = 0 Then
                strErrorMsg = "不可没有AccountID值!"
                Return False
            End If

            '循环账单，建立账单资料
            strSQLWhere = ""
            ' The selected columns are never read; the query only tests that at least one listed
            ' account is still unattached.
            strSQL = "Select AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,CheckNoteID From SvcAccount Where CheckNoteID<1 " & strSQLTemp
            objRs = New ADODB.Recordset
            G_objService.DB_GetRecordSet(objRs, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            If objRs.EOF = False Then objRs.MoveFirst()

            If objRs.EOF = False Then
                ' The recordset is closed before the update runs.
                objRs.Close()

                ' The update repeats the select's filter, so it attaches every listed account
                ' whose CheckNoteID is still below 1.
                strSQLWhere = strSQLWhere & "Update SvcAccount Set CheckNoteID=" & lMyCheckNoteID & " Where CheckNoteID<1 " & strSQLTemp
                If G_objService.DB_ExecUpdateSQL(strSQLWhere, False) <> True Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If

                '合并时，建立账单合计资料
                SubCheckTotal(lMyCheckNoteID)

                Return True
            Else
                objRs.Close()
                strErrorMsg = "未找到符合条件的账单!"
                Return False
            End If

        End If

        ' Reached only when the check note could not be loaded.
        Return False
    End Function

    Public Function MakeAddOrderFee() As Boolean
    End Function
End Class
