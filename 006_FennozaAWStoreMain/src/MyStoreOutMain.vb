' Holds one row of the MyStoreOutMain table in private fields and moves it to and from the
' database through G_objService, which SetService assigns. Every data-field setter except
' MyOutMainID's calls ChangeObjStatus when the value differs, so a loaded (Normal) object becomes
' Changed while a new (Init) object stays Init. SaveToDB reads that status to choose between an
' insert, which first takes a code from SetFlowNo, and a full-row update from GetUpdateSQL, then
' reports the write through ExecProcedure. LoadFromDB fills the fields through LoadDataFromDB and
' marks the object Normal. Delete first runs DataCheckDelete, which refuses while MyStoreOutItem
' rows still reference the key.
Option Strict Off
Option Explicit On

Public Class MyStoreOutMain
    ''' <summary>
    ''' Drives SaveToDB: Init means insert, Changed means update, Normal means nothing to write, and
    ''' any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '对象状态

    ''' <summary>
    ''' The error handlers append ErrorToString() text to this instead of replacing it, and no
    ''' success path resets it, so it can still hold text from earlier failures.
    ''' </summary>
    Private strErrorMsg As String   '错误信息

	''' <summary>
	''' Primary key: -1 after ClearData, meaning no row is loaded, and set from DB_GetInsertID after
	''' an insert.
	''' </summary>
	Private lMyOutMainID As Integer
	Private lMyInMainID As Integer
	Private strStoreOutCode As String
	Private dtStoreOutDate As Date
	Private strStoreOutTime As String
	Private strStoreOutPersonNo As String
	Private strDeparmentNo As String
    Private lStoreOutQuantity As Integer
    Private lStoreOutStatus As Integer
	Private strBadOutNote As String
	Private strCargoOutNote As String
	Private lStkOutType As Integer
	Private lCommitFlag As Integer
	Private dtCommitDate As Date
	Private strCommitPersonNo As String
    Private lConfirmFlag As Integer
	Private dtConfirmDate As Date
	Private strConfirmPersonNo As String
    Private strBuyerNo As String
    Private cBuyerFee As Decimal
    Private strWareHouseNo As String

	Sub New()
		SetDefaultNew()
    End Sub

	''' <summary>
	''' Only a service that reports an open connection replaces G_objService; otherwise the earlier
	''' service stays in place and False is returned.
	''' </summary>
	Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting this directly bypasses ChangeObjStatus, so a caller can force an insert (Init) or an
    ''' update (Changed) on the next SaveToDB.
    ''' </summary>
    Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

	''' <summary>
	''' Unlike the other setters, this one leaves the status alone. GetUpdateSQL uses this value in
	''' its Where clause, so changing it on a Changed object sends the next update to that other
	''' row.
	''' </summary>
	Property MyOutMainID() As Integer
		Get
			MyOutMainID = lMyOutMainID
        End Get
		Set(ByVal Value As Integer)
            lMyOutMainID = Value
        End Set
    End Property

	Property MyInMainID() As Integer
		Get
			MyInMainID = lMyInMainID
		End Get
		Set(ByVal Value As Integer)
            ' The inequality test keeps an assignment of the same value from turning a Normal
            ' object into Changed; every setter below follows the same pattern.
            If lMyInMainID <> Value Then
                lMyInMainID = Value
                Call ChangeObjStatus()
            End If
		End Set
	End Property

	Property StoreOutCode() As String
		Get
			StoreOutCode = strStoreOutCode
		End Get
        Set(ByVal Value As String)
            If strStoreOutCode <> Value Then
                strStoreOutCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

	Property StoreOutDate() As Date
		Get
			StoreOutDate = dtStoreOutDate
		End Get
		Set(ByVal Value As Date)
            If dtStoreOutDate <> Value Then
                dtStoreOutDate = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property StoreOutTime() As String
		Get
			StoreOutTime = strStoreOutTime
		End Get
		Set(ByVal Value As String)
            If strStoreOutTime <> Value Then
                strStoreOutTime = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property StoreOutPersonNo() As String
		Get
			StoreOutPersonNo = strStoreOutPersonNo
		End Get
		Set(ByVal Value As String)
            If strStoreOutPersonNo <> Value Then
                strStoreOutPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

    Property DeparmentNo() As String
        Get
            DeparmentNo = strDeparmentNo
        End Get
        Set(ByVal Value As String)
            If strDeparmentNo <> Value Then
                strDeparmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

	Property StoreOutQuantity() As Integer
		Get
			StoreOutQuantity = lStoreOutQuantity
		End Get
		Set(ByVal Value As Integer)
			If lStoreOutQuantity <> Value Then
				lStoreOutQuantity = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

    Property StoreOutStatus() As Integer
        Get
            StoreOutStatus = lStoreOutStatus
        End Get
        Set(ByVal Value As Integer)
            If lStoreOutStatus <> Value Then
                lStoreOutStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

	Property BadOutNote() As String
		Get
			BadOutNote = strBadOutNote
		End Get
		Set(ByVal Value As String)
            If strBadOutNote <> Value Then
                strBadOutNote = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property CargoOutNote() As String
		Get
			CargoOutNote = strCargoOutNote
		End Get
		Set(ByVal Value As String)
            If strCargoOutNote <> Value Then
                strCargoOutNote = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property StkOutType() As Integer
		Get
			StkOutType = lStkOutType
		End Get
		Set(ByVal Value As Integer)
			If lStkOutType <> Value Then
				lStkOutType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property CommitFlag() As Integer
		Get
			CommitFlag = lCommitFlag
		End Get
		Set(ByVal Value As Integer)
			If lCommitFlag <> Value Then
				lCommitFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property CommitDate() As Date
		Get
			CommitDate = dtCommitDate
		End Get
		Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property CommitPersonNo() As String
		Get
			CommitPersonNo = strCommitPersonNo
		End Get
		Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property ConfirmFlag() As Integer
		Get
			ConfirmFlag = lConfirmFlag
		End Get
		Set(ByVal Value As Integer)
			If lConfirmFlag <> Value Then
				lConfirmFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property ConfirmDate() As Date
		Get
			ConfirmDate = dtConfirmDate
		End Get
		Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

	Property ConfirmPersonNo() As String
		Get
			ConfirmPersonNo = strConfirmPersonNo
		End Get
		Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
	End Property

    Property BuyerNo() As String
        Get
            BuyerNo = strBuyerNo
        End Get
        Set(ByVal Value As String)
            If strBuyerNo <> Value Then
                strBuyerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Property BuyerFee() As Decimal
        Get
            BuyerFee = cBuyerFee
        End Get
        Set(ByVal Value As Decimal)
            If cBuyerFee <> Value Then
                cBuyerFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

	Property WareHouseNo() As String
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

    ''' <summary>
    ''' Default -1 means use the current ID. A new object has ID -1, so LoadFromDB() with no key
    ''' returns False without setting strErrorMsg.
    ''' </summary>
    Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lMyOutMainID

        If lKey < 0 Then
            Return False
        End If

        Dim bResult As Boolean = False

        ' Example: for LoadFromDB(15) with a matching row, the fields are filled, the ID becomes
        ' 15 and the status Normal. With no row, LoadDataFromDB returns False and the handler
        ' clears every field, leaving ID -1 and status Init.
        If G_objService.DB_IsConnect Then
            '数据库连接，则从数据库装载数据
            If LoadDataFromDB(lKey) = True Then
                lMyOutMainID = lKey
                bResult = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal

        Return bResult

ErrorHandle:
        ' ClearData runs on every failure, so a failed load leaves an empty Init object rather
        ' than the previous record.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a record as a template for a new one. Status goes to Init, so the next SaveToDB
    ''' inserts a new row and takes the new ID. The copied StoreOutCode is cleared, so SetFlowNo
    ''' assigns a fresh code.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        If lKey < 0 Then
            lKey = lMyOutMainID
        End If

        If lKey < 0 Then
            Return False
        ElseIf lKey = lMyOutMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal Then
            lMyOutMainID = -1
            strStoreOutCode = ""
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInit
            Return True
        Else
            If LoadFromDB(lKey) Then
                lMyOutMainID = -1
                strStoreOutCode = ""
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInit
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' For a Normal object this returns True without writing, so repeated calls write only once.
    ''' </summary>
    Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            '数据库连接，则将更新及新增数据写入数据库
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjInit     '新增加状态，插入数据库
                    ' SetFlowNo runs before GetInsertSQL so that the generated code is part of the
                    ' inserted row.
                    Call SetFlowNo()
                    strSQL = GetInsertSQL()
                    lMyOutMainID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An ID of 0 or less counts as a failed insert. The status stays Init and
                    ' lMyOutMainID keeps that returned value, so a later SaveToDB tries another
                    ' insert.
                    If lMyOutMainID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal     '修改状态为正常
                        SaveToDB = True
                        ' Reported only after the write succeeded. The second argument is 0 here,
                        ' 1 after an update and 2 in Delete.
                        Call ExecProcedure(82, 0, lMyOutMainID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged     '更新数据库
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal     '修改状态为正常
                        SaveToDB = True
                        Call ExecProcedure(82, 1, lMyOutMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing has changed since the last load or save, so no SQL runs.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                    SaveToDB = True
                ' Covers SysObjDeleted and any other status value.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' SaveToDB was set to True in the successful branches, and this exit returns that value.
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo ErrorHandle

        ' Default -1 means delete the current record.
        If lKey < 0 Then lKey = lMyOutMainID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            '数据库连接，则从数据库删除数据
            If DataCheckDelete(lKey) = False Then
                Return False
            End If

            Dim strSQL As String = "Delete From MyStoreOutMain Where MyOutMainID= " & lKey
            ' Runs before the Delete statement, while the row still exists, and runs even if that
            ' statement then fails.
            Call ExecProcedure(82, 2, lMyOutMainID, 0, "", "")
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInit
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle

        End If

        ' Only the successful path reaches ClearData, so on failure the object keeps its loaded
        ' values.
        Call ClearData()
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Returns False when no row matches and leaves the fields untouched; LoadFromDB clears them in
    ''' that case.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo ErrorHandle
        Dim RecTemp As ADODB.Recordset

        RecTemp = G_objService.DB_ExecSelectSQL("Select * From MyStoreOutMain Where MyOutMainID = " & lKey, False)

        With RecTemp
            ' EOF on a freshly opened recordset means no row has this key.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

			' Each column goes through a G_objService helper (SB_MyVal, SB_MyTrim or DB_MyDate)
			' instead of a direct cast.
			lMyInMainID = G_objService.SB_MyVal(.Fields("MyInMainID").Value)
			strStoreOutCode = G_objService.SB_MyTrim(.Fields("StoreOutCode").Value)
			dtStoreOutDate = G_objService.DB_MyDate(.Fields("StoreOutDate").Value)
			strStoreOutTime = G_objService.SB_MyTrim(.Fields("StoreOutTime").Value)
			strStoreOutPersonNo = G_objService.SB_MyTrim(.Fields("StoreOutPersonNo").Value)
			strDeparmentNo = G_objService.SB_MyTrim(.Fields("DeparmentNo").Value)
			lStoreOutQuantity = G_objService.SB_MyVal(.Fields("StoreOutQuantity").Value)
            lStoreOutStatus = G_objService.SB_MyVal(.Fields("StoreOutStatus").Value)
			strBadOutNote = G_objService.SB_MyTrim(.Fields("BadOutNote").Value)
			strCargoOutNote = G_objService.SB_MyTrim(.Fields("CargoOutNote").Value)
			lStkOutType = G_objService.SB_MyVal(.Fields("StkOutType").Value)
			lCommitFlag = G_objService.SB_MyVal(.Fields("CommitFlag").Value)
			dtCommitDate = G_objService.DB_MyDate(.Fields("CommitDate").Value)
			strCommitPersonNo = G_objService.SB_MyTrim(.Fields("CommitPersonNo").Value)
			lConfirmFlag = G_objService.SB_MyVal(.Fields("ConfirmFlag").Value)
			dtConfirmDate = G_objService.DB_MyDate(.Fields("ConfirmDate").Value)
			strConfirmPersonNo = G_objService.SB_MyTrim(.Fields("ConfirmPersonNo").Value)
            strBuyerNo = G_objService.SB_MyTrim(.Fields("BuyerNo").Value)
            cBuyerFee = G_objService.SB_MyVal(.Fields("BuyerFee").Value)
			strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)
            .Close()

        End With

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Closes the recordset only if it is still open, because the error may occur before or
        ' after the .Close() above.
        If RecTemp IsNot Nothing AndAlso RecTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then RecTemp.Close()
        Return False

    End Function

    ''' <summary>
    ''' Writes every column, not only the changed ones. Dates are written as yyyy-MM-dd, so any time
    ''' part of the three Date fields is not stored; text goes through SB_FormatSQLString, while
    ''' numbers are concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MyStoreOutMain Set "
		strSQL &= "MyInMainID=" & lMyInMainID & ","
		strSQL &= "StoreOutCode='" & G_objService.SB_FormatSQLString(strStoreOutCode) & "',"
		strSQL &= "StoreOutDate='" & Format(dtStoreOutDate, "yyyy-MM-dd") & "',"
		strSQL &= "StoreOutTime='" & G_objService.SB_FormatSQLString(strStoreOutTime) & "',"
		strSQL &= "StoreOutPersonNo='" & G_objService.SB_FormatSQLString(strStoreOutPersonNo) & "',"
		strSQL &= "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
		strSQL &= "StoreOutQuantity=" & lStoreOutQuantity & ","
		strSQL &= "StoreOutStatus=" & lStoreOutStatus & ","
		strSQL &= "BadOutNote='" & G_objService.SB_FormatSQLString(strBadOutNote) & "',"
		strSQL &= "CargoOutNote='" & G_objService.SB_FormatSQLString(strCargoOutNote) & "',"
		strSQL &= "StkOutType=" & lStkOutType & ","
		strSQL &= "CommitFlag=" & lCommitFlag & ","
		strSQL &= "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
		strSQL &= "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
		strSQL &= "ConfirmFlag=" & lConfirmFlag & ","
		strSQL &= "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL &= "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL &= "BuyerNo='" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"
		strSQL &= "BuyerFee=" & cBuyerFee & ","
		strSQL &= "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        ' lMyOutMainID must hold the loaded key; with -1, no row matches.
        strSQL &= " Where MyOutMainID=" & lMyOutMainID


        GetUpdateSQL = strSQL
    End Function

	''' <summary>
	''' The column list and the Values list must stay in the same order. A new column has to go at
	''' the matching position in both lists, as well as in GetUpdateSQL and LoadDataFromDB.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String

		strSQL = "Insert Into MyStoreOutMain ("

		strSQL &= "MyInMainID,"
		strSQL &= "StoreOutCode,"
		strSQL &= "StoreOutDate,"
		strSQL &= "StoreOutTime,"
		strSQL &= "StoreOutPersonNo,"
		strSQL &= "DeparmentNo,"
		strSQL &= "StoreOutQuantity,"
		strSQL &= "StoreOutStatus,"
		strSQL &= "BadOutNote,"
		strSQL &= "CargoOutNote,"
		strSQL &= "StkOutType,"
		strSQL &= "CommitFlag,"
		strSQL &= "CommitDate,"
        strSQL &= "CommitPersonNo,"
        strSQL &= "ConfirmFlag,"
        strSQL &= "ConfirmDate,"
        strSQL &= "ConfirmPersonNo,"
        strSQL &= "BuyerNo,"
		strSQL &= "BuyerFee,"
		strSQL &= "WareHouseNo"
        strSQL &= ") Values("


		' MyOutMainID is not in the column list; SaveToDB takes the new key from DB_GetInsertID.
		strSQL &= lMyInMainID & ","
		strSQL &= "'" & G_objService.SB_FormatSQLString(strStoreOutCode) & "',"
		strSQL &= "'" & Format(dtStoreOutDate, "yyyy-MM-dd") & "',"
		strSQL &= "'" & G_objService.SB_FormatSQLString(strStoreOutTime) & "',"
		strSQL &= "'" & G_objService.SB_FormatSQLString(strStoreOutPersonNo) & "',"
		strSQL &= "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
		strSQL &= lStoreOutQuantity & ","
		strSQL &= lStoreOutStatus & ","
		strSQL &= "'" & G_objService.SB_FormatSQLString(strBadOutNote) & "',"
		strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoOutNote) & "',"
		strSQL &= lStkOutType & ","
		strSQL &= lCommitFlag & ","
		strSQL &= "'" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
		strSQL &= "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
		strSQL &= lConfirmFlag & ","
		strSQL &= "'" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"
		strSQL &= cBuyerFee & ","
		strSQL &= "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        strSQL &= ")"

        GetInsertSQL = strSQL
    End Function

	''' <summary>
	''' Resets the object to the state of a new one. Status Init makes the next SaveToDB insert, and
	''' the -1 IDs make key-less LoadFromDB, CopyFromDB and Delete refuse. All three dates become
	''' 1900-01-01.
	''' </summary>
	Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInit

		lMyOutMainID = -1
		lMyInMainID = -1
		strStoreOutCode = ""
		' Option Strict Off lets the string convert implicitly to a Date here and on the other
		' date lines.
		dtStoreOutDate = "1900-01-01"
		strStoreOutTime = ""
		strStoreOutPersonNo = ""
		strDeparmentNo = ""
        lStoreOutQuantity = 0
        lStoreOutStatus = 0
		strBadOutNote = ""
		strCargoOutNote = ""
		lStkOutType = 0
		lCommitFlag = 0
		dtCommitDate = "1900-01-01"
		strCommitPersonNo = ""
		lConfirmFlag = 0
		dtConfirmDate = "1900-01-01"
		strConfirmPersonNo = ""
        strBuyerNo = ""
        cBuyerFee = 0D
		strWareHouseNo = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Changed. Init stays Init so that an unsaved record is still inserted,
    ''' and Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjInit

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDeleted

        End Select

    End Sub

    Sub CacuInTotal()

	End Sub
	
	''' <summary>
	''' A code is generated only when none is set, so a code set by the caller is kept. If the
	''' generator returns an empty string, the record is inserted with an
	''' empty code.
	''' </summary>
	Private Sub SetFlowNo()
		Dim StrOutCode As String
		If strStoreOutCode = "" Then
			StrOutCode = G_objService.FL_GenerateFlowNo(1251, "")
			If StrOutCode <> "" Then
				strStoreOutCode = StrOutCode
			End If
		End If
    End Sub

    ''' <summary>
    ''' Stricter than Delete's own check: Delete lets a key of 0 through, and this rejects it.
    ''' </summary>
    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean
        If lKey <= 0 Then
            strErrorMsg = "lOutMainID错误!"
            Return False
        End If

        ' Reloads unless the same key is already loaded and unedited, so a Changed object is
        ' reloaded and loses its edits.
        If Not (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal And lKey = lMyOutMainID) Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lOutMainID装载数据错误!"
                Return False
            End If
        End If

        Dim recResult As ADODB.Recordset
        ' Any MyStoreOutItem row with this key blocks the delete, so the detail rows have to be
        ' removed first.
        recResult = G_objService.DB_ExecSelectSQL("Select * from MyStoreOutItem Where MyOutMainID=" & lKey, False)

        If recResult.EOF = False Then
            strErrorMsg = "请先将出仓的货物明细都删除！"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' A key of 0 or less falls back to the current ID. If that is also 0 or less, the function
    ''' returns False without running any SQL.
    ''' </summary>
    Function CaculateTotalFee(Optional ByVal lMainID As Integer = -1) As Boolean
        If lMainID <= 0 Then
            lMainID = lMyOutMainID
        End If

        If lMainID <= 0 Then
            CaculateTotalFee = False
        Else
            ' The correlated subquery sums MyOutAmountPrice over this header's items, and with no
            ' items SQL SUM yields NULL. Only the table is updated: cBuyerFee keeps its old value
            ' until LoadFromDB, and a later update from a Changed object writes that old value
            ' back.
            Dim strSQL As String = "Update MyStoreOutMain Set BuyerFee=(Select Sum(MyOutAmountPrice) From MyStoreOutItem Where MyStoreOutItem.MyOutMainID=MyStoreOutMain.MyOutMainID) Where MyStoreOutMain.MyOutMainID=" & lMainID.ToString()
            CaculateTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Function

End Class
